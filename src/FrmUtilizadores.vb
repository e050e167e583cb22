#Region " Imports "

Imports System
Imports System.Windows.Forms
Imports System.Data
Imports Geral


#End Region


Public Class FrmUtilizadores

#Region " Declaracoes "

    ''' <summary>
    ''' Set by the exit paths so that Tb_codigo_Validating returns without a lookup, and reset by
    ''' LimpaForm.
    ''' </summary>
    Private myQueroSair As Boolean = False
    ''' <summary>
    ''' The table returned by Ler for the current code. It stays loaded between validation and
    ''' saving because Bt_Conf_Click edits it and passes it to Escrever.
    ''' </summary>
    Private dtUtil As DataTable
    ''' <summary>
    ''' Tells Bt_Conf_Click whether to add a new row or edit the row that was read.
    ''' </summary>
    Private rsMode As RsTipo


    Enum RsTipo
        NewRecord = 1
        UpdateRecord = 2
    End Enum

#End Region


#Region " Load "

    Private Sub frmUtilizadores_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Top = (My.Computer.Screen.WorkingArea.Height \ 2) - (Me.Height \ 2)
        Me.Left = (My.Computer.Screen.WorkingArea.Width \ 2) - (Me.Width \ 2)
        Me.Icon = FrmMain.Icon
        Me.Text = "Utilizadores"
        Me.KeyPreview = True
        LimpaForm()
    End Sub

#End Region

#Region " EVENTOS "
    ''' <summary>
    ''' Because KeyPreview is on, Enter pressed in any control moves focus like Tab, and suppressing
    ''' the key stops the Enter from reaching the control.
    ''' </summary>
    Private Sub frmUtilizadores_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyData = Keys.Enter Then
            e.SuppressKeyPress = True
            SendKeys.Send("{TAB}")
        End If
    End Sub


    Private Sub LimpaForm()
        Tb_codigo.Text = ""
        tb_nome.Text = ""
        tb_password.Text = ""
        Tb_Acessos.Text = ""
        ' The combo is refilled each time, so its index is what gets stored as Nivel: 0 Vendas, 1
        ' Compras, 2 Administrador.
        cb_Nivel.Items.Clear()
        cb_Nivel.Items.Add("Vendas")
        cb_Nivel.Items.Add("Compras")
        cb_Nivel.Items.Add("Administrador")
        cb_Nivel.SelectedIndex = 0

        lb_Codigo.BorderStyle = BorderStyle.None
        lb_nome.BorderStyle = BorderStyle.None
        lb_nivel.BorderStyle = BorderStyle.None
        lb_password.BorderStyle = BorderStyle.None
        lb_Acessos.BorderStyle = BorderStyle.None

        myQueroSair = False
    End Sub


    Private Sub Bt_lista_Click(sender As System.Object, e As System.EventArgs) Handles Bt_lista.Click

        Dim lista As New Cl_Listas
        Dim stemp As String

        stemp = lista.Utilizadores
        If stemp > "" Then
            Me.Tb_codigo.Text = stemp.ToString
            Me.Tb_codigo.Select()
            ' Moving focus off the code box raises its Validating event, which loads the chosen
            ' user into the form.
            SendKeys.Send("{TAB}")
        Else
            Me.Tb_codigo.Select()
        End If
        lista = Nothing

    End Sub


    Private Sub Tb_codigo_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles Tb_codigo.Validating
        Dim leitura As Cl_Utilizadores
        If myQueroSair = True Then
            e.Cancel = False
            Exit Sub
        End If

        If Trim(Tb_codigo.Text) = "" Then
            e.Cancel = False
            Exit Sub
        End If

        leitura = New Cl_Utilizadores
        ' Single quotes are stripped before the lookup, so a code typed as O'Neil is searched and
        ' stored as ONeil.
        Tb_codigo.Text = Replace(Tb_codigo.Text, "'", "")

        dtUtil = leitura.Ler(Tb_codigo.Text)
        If dtUtil.Rows.Count > 0 Then
            rsMode = RsTipo.UpdateRecord
            ' The stored Nivel is used directly as the combo index, so a stored 1 selects Compras.
            tb_nome.Text = dtUtil.Rows(0)!Nome
            cb_Nivel.SelectedIndex = dtUtil.Rows(0)!Nivel

            Dim base As New Geral.Base
            ' The stored password is decrypted for display.
            tb_password.Text = base.Desencripta(dtUtil.Rows(0).Item("Password"))
            Tb_Acessos.Text = RotinasComuns.TransformaEmString(dtUtil.Rows(0).Item("Forn_Autoriz"))


        Else
            ' No match leaves dtUtil as the empty table from Ler, which provides the columns for
            ' NewRow when saving.
            rsMode = RsTipo.NewRecord

        End If


    End Sub

    Private Sub Bt_Conf_Click(sender As System.Object, e As System.EventArgs) Handles Bt_Conf.Click
        If Trim(Tb_codigo.Text) = "" Or tb_nome.Text = "" Or tb_password.Text = "" Then
            MsgBox("Impossível a gravação!" & vbNewLine & "Faltam campo(s) obrigatório(s).", MsgBoxStyle.Information, "EDI Fornecedores")
            Exit Sub
        End If

        Dim bGravou As Boolean = False

        ' Any exception leaves bGravou False, so the failure path below handles both a thrown
        ' error and a False result from Escrever.
        Try
            Dim myRow As DataRow
            Dim oUtilizadores As Cl_Utilizadores

            If rsMode = RsTipo.NewRecord Then
                myRow = dtUtil.NewRow
                myRow("CodUtil") = Tb_codigo.Text.ToString
                myRow("Nome") = tb_nome.Text.ToString
                myRow("Password") = tb_password.Text.ToString
                myRow("Nivel") = cb_Nivel.SelectedIndex
                myRow("Forn_Autoriz") = Tb_Acessos.Text.ToString
                dtUtil.Rows.Add(myRow)

            Else
                dtUtil.Rows(0)!Nome = tb_nome.Text.ToString
                dtUtil.Rows(0)!Password = tb_password.Text.ToString
                dtUtil.Rows(0)!Nivel = cb_Nivel.SelectedIndex
                dtUtil.Rows(0)!Forn_Autoriz = Tb_Acessos.Text.ToString
            End If

            oUtilizadores = New Cl_Utilizadores
            bGravou = oUtilizadores.Escrever(dtUtil, Me.Tb_codigo.Text)

        Catch ex As Exception

        End Try

        ' The fields stay as typed and the table as read, so that Confirmar can be pressed again.
        If Not bGravou Then
            ' RejectChanges removes a row added for a new record or restores the edited values.
            If dtUtil IsNot Nothing Then dtUtil.RejectChanges()
            MsgBox("Impossível a gravação!", MsgBoxStyle.Critical, "EDI Fornecedores")
            Exit Sub
        End If

        LimpaForm()
        Me.Tb_codigo.Select()

    End Sub

    Private Sub Bt_cancelar_Click(sender As System.Object, e As System.EventArgs) Handles Bt_cancelar.Click
        myQueroSair = True
        LimpaForm()
        Me.Tb_codigo.Select()
    End Sub

    Private Sub Bt_sair_Click(sender As System.Object, e As System.EventArgs) Handles Bt_sair.Click
        myQueroSair = True
        Me.Close()
    End Sub

    Private Sub frmUtilizadores_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Clearing Cancel lets the form close even if a field's Validating handler had cancelled.
        myQueroSair = True
        e.Cancel = False
    End Sub

    Private Sub Bt_Anular_Click(sender As System.Object, e As System.EventArgs) Handles Bt_Anular.Click
        Dim myReturn As Boolean
        myReturn = False
        ' DefaultButton2 makes No the default answer, so pressing Enter does not delete the user.
        If MsgBox("Confirma a anulação do Utilizador? ", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "EDI Fornecedores") = MsgBoxResult.Yes Then
            Dim myAnula As New Cl_Utilizadores
            myReturn = myAnula.Apagar(Me.Tb_codigo.Text.ToString)
            ' The form is cleared only when Apagar reports success, so after a failure the record
            ' stays on screen.
            If myReturn = True Then
                LimpaForm()
                Me.Tb_codigo.Select()
            End If
        End If
    End Sub

    Private Sub tb_nome_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles tb_nome.Validating
        ' Cancelling keeps focus in the name box until it has text.
        If tb_nome.Text = "" Then
            MsgBox("Campo obrigatório!", MsgBoxStyle.Information, "EDI Fornecedores")
            e.Cancel = True
        End If
    End Sub

    Private Sub tb_password_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles tb_password.Validating
        If tb_password.Text = "" Then
            MsgBox("Campo obrigatório!", MsgBoxStyle.Information, "EDI Fornecedores")
            e.Cancel = True
        End If
    End Sub


#End Region

End Class
