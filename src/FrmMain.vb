''' <summary>
''' Main window: its title shows the logged-in user's name from the shared session, and each menu
''' item opens one form modally through Abre; Sair closes the window.
''' </summary>
Public Class FrmMain

    Private Sub FrmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = sNomeAplicacao & " - " & mySession.User_Name
    End Sub

    Private Sub Mn_Utilizadores_Click(sender As Object, e As EventArgs) Handles Mn_Utilizadores.Click
        Abre(New FrmUtilizadores)
    End Sub

    Private Sub Mn_Fornecedores_Click(sender As Object, e As EventArgs) Handles Mn_Fornecedores.Click
        Abre(New FrmFornecedores)
    End Sub

    Private Sub Mn_Config_Click(sender As Object, e As EventArgs) Handles Mn_Config.Click
        Abre(New FrmConfig)
    End Sub

    Private Sub Mn_Consultar_Click(sender As Object, e As EventArgs) Handles Mn_Consultar.Click
        Abre(New FrmConsultar)
    End Sub

    Private Sub Mn_DatasEntrega_Click(sender As Object, e As EventArgs) Handles Mn_DatasEntrega.Click
        Abre(New FrmDatasEntrega)
    End Sub

    Private Sub Abre(ByVal oForm As Form)
        ' ShowDialog leaves the form undisposed after it closes, so Using disposes it, and each
        ' menu click builds a fresh form.
        Using oForm
            oForm.ShowDialog(Me)
        End Using
    End Sub

    Private Sub Mn_Sair_Click(sender As Object, e As EventArgs) Handles Mn_Sair.Click
        Close()
    End Sub

End Class
