''' <summary>
''' The login and the main window.
''' </summary>
Public Class LoginTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of the class for each Fact, so every test gets its own Ambiente,
    ''' and Dispose releases it when the test ends.
    ''' </summary>
    Private ReadOnly oAmbiente As New Ambiente

    <Fact>
    Public Sub Login_deixa_seguir_o_ADMIN_e_recusa_a_password_errada()
        Dim lMensagens As New List(Of String)
        ' This overload collects the warnings in the list instead of showing them, and a wrong
        ' password for a real user gives exactly this one message.
        Assert.False(Ambiente.Entrar("ADMIN", "errada", lMensagens).PodeSeguir)
        Assert.Equal({"Utilizador ou password inválidos!"}, lMensagens)
        Assert.False(Ambiente.Entrar("NINGUEM", "admin").PodeSeguir)

        ' A successful login fills mySession, and the checks below read it directly.
        Assert.True(Ambiente.Entrar("ADMIN", "admin").PodeSeguir)
        Assert.Equal("ADMIN", mySession.User_Id)
        Assert.Equal("Administrador", mySession.User_Name)
        Assert.Equal(2, mySession.User_Nivel)
    End Sub

    <Fact>
    Public Sub Menu_abre_cada_ecra_e_Sair_fecha_o_programa()
        Ambiente.Entrar("ADMIN", "admin")
        Dim oMain As New FrmMain
        oMain.Show()
        Dim lAbertos As New List(Of String)
        For Each oItem As ToolStripMenuItem In {oMain.Mn_Utilizadores, oMain.Mn_Fornecedores, oMain.Mn_Config, oMain.Mn_Consultar, oMain.Mn_DatasEntrega}
            Ambiente.Janelas(Sub() oItem.PerformClick(), Sub(f)
                                                             lAbertos.Add(f.GetType().Name)
                                                             f.DialogResult = DialogResult.Cancel
                                                         End Sub)
        Next
        Assert.Equal({"FrmUtilizadores", "FrmFornecedores", "FrmConfig", "FrmConsultar", "FrmDatasEntrega"}, lAbertos)
        ' Sair must dispose the main form, not just hide it.
        oMain.Mn_Sair.PerformClick()
        Assert.True(oMain.IsDisposed)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        oAmbiente.Dispose()
    End Sub

End Class
