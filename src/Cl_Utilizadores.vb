Option Explicit On
Imports System.Data.SqlClient
Imports Geral

''' <summary>
''' Reads, writes and deletes rows of the users table, and checks passwords against it. Each method
''' opens its own AcessoDados on the session connection string. Every user code has its apostrophes
''' doubled before it is concatenated into the SQL text, so a code such as O'Neil reaches the query
''' as O''Neil.
''' </summary>
Public Class Cl_Utilizadores


    Public Event Mensagem(ByVal sTitulo As String, ByVal sMensagem As String, ByVal iNivel As Integer)

    ''' <summary>
    ''' Apagar utilizador
    ''' O utilizador ligado ao código
    ''' </summary>
    Public Function Apagar(ByVal sCodigo As String) As Boolean

        Dim sSql As String = String.Empty
        Dim bRet As Boolean = False
        Dim Dba As AcessoDados

        Try
            Dba = New AcessoDados With {
                .ConectionString = mySession.ConnectionString.ToString
            }
            ' The result comes straight from ExecutaSql. Any exception, including one from
            ' building the connection, becomes False instead of reaching the caller.
            sSql = "DELETE FROM isi_EDIF_Utilizadores WHERE (CodUtil = '" & Replace(sCodigo, "'", "''") & "')"
            bRet = Dba.ExecutaSql(sSql)

        Catch ex As Exception
            bRet = False
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Grava utilizador
    ''' Altera o registo existente, ou insere um novo, com os dados recebidos
    ''' </summary>
    Public Function Escrever(ByVal dtIn As DataTable, ByVal sCodigo As String) As Boolean

        Dim sSql As String = String.Empty
        Dim Dba As New AcessoDados With
                {.ConectionString = mySession.ConnectionString.ToString}
        Dim bRet As Boolean = False
        Dim dt As DataTable

        Try
            ' The columns selected are exactly the five written below, so the returned table has
            ' the schema needed for the new row. The same query text is passed to DataTable_Set.
            sSql = "SELECT  CodUtil, Nome, Password,Nivel,Forn_Autoriz FROM   isi_EDIF_Utilizadores WHERE  (CodUtil = '" & Replace(sCodigo, "'", "''") & "')"
            dt = Dba.DataTable_Get(sSql)
            ' The record is changed in place, in one statement, so a failed write leaves it as it was.
            Dim dr As DataRow = If(dt.Rows.Count = 0, dt.NewRow, dt.Rows(0))
            dr.Item("CodUtil") = dtIn.Rows(0).Item("CodUtil")
            dr.Item("Nome") = dtIn.Rows(0).Item("Nome")
            Dim base As Geral.Base = New Geral.Base
            ' The password is stored in the form returned by Encripta. Utilizador_ValidarPassword
            ' applies Desencripta to the stored value before comparing it with typed text, so both
            ' methods must use the same Geral.Base scheme.
            dr.Item("Password") = base.Encripta(dtIn.Rows(0).Item("Password"))
            dr.Item("Nivel") = dtIn.Rows(0).Item("Nivel")
            dr.Item("Forn_Autoriz") = dtIn.Rows(0).Item("Forn_Autoriz")
            base = Nothing
            ' Only a new row needs adding. An existing row already belongs to dt, and its changed
            ' values are picked up by DataTable_Set.
            If dt.Rows.Count = 0 Then dt.Rows.Add(dr)
            bRet = Dba.DataTable_Set(dt, sSql)

        Catch ex As Exception
            bRet = False
        End Try
        Dba = Nothing
        dt = Nothing

        Return bRet
    End Function

    ''' <summary>
    ''' Obter dataTable de utilizadores
    ''' </summary>
    Public Function Ler(ByVal sCodigo As String) As DataTable

        Dim dt As New DataTable
        Dim sSql As String = String.Empty

        sSql = "SELECT u.CodUtil, "
        sSql += " u.Nome, "
        sSql += " u.Password, "
        sSql += " u.Nivel,u.Forn_Autoriz "
        sSql += " From isi_EDIF_Utilizadores as u "
        ' No Try wraps the call below, so a failure in DataTable_Get reaches the caller. Lista and
        ' the Utilizador_Get methods turn such a failure into Nothing instead.
        sSql += " WHERE  (u.CodUtil = '" & Replace(sCodigo, "'", "''") & "')"
        Dim Dba As New AcessoDados With
                {.ConectionString = mySession.ConnectionString.ToString}

        dt = Dba.DataTable_Get(sSql)

        Dba = Nothing

        Return dt
    End Function

    ''' <summary>
    ''' Lista de Users
    ''' </summary>
    ''' <param name="bInactivos">incluir inativos</param>
    Public Function Lista(Optional bInactivos As Boolean = False) As DataTable

        Dim dt As New DataTable
        Dim sSql As String = String.Empty

        ' There is no WHERE clause, so every user row is returned. CodUtil is aliased as Código
        ' for display.
        sSql = "SELECT CodUtil AS Código, Nome FROM isi_EDIF_Utilizadores "

        Try
            Dim Dba As New AcessoDados With {
                .ConectionString = mySession.ConnectionString.ToString
            }
            dt = Dba.DataTable_Get(sSql)
            Dba = Nothing
        Catch ex As Exception
            ' On failure the caller gets Nothing rather than an empty table and must check for it
            ' before reading Rows.
            dt = Nothing
        End Try

        Return dt
    End Function

    ''' <summary>
    ''' Obter dataTable de utilizadores
    ''' </summary>
    Function Utilizador_Get_Light(ByVal sCodigo As String) As DataTable

        Dim dt As New DataTable
        Dim sSql As String = String.Empty

        ' CodUtil is aliased as Codigo here, without the accent used in Lista. Callers that read
        ' columns by name must use the right spelling for each method.
        sSql = "SELECT CodUtil as Codigo, "
        sSql += " Nome, "
        sSql += " Password "
        sSql += " From  isi_EDIF_Utilizadores "
        sSql += " WHERE  (CodUtil = N'" & Replace(sCodigo, "'", "''") & "')"
        Try
            Dim Dba As New AcessoDados With
                {.ConectionString = mySession.ConnectionString.ToString}
            dt = Dba.DataTable_Get(sSql)
            Dba = Nothing
        Catch ex As Exception
            dt = Nothing
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Valida a palavra passe. Se for válido retorna o nome
    ''' </summary>
    ''' <param name="sUser">Username para validar</param>
    ''' <param name="sPassword">Password para validar</param>
    ''' <param name="sNome">Nome de retorno</param>
    Function Utilizador_ValidarPassword(ByVal sUser As String,
                                        ByVal sPassword As String,
                                        ByRef sNome As String,
                                        ByRef iNivel As Integer,
                                        ByRef sEmpresa As String,
                                        ByRef sEmpresa_Nome As String,
                                        ByVal sSiglaUtiliz As String) As Boolean

        Dim dt As New DataTable
        Dim sSql As String = String.Empty
        Dim cript As Geral.Base = New Geral.Base

        sSql = "SELECT u.CodUtil, "
        sSql += " u.Nome, "
        sSql += "u.Password, "
        sSql += " u.Nivel"
        sSql += " From isi_EDIF_Utilizadores as u "
        ' The N prefix makes the literal a Unicode string. If several rows matched, only the first
        ' would be used below.
        sSql += " WHERE        (u.CodUtil = N'" & Replace(sUser, "'", "''") & "')"
        Try
            Dim Dba As New AcessoDados With
                {.ConectionString = mySession.ConnectionString.ToString}
            dt = Dba.DataTable_Get(sSql)
            If dt.Rows.Count > 0 Then
                ' sNome and iNivel are assigned as soon as a row is found, before the password is
                ' checked. A caller therefore sees them filled even when the function returns
                ' False.
                sNome = dt.Rows(0).Item("Nome").ToString
                ' A Null or non-numeric Nivel makes CInt throw, which the Catch turns into False.
                iNivel = CInt(dt.Rows(0).Item("Nivel").ToString)
                Dim passwordDb As String = cript.Desencripta(dt.Rows(0).Item("Password").ToString)

                ' The decrypted stored value must equal the typed password under the project's
                ' string comparison setting. An unknown user, a wrong password and any exception
                ' all give the same False.
                If passwordDb = sPassword Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Ficha de utilizador
    ''' Ficha Full 
    ''' </summary>
    Function Utilizador_Get_Full(ByVal sCodigo As String) As DataTable

        Dim dt As New DataTable
        Dim sSql As String = String.Empty

        ' SELECT * returns every column of the table, unlike the fixed column lists in Ler and
        ' Utilizador_Get_Light.
        sSql = "SELECT  * "
        sSql += " From  isi_EDIF_Utilizadores "
        sSql += " WHERe  (CodUtil = N'" & Replace(sCodigo, "'", "''") & "')"

        Try
            Dim Dba As New AcessoDados With
                {.ConectionString = mySession.ConnectionString.ToString}
            dt = Dba.DataTable_Get(sSql)
            Dba = Nothing
        Catch ex As Exception
            dt = Nothing
        End Try
        Return dt
    End Function

End Class
