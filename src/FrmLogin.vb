''' <summary>
''' Opens the database and checks the user's login before the rest of the program runs. On load it
''' creates the shared session, points it at EDIForn.ini beside the assembly and fills its
''' connection fields through Geral.Base; it then calls cl_DataBaseUpdate.dbUpdate(3), and a failed
''' connection ends the program. Bt_Ok checks the code and password with Cl_Utilizadores, stores the
''' user's code, name and level in the session, and sets PodeSeguir before closing. Cancel closes
''' with PodeSeguir still False.
''' </summary>
Public Class FrmLogin

    ''' <summary>
    ''' True once a user code and password were accepted; Program.Main reads it after the dialog.
    ''' </summary>
    Public PodeSeguir As Boolean = False

    Private Sub FrmLogin_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim sConnStrBD As String = String.Empty
        Dim sServidor As String = String.Empty
        Dim sUtilizador As String = String.Empty
        Dim sPassword As String = String.Empty
        Dim sBaseDados As String = String.Empty

        mySession = New cl_sessao
        mySession.FicheiroIni = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(FrmLogin).Assembly.Location), "EDIForn.ini")

        Dim oJanelas As New Geral.Base
        If oJanelas.LigacaoBaseDados(sConnStrBD, sServidor, sUtilizador, sPassword, sBaseDados, mySession.FicheiroIni) = True Then
            With mySession
                .ConnectionString = sConnStrBD
                .Servidor = sServidor
                .SqlUser = sUtilizador
                .SqlPassword = sPassword
                .NomeBaseDados = sBaseDados
            End With
        Else
            ' End stops the whole process at once, so no later form runs without a connection.
            MsgBox("Não foi possível ligar à base de dados!", MsgBoxStyle.Critical, sNomeAplicacao)
            End
        End If

        Dim oUpdate As New cl_DataBaseUpdate
        oUpdate.dbUpdate(3)
    End Sub

    Private Sub Bt_Ok_Click(sender As Object, e As EventArgs) Handles Bt_Ok.Click
        Dim oUtilizadores As New Cl_Utilizadores
        Dim sNome As String = String.Empty
        Dim iNivel As Integer = 0

        If oUtilizadores.Utilizador_ValidarPassword(Tb_Utilizador.Text, Tb_Password.Text, sNome, iNivel, "", "", "") Then
            mySession.User_Id = Tb_Utilizador.Text
            mySession.User_Name = sNome
            mySession.User_Nivel = iNivel
            PodeSeguir = True
            Close()
        Else
            MsgBox("Utilizador ou password inválidos!", MsgBoxStyle.Exclamation, sNomeAplicacao)
            ' Only the password is cleared, so the user code stays for another try.
            Tb_Password.Text = ""
            Tb_Password.Select()
        End If
    End Sub

    Private Sub Bt_Cancelar_Click(sender As Object, e As EventArgs) Handles Bt_Cancelar.Click
        Close()
    End Sub

End Class
