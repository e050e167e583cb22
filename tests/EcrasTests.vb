''' <summary>
''' The SFTP settings (FrmConfig), the purchase orders (FrmConsultar) and the delivery dates' lists
''' (FrmDatasEntrega).
''' </summary>
Public Class EcrasTests
    Implements IDisposable

    ''' <summary>
    ''' Each test starts on a fresh database, and the constructor then logs in as ADMIN so the forms
    ''' and Consulta have a session connection string.
    ''' </summary>
    Private ReadOnly oAmbiente As New Ambiente

    Public Sub New()
        Ambiente.Entrar("ADMIN", "admin")
    End Sub

    <Fact>
    Public Sub Config_insere_a_linha_1_e_devolve_os_campos_ao_reabrir()
        Dim oConfig As New FrmConfig
        oConfig.Show()
        oConfig.Tb_Host.Text = "127.0.0.1"
        oConfig.Tb_Protocol.Text = "SFTP"
        oConfig.Tb_Porta.Text = "2222"
        oConfig.Tb_User.Text = "edi"
        oConfig.Tb_Pass.Text = "segredo"
        oConfig.Tb_Remote_ENF.Text = "/srv/edi/ENF/"
        oConfig.Tb_Local_ENF.Text = "/tmp"
        ' Confirming must save and close the form, and the stored FTP_Pass must differ from the
        ' typed text, so the password is not kept as typed.
        oConfig.Bt_Conf.PerformClick()
        Assert.True(oConfig.IsDisposed)
        Dim dt As DataTable = oAmbiente.Consulta("SELECT Numero, FTP_Pass FROM isi_EDIF_Config")
        Assert.Equal(1, dt.Rows.Count)
        Assert.NotEqual("segredo", dt.Rows(0)("FTP_Pass"))

        ' With one connection in the pool, reading the password must give it back.
        Dim sLigacao As String = mySession.ConnectionString
        ' All calls share this one-connection pool, so if loading the form kept its connection
        ' open, the Consulta below would wait the two-second timeout and fail.
        mySession.ConnectionString &= ";Max Pool Size=1;Connect Timeout=2"
        oConfig = New FrmConfig
        oConfig.Show()
        Assert.Equal(1, oAmbiente.Consulta("SELECT Numero FROM isi_EDIF_Config").Rows.Count)
        ' Restored before the asserts, so the later forms and queries use the normal pool.
        mySession.ConnectionString = sLigacao
        Assert.Equal("segredo", oConfig.Tb_Pass.Text)
        Assert.Equal("2222", oConfig.Tb_Porta.Text)
        Assert.Equal("/srv/edi/ENF/", oConfig.Tb_Remote_ENF.Text)
        ' Changing only the port and confirming again must update row 1, not add a row; the
        ' reopened form then shows 22 and the same password.
        oConfig.Tb_Porta.Text = "22"
        oConfig.Bt_Conf.PerformClick()

        oConfig = New FrmConfig
        oConfig.Show()
        Assert.Equal("22", oConfig.Tb_Porta.Text)
        Assert.Equal("segredo", oConfig.Tb_Pass.Text)
        oConfig.Close()
        Assert.Equal(1, oAmbiente.Consulta("SELECT Numero FROM isi_EDIF_Config").Rows.Count)
    End Sub

    <Fact>
    Public Sub Config_recusada_pela_base_de_dados_avisa_e_fica_aberta()
        ' Both forms load before either saves; the second saves first, so the first one's save is
        ' refused by the database and it must warn, stay open and keep its text.
        Dim oPrimeira As New FrmConfig, oSegunda As New FrmConfig
        oPrimeira.Show()
        oSegunda.Show()
        oSegunda.Tb_Host.Text = "segunda"
        oSegunda.Bt_Conf.PerformClick()
        oPrimeira.Tb_Host.Text = "primeira"
        ' Janelas answers the message box with OK through Aceitar and returns its text, which must
        ' be the only message.
        Assert.Equal({"Impossível a gravação!"}, Ambiente.Janelas(Sub() oPrimeira.Bt_Conf.PerformClick(), AddressOf Ambiente.Aceitar))
        Assert.False(oPrimeira.IsDisposed)
        Assert.Equal("primeira", oPrimeira.Tb_Host.Text)
        Assert.Equal("segunda", oAmbiente.Consulta("SELECT FTP_Host FROM isi_EDIF_Config").Rows(0)(0))
        oPrimeira.Close()
    End Sub

    <Fact>
    Public Sub Config_sem_Controlo_da_a_mensagem()
        ' Rewrites the ini next to the exe without its Controlo line; FrmConfig shows the message
        ' while loading, which Janelas catches because Show runs inside the action.
        File.WriteAllLines(Ambiente.Ini, File.ReadAllLines(Ambiente.Ini).Where(Function(l) Not l.StartsWith("Controlo")))
        Assert.Equal({"Falta o parâmetro Controlo!"}, Ambiente.Janelas(Sub() Call New FrmConfig().Show(), AddressOf Ambiente.Aceitar))
    End Sub

    <Fact>
    Public Sub Consultar_lista_as_ENF_dos_fornecedores_ativos_com_os_limites_incluidos()
        Dim oConsultar As New FrmConsultar
        oConsultar.Show()
        ' The bounds are inclusive: F001 on 2025-03-10 and F002 on 2026-03-02 sit exactly on the
        ' limits and still appear, in date order.
        oConsultar.Tb_For_Ini.Text = "F001"
        oConsultar.Tb_For_Fim.Text = "F002"
        oConsultar.dtp_PrData.Value = #3/10/2025#
        oConsultar.dtp_UltData.Value = #3/2/2026#
        oConsultar.Bt_Atual.PerformClick()
        Assert.True(oConsultar.Grid.Visible)
        Dim oRegistos = oConsultar.Grid.Table.Records
        Assert.Equal({"F001/1/2025-03-10", "F002/2/2025-06-21", "F001/1/2026-01-15", "F002/3/2026-03-02"},
                     Enumerable.Range(0, oRegistos.Count).Select(Function(i) oRegistos(i).GetValue("Terceiro") & "/" & oRegistos(i).GetValue("Numero") & "/" & Format(oRegistos(i).GetValue("Data"), "yyyy-MM-dd")))
        ' The Controlo column must be shown under the header Enviar.
        Assert.Equal("Enviar", oConsultar.Grid.TableDescriptor.Columns("Controlo").HeaderText)

        oConsultar.dtp_PrData.Value = #1/1/2024#
        oConsultar.dtp_UltData.Value = #12/31/2024#
        ' A 2024 range finds nothing, so the message appears and the grid is hidden again.
        Assert.Equal({"Não existe informação para as condições solicitadas!"}, Ambiente.Janelas(Sub() oConsultar.Bt_Atual.PerformClick(), AddressOf Ambiente.Aceitar))
        Assert.False(oConsultar.Grid.Visible)
        oConsultar.Dispose()
    End Sub

    <Fact>
    Public Sub DatasEntrega_listas_enchem_as_caixas_e_Cancelar_repoe()
        Dim oDatas As New FrmDatasEntrega
        oDatas.Show()
        ' Each list button opens a pick list; Escolher picks the row and presses Enter, which
        ' fills that box, while Cancel leaves Tb_Art_Ini empty.
        Ambiente.Janelas(Sub() oDatas.Bt_Lista_For_Ini.PerformClick(), Ambiente.Escolher("F002"))
        Ambiente.Janelas(Sub() oDatas.Bt_Lista_Art_Fin.PerformClick(), Ambiente.Escolher("A004"))
        Ambiente.Janelas(Sub() oDatas.Bt_Lista_Art_Ini.PerformClick(), Sub(f) f.DialogResult = DialogResult.Cancel)
        Assert.Equal("F002", oDatas.Tb_For_Ini.Text)
        Assert.Equal("A004", oDatas.Tb_Art_Fin.Text)
        Assert.Equal("", oDatas.Tb_Art_Ini.Text)

        ' Cancelar resets the boxes to their defaults: empty for the supplier lower bound, and
        ' nine z's for the article upper bound, which sorts after codes such as A004.
        oDatas.bt_cancelar.PerformClick()
        Assert.Equal("", oDatas.Tb_For_Ini.Text)
        Assert.Equal("zzzzzzzzz", oDatas.Tb_Art_Fin.Text)
        oDatas.bt_sair.PerformClick()
        Assert.True(oDatas.IsDisposed)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        oAmbiente.Dispose()
    End Sub

End Class
