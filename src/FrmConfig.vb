' Edits the FTP settings held in configuration row 1: host, protocol, port, user, password, and
' remote and local folders for ENF and CENF. Load reads the Controlo key from the session's ini
' file, then LerParametros fills the text boxes from oDados and sets rsMode to insert or update.
' Confirm writes the boxes back into the same DataTable and saves it; the password is encrypted
' with the same Controlo key used to decrypt it. The fields mydt, rsMode and sControlo are set
' during load, so LerParametros must run before Bt_Conf_Click.
Imports Geral
Public Class FrmConfig

    Private oDados As New CL_Dados

    Private mydt As DataTable
    Private sControlo As String

    ''' <summary>
    ''' Set by LerParametros: NewRecord when no row came back, UpdateRecord otherwise; Bt_Conf_Click
    ''' uses it to add a row or edit row 0.
    ''' </summary>
    Private rsMode As RsTipo

    Enum RsTipo
        None
        NewRecord
        UpdateRecord
    End Enum

    Private Sub FrmConfig_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.Top = My.Computer.Screen.WorkingArea.Height \ 2 - Me.Height \ 2
        Me.Left = My.Computer.Screen.WorkingArea.Width \ 2 - Me.Width \ 2

        Me.Icon = FrmMain.Icon
        ' KeyPreview lets FrmConfig_KeyDown see keys pressed in any child control.
        Me.KeyPreview = True

        Dim iniFile As New ini
        iniFile.FicheiroIni = mySession.FicheiroIni

        ' sControlo is the key for both DesencriptaPass and EncriptaPass, so a different value
        ' here would not read back passwords saved under the old one.
        sControlo = iniFile.Ler("Diversos", "Controlo", False)

        If sControlo = "" Then
            MsgBox("Falta o parâmetro Controlo!", vbInformation, "EDI Fornecedores")
            Me.Close()
        End If

        LimpaForm()
        LerParametros()
    End Sub

    Sub LimpaForm()

    End Sub

    Private Sub FrmConfig_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Enter moves focus to the next control and Escape to the previous one; suppressing the
        ' key stops the focused control from also handling it.
        If e.KeyData = Keys.Enter Then
            e.SuppressKeyPress = True
            SendKeys.Send("{TAB}")
        End If
        If e.KeyData = Keys.Escape Then
            e.SuppressKeyPress = True
            SendKeys.Send("+{TAB}")
        End If
    End Sub

    Private Sub bt_sair_Click(sender As Object, e As EventArgs) Handles bt_sair.Click
        Me.Close()
    End Sub

    Private Sub FrmConfig_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        e.Cancel = False
    End Sub

    Public Sub LerParametros()

        ' mydt is kept so that Bt_Conf_Click edits this same table and the save writes back under
        ' the same number 1.
        mydt = oDados.LerConfig_FTP(1)
        If mydt.Rows.Count > 0 Then
            Tb_Host.Text = mydt.Rows(0).Item("FTP_Host").ToString
            Tb_Protocol.Text = mydt.Rows(0).Item("FTP_Protocolo").ToString
            Tb_Porta.Text = mydt.Rows(0).Item("FTP_Port").ToString
            Tb_User.Text = mydt.Rows(0).Item("FTP_User").ToString
            ' The stored password is encrypted, so it is decrypted with sControlo before being
            ' shown.
            Tb_Pass.Text = DesencriptaPass(mydt.Rows(0).Item("FTP_Pass").ToString, sControlo)

            Tb_Remote_ENF.Text = mydt.Rows(0).Item("FTP_RemoteDir_ENF").ToString
            Tb_Remote_CENF.Text = mydt.Rows(0).Item("FTP_RemoteDir_CENF").ToString
            Tb_Local_ENF.Text = mydt.Rows(0).Item("FTP_LocalDir_ENF").ToString
            Tb_Local_CENF.Text = mydt.Rows(0).Item("FTP_LocalDir_CENF").ToString

            rsMode = RsTipo.UpdateRecord
        Else
            rsMode = RsTipo.NewRecord
        End If

    End Sub

    ''' <summary>
    ''' The form closes once the row is saved. When the save fails, the message says so and the form
    ''' stays open with the fields as typed.
    ''' </summary>
    Private Sub Bt_Conf_Click(sender As Object, e As EventArgs) Handles Bt_Conf.Click
        ' Stays False if any step in the Try throws, so exceptions and a False result from
        ' EscreverConfig_FTP both take the failure branch.
        Dim bGravou As Boolean = False
        Try
            If rsMode = RsTipo.NewRecord Then
                Dim NovaLinha As DataRow = mydt.NewRow
                NovaLinha("Numero") = 1
                NovaLinha("FTP_Host") = Tb_Host.Text.ToString
                NovaLinha("FTP_Protocolo") = Tb_Protocol.Text.ToString
                NovaLinha("FTP_Port") = Tb_Porta.Text.ToString
                NovaLinha("FTP_User") = Tb_User.Text.ToString
                NovaLinha("FTP_Pass") = EncriptaPass(Tb_Pass.Text.ToString)

                NovaLinha("FTP_RemoteDir_ENF") = Tb_Remote_ENF.Text.ToString
                NovaLinha("FTP_RemoteDir_CENF") = Tb_Remote_CENF.Text.ToString
                NovaLinha("FTP_LocalDir_ENF") = Tb_Local_ENF.Text.ToString
                NovaLinha("FTP_LocalDir_CENF") = Tb_Local_CENF.Text.ToString

                mydt.Rows.Add(NovaLinha)
            Else
                mydt.Rows(0).Item("Numero") = 1
                mydt.Rows(0).Item("FTP_Host") = Tb_Host.Text.ToString
                mydt.Rows(0).Item("FTP_Protocolo") = Tb_Protocol.Text.ToString
                mydt.Rows(0).Item("FTP_Port") = Tb_Porta.Text.ToString
                mydt.Rows(0).Item("FTP_User") = Tb_User.Text.ToString
                mydt.Rows(0).Item("FTP_Pass") = EncriptaPass(Tb_Pass.Text.ToString)

                mydt.Rows(0).Item("FTP_RemoteDir_ENF") = Tb_Remote_ENF.Text.ToString
                mydt.Rows(0).Item("FTP_RemoteDir_CENF") = Tb_Remote_CENF.Text.ToString
                mydt.Rows(0).Item("FTP_LocalDir_ENF") = Tb_Local_ENF.Text.ToString
                mydt.Rows(0).Item("FTP_LocalDir_CENF") = Tb_Local_CENF.Text.ToString
            End If
            bGravou = oDados.EscreverConfig_FTP(mydt, 1)
        Catch ex As Exception
        End Try
        If Not bGravou Then
            ' Reverts the edits, or removes the added row, so another click starts again from the
            ' loaded state instead of adding a second row.
            mydt.RejectChanges()
            MsgBox("Impossível a gravação!", MsgBoxStyle.Critical, "EDI Fornecedores")
            Exit Sub
        End If
        ' Reuses the exit button handler to close the form after a successful save.
        bt_sair_Click(sender, e)

    End Sub

    ''' <summary>
    ''' Asks the database function U_EPass to encrypt inPass with sControlo and returns the first
    ''' column of the single result row.
    ''' </summary>
    Public Function EncriptaPass(ByVal inPass As String)
        Dim ds As New DataTable
        Dim sConexao As New SqlClient.SqlConnection(mySession.ConnectionString)

        Dim sdaoComando As SqlClient.SqlCommand
        Dim sdaoAdaptador As SqlClient.SqlDataAdapter
        Try
            sdaoComando = New SqlClient.SqlCommand("SELECT [dbo].[U_EPass] ( @inPass , @sControlo )", sConexao)
            sdaoComando.Parameters.AddWithValue("@inPass", inPass)
            sdaoComando.Parameters.AddWithValue("@sControlo", sControlo)
            sConexao.Open()
            sdaoAdaptador = New SqlClient.SqlDataAdapter(sdaoComando)
            sdaoAdaptador.Fill(ds)
            sConexao.Close()
            Return ds.Rows(0).Item(0)

        Catch ex As Exception
            ' On any error the form is closed and End then ends the whole application.
            Me.Close()
            End
        End Try
    End Function

End Class
