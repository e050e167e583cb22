''' <summary>
''' The catalogue update: each stored version runs its steps, then version 3 is written when
''' they all succeeded.
''' </summary>
Public Class CatalogoTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test method, so every test gets its own database copy
    ''' and server, and Dispose kills them afterwards.
    ''' </summary>
    Private ReadOnly oAmbiente As New Ambiente

    Private Function Versao() As Integer
        ' Reads VersaoCatalogo from the isi_Sistema row with Numero 82, the same row the tests'
        ' UPDATEs change; Rows(0) throws if that row is missing.
        Return oAmbiente.Consulta("SELECT VersaoCatalogo FROM isi_Sistema WHERE Numero = 82").Rows(0)(0)
    End Function

    Private Function Colunas(ByVal sTabela As String) As String
        ' SELECT * returns the columns in table order, so the joined names check order as well as
        ' presence, for example "CodFornec,EDI_ENF_Ativo".
        Return String.Join(",", oAmbiente.Consulta("SELECT * FROM " & sTabela).Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
    End Function

    <Fact>
    Public Sub Login_leva_a_versao_2_a_3_com_as_tabelas_ENF()
        ' The login alone must run the catalogue update, ending at version 3 with exactly these
        ' ENF columns in this order.
        Ambiente.Entrar("ADMIN", "admin")
        Assert.Equal(3, Versao())
        Assert.Equal("TPDOC,SERIE,NNUMDOC,ANO,Env,Env_Data,Env_Msg,Rec,Rec_Data", Colunas("isi_EDIF_ENF_Cab"))
        Assert.Equal("TPDOC,SERIE,NNUMDOC,ANO,NumLinha", Colunas("isi_EDIF_ENF_Lin"))
    End Sub

    <Fact>
    Public Sub Versao_0_cria_todas_as_tabelas_e_fica_em_0_se_uma_falha()
        Ambiente.Entrar("ADMIN", "admin")
        Dim oDados As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString}
        ' The tables are there, so each CREATE fails and the version is not written.
        oDados.ExecutaSql("UPDATE isi_Sistema SET VersaoCatalogo = 0 WHERE Numero = 82")
        ' dbUpdate's Boolean result is discarded here, so only the stored version, still 0, shows
        ' that the failed CREATEs stopped the write.
        Call New cl_DataBaseUpdate().dbUpdate(3)
        Assert.Equal(0, Versao())

        For Each sTabela As String In {"isi_EDIF_Utilizadores", "isi_EDIF_Forn", "isi_EDIF_Config", "isi_EDIF_ENF_Cab", "isi_EDIF_ENF_Lin"}
            ' ExecutaSql gives True on success, so each DROP must work before the update is run
            ' again from version 0.
            Assert.True(oDados.ExecutaSql("DROP TABLE " & sTabela))
        Next

        ' With the five tables gone, the same call must now return True and write 3, and version 0
        ' must create Utilizadores with Forn_Autoriz and no Acesso column.
        Assert.True(New cl_DataBaseUpdate().dbUpdate(3))
        Assert.Equal(3, Versao())
        Assert.Equal("CodUtil,Nome,Password,Nivel,Forn_Autoriz", Colunas("isi_EDIF_Utilizadores"))
        Assert.Equal("CodFornec,EDI_ENF_Ativo", Colunas("isi_EDIF_Forn"))
        Assert.Contains("FTP_LocalDir_CENF", Colunas("isi_EDIF_Config"))
        Assert.Contains("Env_Msg", Colunas("isi_EDIF_ENF_Cab"))
        Assert.Contains("NumLinha", Colunas("isi_EDIF_ENF_Lin"))
    End Sub

    <Fact>
    Public Sub Versao_1_troca_Acesso_por_Forn_Autoriz_cria_as_tabelas_ENF_e_outra_versao_nao_muda_nada()
        Ambiente.Entrar("ADMIN", "admin")
        Dim oDados As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString}
        ' These four statements rebuild the version 1 layout, with Acesso in place of Forn_Autoriz
        ' and no ENF tables; their results are not checked.
        oDados.ExecutaSql("ALTER TABLE isi_EDIF_Utilizadores DROP COLUMN Forn_Autoriz")
        oDados.ExecutaSql("ALTER TABLE isi_EDIF_Utilizadores ADD Acesso nvarchar(10) NULL")
        oDados.ExecutaSql("DROP TABLE isi_EDIF_ENF_Cab")
        oDados.ExecutaSql("DROP TABLE isi_EDIF_ENF_Lin")
        oDados.ExecutaSql("UPDATE isi_Sistema SET VersaoCatalogo = 1 WHERE Numero = 82")

        Call New cl_DataBaseUpdate().dbUpdate(3)
        Assert.Equal(3, Versao())
        Assert.Equal("CodUtil,Nome,Password,Nivel,Forn_Autoriz", Colunas("isi_EDIF_Utilizadores"))
        Assert.Contains("Env_Msg", Colunas("isi_EDIF_ENF_Cab"))
        Assert.Contains("NumLinha", Colunas("isi_EDIF_ENF_Lin"))

        ' A stored version of 7 matches no step, so dbUpdate must leave it at 7 rather than write
        ' 3.
        oDados.ExecutaSql("UPDATE isi_Sistema SET VersaoCatalogo = 7 WHERE Numero = 82")
        Call New cl_DataBaseUpdate().dbUpdate(3)
        Assert.Equal(7, Versao())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        oAmbiente.Dispose()
    End Sub

End Class
