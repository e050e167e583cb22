''' <summary>
''' One document sent as the ERP calls the program, to the sshd of .ci/sshd, and the outcomes
''' that u_SP_EDIF_ENF_AposEnvio records.
''' </summary>
Public Class EnvioTests
    Implements IDisposable

    Private ReadOnly oAmbiente As New Ambiente
    ''' <summary>
    ''' A unique temporary folder receives the local copy of each generated file; Dispose deletes it
    ''' with its contents.
    ''' </summary>
    Private ReadOnly sLocal As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "edi-" & Guid.NewGuid().ToString("N"))).FullName
    ''' <summary>
    ''' The remote folder is also read and deleted as a local path, so the SFTP server must serve
    ''' this machine's own directory.
    ''' </summary>
    Private Const sRemoto As String = "/srv/edi/ENF/"

    ''' <summary>
    ''' The SFTP settings entered in FrmConfig as a user enters them.
    ''' </summary>
    Private Sub Configurar(ByVal sProtocolo As String, ByVal sPassword As String)
        Ambiente.Entrar("ADMIN", "admin")
        Dim oConfig As New FrmConfig
        oConfig.Show()
        oConfig.Tb_Host.Text = "127.0.0.1"
        oConfig.Tb_Protocol.Text = sProtocolo
        oConfig.Tb_Porta.Text = "2222"
        oConfig.Tb_User.Text = "edi"
        oConfig.Tb_Pass.Text = sPassword
        oConfig.Tb_Remote_ENF.Text = sRemoto
        oConfig.Tb_Local_ENF.Text = sLocal
        oConfig.Bt_Conf.PerformClick()
        ' Removes any remote file left by an earlier test, so the existence checks below see only
        ' this run.
        File.Delete(sRemoto & "ENF_A_1_2026.txt")
    End Sub

    Private Function Registo(ByVal iNum As Integer) As DataRow
        Return oAmbiente.Consulta("SELECT Env, Env_Msg FROM isi_EDIF_ENF_Cab WHERE TPDOC = 'ENF' AND SERIE = 'A' AND ANO = 2026 AND NNUMDOC = " & iNum).Rows(0)
    End Function

    <Fact>
    Public Sub Programa_com_argumento_envia_o_documento_e_regista_o_envio()
        Configurar("SFTP", "edi")
        ' Runs the exe under mono with one argument, the ini path followed by ENF, 2026, A and 1
        ' joined by pipes, as the ERP calls it; it must exit within 60 seconds.
        Dim oInfo As New ProcessStartInfo("mono", """" & Path.Combine(Ambiente.Pasta, "EDIForn.exe") & """ """ & Ambiente.Ini & "|ENF|2026|A|1""") With {.UseShellExecute = False}
        Using oPrograma As Process = Process.Start(oInfo)
            Assert.True(oPrograma.WaitForExit(60000))
        End Using

        Dim sConteudo As String = File.ReadAllText(Path.Combine(sLocal, "ENF_A_1_2026.txt"))
        ' The local file starts with the document's key fields, and the uploaded copy must hold
        ' the same text.
        Assert.StartsWith("DOC;ENF;A;1;2026", sConteudo)
        Assert.Equal(sConteudo, File.ReadAllText(sRemoto & "ENF_A_1_2026.txt"))
        ' Env True with an empty Env_Msg is what u_SP_EDIF_ENF_AposEnvio records for a successful
        ' send.
        Assert.True(Registo(1)("Env"))
        Assert.Equal("", Registo(1)("Env_Msg"))
    End Sub

    <Fact>
    Public Sub Documento_inexistente_regista_o_erro_do_procedimento_de_conteudo()
        Configurar("SFTP", "edi")
        ' Calls the command path in-process with the argument already split; document 9 makes the
        ' content procedure fail, its error lands in Env_Msg, and Env still reads True.
        Call New Cl_PorComando().EnviarUmDocumento({Ambiente.Ini, "ENF", "2026", "A", "9"})
        Assert.True(Registo(9)("Env"))
        Assert.StartsWith("Erro: u_SP_EDIF_ENF_ConteudoFich  ", Registo(9)("Env_Msg"))
    End Sub

    <Fact>
    Public Sub Password_SFTP_errada_regista_a_falha_do_envio()
        ' A wrong SFTP password must leave Env False with the SFTP error prefix and no remote
        ' file.
        Configurar("SFTP", "errada")
        Call New Cl_PorComando().EnviarUmDocumento({Ambiente.Ini, "ENF", "2026", "A", "1"})
        Assert.False(Registo(1)("Env"))
        Assert.StartsWith("Erro: Envio por SFTP  ", Registo(1)("Env_Msg"))
        Assert.False(File.Exists(sRemoto & "ENF_A_1_2026.txt"))
    End Sub

    <Fact>
    Public Sub Protocolo_FTP_nao_envia_e_regista_a_falha()
        ' With FTP the file is still written locally, but only SFTP is sent, giving exactly this
        ' message.
        Configurar("FTP", "edi")
        Call New Cl_PorComando().EnviarUmDocumento({Ambiente.Ini, "ENF", "2026", "A", "1"})
        Assert.True(File.Exists(Path.Combine(sLocal, "ENF_A_1_2026.txt")))
        Assert.False(File.Exists(sRemoto & "ENF_A_1_2026.txt"))
        Assert.False(Registo(1)("Env"))
        Assert.Equal("Erro: Envio por SFTP  Protocolo não suportado: FTP", Registo(1)("Env_Msg"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(sLocal, True)
        oAmbiente.Dispose()
    End Sub

End Class
