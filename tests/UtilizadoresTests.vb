''' <summary>
''' Users: FrmUtilizadores reads a code when the field is left, saves, deletes and refuses.
''' </summary>
Public Class UtilizadoresTests
    Implements IDisposable

    Private ReadOnly oAmbiente As New Ambiente
    Private ReadOnly oForm As FrmUtilizadores

    ''' <summary>
    ''' This runs before each test. It logs in first and then shows the form, because focus changes
    ''' and Validating only take effect on a visible form.
    ''' </summary>
    Public Sub New()
        Ambiente.Entrar("ADMIN", "admin")
        oForm = New FrmUtilizadores
        oForm.Show()
    End Sub

    ''' <summary>
    ''' Types the code and leaves the field for Confirmar, which runs its Validating.
    ''' </summary>
    Private Sub Ler(ByVal sCodigo As String)
        ' The focus has to be in the code field before it moves to Bt_Conf. That move is what
        ' raises the field's Validating, which loads an existing user.
        oForm.Tb_codigo.Focus()
        oForm.Tb_codigo.Text = sCodigo
        oForm.Bt_Conf.Focus()
    End Sub

    ''' <summary>
    ''' Reads the stored row straight through Cl_Utilizadores, without the form, so the tests check
    ''' what was really saved.
    ''' </summary>
    Private Function Guardado(ByVal sCodigo As String) As DataTable
        Return New Cl_Utilizadores().Ler(sCodigo)
    End Function

    <Fact>
    Public Sub Cria_altera_e_anula_um_utilizador()
        Ler("JOAO")
        oForm.tb_nome.Text = "João"
        oForm.tb_password.Text = "segredo"
        oForm.cb_Nivel.SelectedIndex = 1
        oForm.Tb_Acessos.Text = "F001"
        oForm.Bt_Conf.PerformClick()
        ' After a save the form clears the code field.
        Assert.Equal("", oForm.Tb_codigo.Text)
        Assert.Equal("João", Guardado("JOAO").Rows(0)("Nome"))
        ' The stored password must differ from the typed text.
        Assert.NotEqual("segredo", Guardado("JOAO").Rows(0)("Password"))

        Ler("JOAO")
        Assert.Equal("João", oForm.tb_nome.Text)
        ' The form shows the typed password again even though the stored value differs.
        Assert.Equal("segredo", oForm.tb_password.Text)
        Assert.Equal(1, oForm.cb_Nivel.SelectedIndex)
        Assert.Equal("F001", oForm.Tb_Acessos.Text)
        oForm.tb_nome.Text = "João Silva"
        oForm.cb_Nivel.SelectedIndex = 2
        oForm.Bt_Conf.PerformClick()
        ' Saving a code that already exists updates that row and does not add a second one.
        Assert.Equal(1, Guardado("JOAO").Rows.Count)
        Assert.Equal("João Silva", Guardado("JOAO").Rows(0)("Nome"))
        Assert.Equal(2, Guardado("JOAO").Rows(0)("Nivel"))

        Ler("JOAO")
        ' Janelas returns the messages shown during the click. Ambiente.Aceitar answers yes to the
        ' confirmation, and ADMIN has to stay untouched.
        Assert.Equal({"Confirma a anulação do Utilizador? "}, Ambiente.Janelas(Sub() oForm.Bt_Anular.PerformClick(), AddressOf Ambiente.Aceitar))
        Assert.Equal(0, Guardado("JOAO").Rows.Count)
        Assert.Equal(1, Guardado("ADMIN").Rows.Count)
    End Sub

    <Fact>
    Public Sub Codigo_nome_ou_password_vazios_sao_recusados()
        Dim sMensagem As String = "Impossível a gravação!" & vbNewLine & "Faltam campo(s) obrigatório(s)."
        Ler("MARIA")
        oForm.tb_password.Text = "segredo"
        ' Here the name is still empty.
        Assert.Equal({sMensagem}, Ambiente.Janelas(Sub() oForm.Bt_Conf.PerformClick(), AddressOf Ambiente.Aceitar))
        oForm.tb_nome.Text = "Maria"
        oForm.tb_password.Text = ""
        Assert.Equal({sMensagem}, Ambiente.Janelas(Sub() oForm.Bt_Conf.PerformClick(), AddressOf Ambiente.Aceitar))
        oForm.tb_password.Text = "segredo"
        ' The code is cleared by setting Text directly, so no Validating runs.
        oForm.Tb_codigo.Text = ""
        Assert.Equal({sMensagem}, Ambiente.Janelas(Sub() oForm.Bt_Conf.PerformClick(), AddressOf Ambiente.Aceitar))
        Assert.Equal(0, Guardado("MARIA").Rows.Count)
        Assert.Equal(0, Guardado("").Rows.Count)
    End Sub

    <Fact>
    Public Sub Gravacao_que_falha_avisa_e_nao_perde_o_utilizador()
        ' Escrever given an empty DataTable returns False and leaves ADMIN as it was.
        Assert.False(New Cl_Utilizadores().Escrever(New DataTable, "ADMIN"))
        Assert.Equal("Administrador", Guardado("ADMIN").Rows(0)("Nome"))

        Ler("RUI")
        oForm.tb_nome.Text = "Rui"
        oForm.tb_password.Text = "rui"
        ' The database can no longer be reached.
        mySession.ConnectionString = "Data Source=127.0.0.1,1;Connect Timeout=2"
        ' When the save fails the user sees one warning and the form keeps its fields, so the
        ' entry can be retried.
        Assert.Equal({"Impossível a gravação!"}, Ambiente.Janelas(Sub() oForm.Bt_Conf.PerformClick(), AddressOf Ambiente.Aceitar))
        Assert.Equal("RUI", oForm.Tb_codigo.Text)
        Assert.Equal("Rui", oForm.tb_nome.Text)
    End Sub

    <Fact>
    Public Sub Lista_escolhe_o_codigo_e_le_o_utilizador()
        Ler("RUI")
        oForm.tb_nome.Text = "Rui"
        oForm.tb_password.Text = "rui"
        oForm.Bt_Conf.PerformClick()

        ' Ambiente.Escolher builds a callback that picks RUI in the list window. Cancelling
        ' afterwards must leave the code as it is.
        Ambiente.Janelas(Sub() oForm.Bt_lista.PerformClick(), Ambiente.Escolher("RUI"))
        Assert.Equal("RUI", oForm.Tb_codigo.Text)
        Ambiente.Janelas(Sub() oForm.Bt_lista.PerformClick(), Sub(f) f.DialogResult = DialogResult.Cancel)
        Assert.Equal("RUI", oForm.Tb_codigo.Text)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The form is disposed before the environment that it depends on.
        oForm.Dispose()
        oAmbiente.Dispose()
    End Sub

End Class
