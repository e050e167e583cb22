' Collects two start/end code ranges: the Tb_For boxes are filled from the Fornecedores lookup,
' and the Tb_Art boxes from the Artigos lookup. Picker buttons or Ctrl+L in a box open a Cl_Listas
' lookup, copy the chosen code into that box and tab onward. LimpaForm sets the defaults on load
' and on cancel. Enter and Escape move focus forward and back through the tab order.
Imports System.Data.SqlClient
Imports System.ComponentModel


Public Class FrmDatasEntrega

    Dim odados As New CL_Dados   

    Private Sub FrmDatasEntrega_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Integer division centres the form in the screen working area, e.g. a working height of
        ' 1040 and a form height of 400 give Top = 520 - 200 = 320.
        Me.Top = (My.Computer.Screen.WorkingArea.Height \ 2) - (Me.Height \ 2)
        Me.Left = (My.Computer.Screen.WorkingArea.Width \ 2) - (Me.Width \ 2)
        Me.Icon = FrmMain.Icon
        ' KeyPreview lets the form's KeyDown handler see Enter and Escape before the focused
        ' control does.
        Me.KeyPreview = True
        LimpaForm()
    End Sub


    ''' <summary>
    ''' Resets both ranges to their widest defaults and hides Grid; both load and cancel rely on
    ''' this.
    ''' </summary>
    Sub LimpaForm()
        Tb_For_Ini.Text = ""
        ' The end boxes start at "zzzzzzzzz", which sorts after codes made of digits and lowercase
        ' letters in an ordinal text comparison, so the default range spans them.
        Tb_For_Fim.Text = "zzzzzzzzz"
        Tb_Art_Ini.Text = ""
        Tb_Art_Fin.Text = "zzzzzzzzz"
        Grid.Visible = False
    End Sub

    Private Sub FrmDatasEntrega_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyData = Keys.Enter Then
            ' Suppressing the key stops the focused control from also handling Enter, so the only
            ' effect is the simulated Tab.
            e.SuppressKeyPress = True
            SendKeys.Send("{TAB}")
            Exit Sub
        End If
        If e.KeyData = Keys.Escape Then
            e.SuppressKeyPress = True
            SendKeys.Send("+{TAB}")
            Exit Sub
        End If
    End Sub


    Private Sub FrmDatasEntrega_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Close is never blocked here.
        e.Cancel = False
    End Sub

    Private Sub Bt_Lista_For_Ini_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_Lista_For_Ini.Click
        Dim oLista As New Cl_Listas
        Dim sCodigo As String
        sCodigo = oLista.Fornecedores
        ' VB string comparison treats Nothing as "", so an empty or Nothing result from the lookup
        ' only refocuses the box.
        If sCodigo > "" Then
            Me.Tb_For_Ini.Text = sCodigo.ToString
            Me.Tb_For_Ini.Select()
            ' Selecting the box first makes the simulated Tab move on from it, not from the picker
            ' button.
            SendKeys.Send("{TAB}")
        Else
            Me.Tb_For_Ini.Select()
        End If
        oLista = Nothing
    End Sub

    Private Sub Bt_Lista_For_Fim_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_Lista_For_Fim.Click
        Dim oLista As New Cl_Listas
        Dim sCodigo As String
        sCodigo = oLista.Fornecedores
        If sCodigo > "" Then
            Me.Tb_For_Fim.Text = sCodigo.ToString
            Me.Tb_For_Fim.Select()
            SendKeys.Send("{TAB}")
        Else
            Me.Tb_For_Fim.Select()
        End If
        oLista = Nothing
    End Sub

    Private Sub Bt_Lista_Art_Ini_Click(sender As Object, e As EventArgs) Handles Bt_Lista_Art_Ini.Click
        Dim oLista As New Cl_Listas
        Dim sCodigo As String
        sCodigo = oLista.Artigos
        If sCodigo > "" Then
            Tb_Art_Ini.Text = sCodigo.ToString
            Tb_Art_Ini.Select()
            SendKeys.Send("{TAB}")
        Else
            Tb_Art_Ini.Select()
        End If
        oLista = Nothing
    End Sub

    Private Sub Bt_Lista_Art_Fin_Click(sender As Object, e As EventArgs) Handles Bt_Lista_Art_Fin.Click
        Dim oLista As New Cl_Listas
        Dim sCodigo As String
        sCodigo = oLista.Artigos
        If sCodigo > "" Then
            Tb_Art_Fin.Text = sCodigo.ToString
            Tb_Art_Fin.Select()
            SendKeys.Send("{TAB}")
        Else
            Tb_Art_Fin.Select()
        End If
        oLista = Nothing
    End Sub

    ''' <summary>
    ''' Ctrl+L, checked on key release, reuses the matching button handler; the KeyEventArgs is
    ''' passed on as its EventArgs.
    ''' </summary>
    Private Sub Tb_For_Ini_KeyUp(sender As Object, e As KeyEventArgs) Handles Tb_For_Ini.KeyUp
        Select Case e.KeyCode
            Case Keys.L
                If e.Control Then Bt_Lista_For_Ini_Click(sender, e)
        End Select
    End Sub

    Private Sub Tb_For_Fim_KeyUp(sender As Object, e As KeyEventArgs) Handles Tb_For_Fim.KeyUp
        Select Case e.KeyCode
            Case Keys.L
                If e.Control Then Bt_Lista_For_Fim_Click(sender, e)
        End Select
    End Sub


    Private Sub Tb_Art_Ini_KeyUp(sender As Object, e As KeyEventArgs) Handles Tb_Art_Ini.KeyUp
        Select Case e.KeyCode
            Case Keys.L
                If e.Control Then Bt_Lista_Art_Ini_Click(sender, e)
        End Select
    End Sub

    Private Sub Tb_Art_Fin_KeyUp(sender As Object, e As KeyEventArgs) Handles Tb_Art_Fin.KeyUp
        Select Case e.KeyCode
            Case Keys.L
                If e.Control Then Bt_Lista_Art_Fin_Click(sender, e)
        End Select
    End Sub


    ''' <summary>
    ''' After resetting the ranges, focus returns to the first box so entry can start again.
    ''' </summary>
    Private Sub bt_cancelar_Click(sender As Object, e As EventArgs) Handles bt_cancelar.Click
        LimpaForm()
        Tb_For_Ini.Select()
    End Sub

    Private Sub bt_sair_Click(sender As Object, e As EventArgs) Handles bt_sair.Click
        Close()
    End Sub


End Class
