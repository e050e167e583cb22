' Data-access layer for supplier activation flags in isi_EDIF_Forn, ENF documents and numbered
' configuration rows in isi_EDIF_Config. Every method follows the same pattern: it builds a SQL
' string, creates a new Geral.AcessoDados, sets its connection string from mySession and runs one
' call on it. Reads go through DataTable_Get. Flag writes go through ExecutaSqlEmTransacao, and
' the configuration write goes through DataTable_Set. No state is kept between calls, so the
' methods can be called in any order.
Imports System.Data.SqlClient
Public Class CL_Dados
    Public Function ListaForn() As DataTable
        Dim sSQL As String = String.Empty
        ' Lists only suppliers whose isi_EDIF_Forn flag is 1. Suppliers with no matching row get
        ' NULL and fail the WHERE test, despite the outer join. Empty codes and suppliers marked
        ' INACTIVO = -1 are also left out.
        sSQL = " Select f.Codigo As 'Código', f.Nome as 'Nome Fornecedor'"
        sSQL += " From Fornec As f "
        sSQL += "  Left outer join isi_EDIF_Forn as fa ON fa.CodFornec=f.Codigo"
        sSQL += " where f.Codigo >'' and f.INACTIVO<>-1 and fa.EDI_ENF_Ativo=1"
        sSQL += " Order by f.Codigo "
        Dim oDM As New Geral.AcessoDados
        oDM.ConectionString = mySession.ConnectionString.ToString
        ListaForn = oDM.DataTable_Get(sSQL)
        oDM = Nothing
    End Function
    Public Function ListaArtigos() As DataTable
        Dim sSQL As String = String.Empty
        sSQL = "SELECT Codigo as 'Código', Nome as 'Nome Artigo' "
        ' Codigo > '' drops articles with an empty code, and ArtouDes = -1 marks rows that are
        ' excluded.
        sSQL += " FROM Artigos where ArtouDes<>-1 and Codigo>'' "
        sSQL += " Order by Codigo "
        Dim oDM As New Geral.AcessoDados
        oDM.ConectionString = mySession.ConnectionString.ToString
        ListaArtigos = oDM.DataTable_Get(sSQL)
        oDM = Nothing
    End Function

    Public Function LerFornAtivos(ByVal sForIni As String, ByVal sForFin As String) As DataTable
        Dim sSQL As String = String.Empty
        ' Suppliers without an isi_EDIF_Forn row still appear, because the outer join keeps them
        ' and the CASE maps the NULL flag to the string 'False'.
        sSQL = " Select  f.Codigo,f.Nome, case when fo.EDI_ENF_Ativo =1  then 'True' else 'False' end as Ativo"
        sSQL += " From Fornec As f"
        sSQL += "  Left outer join isi_EDIF_Forn as fo ON fo.CodFornec=f.Codigo "
        ' The range is inclusive and compared as text. For example, with "A" to "C", code "B7"
        ' matches but "C1" does not, because "C1" sorts after "C". Doubling single quotes keeps a
        ' code such as O'Neil inside the SQL literal.
        sSQL += " Where Codigo >= '" & Replace(sForIni, "'", "''") & "' and Codigo <= '" & Replace(sForFin, "'", "''") & "'"
        Dim oDM As New Geral.AcessoDados
        oDM.ConectionString = mySession.ConnectionString.ToString
        LerFornAtivos = oDM.DataTable_Get(sSQL)
        oDM = Nothing
    End Function
    Public Function LerFornAtivo(ByVal sForn As String) As DataTable
        Dim sSQL As String = String.Empty
        ' Returns no rows when the supplier has no flag record, which lets the caller choose
        ' between an insert and an update.
        sSQL = " Select  f.CodFornec,f.EDI_ENF_Ativo as Ativo"
        sSQL += " From isi_EDIF_Forn As f"
        sSQL += " Where CodFornec = '" & Replace(sForn, "'", "''") & "' "

        Dim oDM As New Geral.AcessoDados
        oDM.ConectionString = mySession.ConnectionString.ToString
        LerFornAtivo = oDM.DataTable_Get(sSQL)
        oDM = Nothing
    End Function

    Public Function Ativos_Insere(ByVal dtin As DataTable) As Boolean
        Dim sSql As String = String.Empty
        Dim Resultado As Boolean = False
        Dim Lista As New List(Of String)
        Dim Dm As Geral.AcessoDados
        ' Each row must have a CodFornec column and a boolean Ativo column. For example, the row
        ' F01/True becomes VALUES ( 'F01', 1).
        For Each rFor As DataRow In dtin.Rows
            sSql = " INSERT INTO isi_EDIF_Forn "
            sSql += " (CodFornec,EDI_ENF_Ativo)"
            sSql += " VALUES "
            sSql += " ( "
            sSql = sSql & " '" & Replace(rFor("CodFornec").ToString, "'", "''") & "',"
            If rFor("Ativo") = True Then
                sSql += " 1"
            Else
                sSql += "0"
            End If
            sSql += ") "

            Lista.Add(sSql)
        Next
        Dm = New Geral.AcessoDados
        Dm.ConectionString = mySession.ConnectionString.ToString
        ' All INSERTs are sent together as one list to ExecutaSqlEmTransacao, and its Boolean
        ' result is returned as is.
        Resultado = Dm.ExecutaSqlEmTransacao(Lista)
        Dm = Nothing
        Return Resultado

    End Function

    Public Function Ativos_Atualiza(ByVal dtIn As DataTable, ByVal sCodigo As String) As Boolean
        Dim sSql As String = String.Empty

        Dim Resultado As Boolean = False
        Dim Lista As New List(Of String)
        ' Each row yields one UPDATE that targets the supplier in sCodigo, whatever the row holds.
        ' Only the row's Ativo value varies between statements.
        For Each rFor As DataRow In dtIn.Rows
            sSql = " Update isi_EDIF_Forn set "
            If rFor("Ativo") = True Then
                sSql += " EDI_ENF_Ativo=1"
            Else
                sSql += " EDI_ENF_Ativo= 0"
            End If
            sSql += " Where CodFornec='" & Replace(sCodigo, "'", "''") & "' "

            Lista.Add(sSql)
        Next
        Dim Dsql As New Geral.AcessoDados
        Dsql.ConectionString = mySession.ConnectionString.ToString
        Resultado = Dsql.ExecutaSqlEmTransacao(Lista)
        Dsql = Nothing
        Return Resultado
    End Function


    Public Function LerENFS(ByVal sFornI As String, ByVal sFornF As String, ByVal sDataI As String, ByVal sDataF As String) As DataTable
        Dim sSql As String = String.Empty
        ' Total Líq. is the sum of the four Base columns, and Total Doc. is taken directly from
        ' TotDoc.
        sSql = " Select c.TpDoc, c.Serie,c.NNumDoc As Numero,c.Data,c.Terceiro,f.Nome,c.TotDoc As 'Total Doc.',c.Base1+c.Base2+c.Base3+c.Base4 as 'Total Líq.'"
        sSql += " From DocGcCab As c"
        sSql += " inner Join Fornec as f ON f.Codigo=c.TERCEIRO "
        sSql += " Left outer join isi_EdiF_forn as fo ON fo.CodFornec =c.TERCEIRO "
        ' The row filter keeps only ENF documents with tpterc = 1 whose nvias and Convert values
        ' are not -1, from suppliers whose flag is active.
        sSql += " where c.tpterc = 1 And c.nvias <> -1 And c.TpDoc ='ENF' and c.[Convert]<>-1 and fo.EDI_ENF_Ativo =1"
        sSql += " And c.Terceiro >='" & Replace(sFornI, "'", "''") & "' and c.Terceiro<='" & Replace(sFornF, "'", "''") & "'"
        ' Style 102 in SQL Server reads dates as yyyy.mm.dd, so sDataI and sDataF must be passed
        ' in that format.
        sSql += " And c.Data >= Convert(DateTime, '" & Replace(sDataI, "'", "''") & "', 102) and  c.Data <= Convert(DateTime, '" & Replace(sDataF, "'", "''") & "', 102)"
        sSql += " Order by c.Data"
        Dim oDM As New Geral.AcessoDados
        oDM.ConectionString = mySession.ConnectionString.ToString
        LerENFS = oDM.DataTable_Get(sSql)
        oDM = Nothing
    End Function

    Public Function EscreverConfig_FTP(ByVal dtIn As DataTable, ByVal iNumero As Short) As Boolean
        Dim sSql As String = String.Empty
        Dim Resultado As Boolean = False

        sSql = "SELECT * "
        sSql += " From isi_EDIF_Config "
        ' iNumero is a Short, so it is concatenated as a number without quotes. The SELECT
        ' identifies the configuration row that DataTable_Set writes dtIn against.
        sSql += " WHERE Numero = " & iNumero & " "
        Dim odm As New Geral.AcessoDados
        odm.ConectionString = mySession.ConnectionString.ToString
        Resultado = odm.DataTable_Set(dtIn, sSql)
        Return Resultado
    End Function

    Public Function LerConfig_FTP(ByVal iNumero As Short) As DataTable
        Dim sSql As String = String.Empty
        sSql = "SELECT * "
        sSql += " From isi_EDIF_Config"
        ' The result is the single configuration row for iNumero, or an empty table when that
        ' number has no row.
        sSql += " WHERE Numero = " & iNumero & " "
        Dim odm As New Geral.AcessoDados
        odm.ConectionString = mySession.ConnectionString.ToString
        LerConfig_FTP = odm.DataTable_Get(sSql)
        odm = Nothing
    End Function

    Public Function LerConsultaENF(ByVal sFornI As String, ByVal sFornF As String, ByVal sDataI As String, ByVal sDataF As String) As DataTable
        Dim sSql As String = String.Empty

        Dim oDm As New Geral.AcessoDados
        oDm.ConectionString = mySession.ConnectionString.ToString
        LerConsultaENF = oDm.DataTable_Get(sSql)
        oDm = Nothing
    End Function
End Class
