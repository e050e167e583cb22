' Shared helpers that convert values while swallowing errors into defaults, build HTML from a
' template and a DataTable, and drive a stored-procedure and SFTP send path. The routines that
' touch the database all read mySession.ConnectionString, so mySession must be set before any of
' them runs. TrataNomeFichFTP and TrataConteudoFTP fetch a file name and content for a document
' key (type, series, number, year) together with a return code. EnviaFTP_old decodes the password
' through the database and uploads over SFTP. TrataAposEnvioFTP passes a success flag and message
' back to the database. Errors on the upload side are appended to a ByRef string rather than
' thrown.
Imports System.Data.SqlClient
Module RotinasComuns
    Public Function TransformaEmDouble(ByRef anything As Object) As Double
        Dim result As Double = 0
        Try
            result = Convert.ToDouble(anything)
        Catch ex As System.Exception
            result = 0
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Convert.ToInt32 rounds a Double to the nearest even number, so 2.5 gives 2 and 3.5 gives 4.
    ''' The string "2.5" fails to parse and gives the initial 0, as does overflow.
    ''' </summary>
    Public Function TransformaEmInteiro(ByRef anything As Object) As Integer
        Dim result As Integer = 0
        Try
            result = Convert.ToInt32(anything)
        Catch ex As System.Exception
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Same pattern as TransformaEmInteiro but with the 64-bit range; any failed conversion returns
    ''' 0.
    ''' </summary>
    Public Function TransformaEmLong(ByRef anything As Object) As Long
        Dim result As Long = 0
        Try
            result = Convert.ToInt64(anything)
        Catch ex As System.Exception
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Nothing and DBNull both come back as an empty string, so for those inputs the result is not
    ''' Nothing.
    ''' </summary>
    Public Function TransformaEmString(ByRef anything As Object) As String
        Dim result As String = String.Empty
        Try
            result = Convert.ToString(anything)
        Catch ex As System.Exception
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Date.MinValue marks a value that could not be converted, so callers test for it instead of
    ''' expecting an exception.
    ''' </summary>
    Public Function TransformaEmData(ByVal dData As Object) As Date
        Try
            Return Convert.ToDateTime(dData)
        Catch ex As System.Exception
            Return Date.MinValue
        End Try
    End Function

    ''' <summary>
    ''' Every replacement emits only ASCII, so no later pass can re-match an earlier output and the
    ''' order of the calls does not matter. For example "Ação" becomes "A&amp;ccedil;&amp;atilde;o",
    ''' while characters not listed, such as è or ü, pass through unchanged.
    ''' </summary>
    Public Function TransformaEmHtml(ByVal texto As String) As String
        'funcão para passar os acentos do portugues para html.
        Dim sNovoTexto As String

        sNovoTexto = Replace(texto, "á", "&aacute;")
        sNovoTexto = Replace(sNovoTexto, "Á", "&Aacute;")
        sNovoTexto = Replace(sNovoTexto, "ã", "&atilde;")
        sNovoTexto = Replace(sNovoTexto, "Ã", "&Atilde;")
        sNovoTexto = Replace(sNovoTexto, "â", "&acirc;")
        sNovoTexto = Replace(sNovoTexto, "Â", "&Acirc;")
        sNovoTexto = Replace(sNovoTexto, "à", "&agrave;")
        sNovoTexto = Replace(sNovoTexto, "À", "&Agrave;")
        sNovoTexto = Replace(sNovoTexto, "é", "&eacute;")
        sNovoTexto = Replace(sNovoTexto, "É", "&Eacute;")
        sNovoTexto = Replace(sNovoTexto, "ê", "&ecirc;")
        sNovoTexto = Replace(sNovoTexto, "Ê", "&Ecirc;")
        sNovoTexto = Replace(sNovoTexto, "í", "&iacute;")
        sNovoTexto = Replace(sNovoTexto, "Í", "&Iacute;")
        sNovoTexto = Replace(sNovoTexto, "ó", "&oacute;")
        sNovoTexto = Replace(sNovoTexto, "Ó", "&Oacute;")
        sNovoTexto = Replace(sNovoTexto, "õ", "&otilde;")
        sNovoTexto = Replace(sNovoTexto, "Õ", "&Otilde;")
        sNovoTexto = Replace(sNovoTexto, "ô", "&ocirc;")
        sNovoTexto = Replace(sNovoTexto, "Ô", "&Ocirc;")
        sNovoTexto = Replace(sNovoTexto, "ú", "&uacute;")
        sNovoTexto = Replace(sNovoTexto, "Ú", "&Uacute;")
        sNovoTexto = Replace(sNovoTexto, "ç", "&ccedil;")
        sNovoTexto = Replace(sNovoTexto, "º", "&ordm;")
        sNovoTexto = Replace(sNovoTexto, "ª", "&ordf;")
        sNovoTexto = Replace(sNovoTexto, "Ç", "&Ccedil;")
        Return sNovoTexto

    End Function

    ''' <summary>
    ''' Streams the template at sFicheiro line by line and rebuilds it without line breaks, since
    ''' Append never adds one. A line containing &lt;BODY&gt; (case-sensitive) is dropped whole and
    ''' replaced by sGrelhaHTML. The placeholders become sPercursoCss joined to a file name. Only
    ''' the first matching test applies to a line.
    ''' </summary>
    Public Function LerModeloHTML(ByVal sFicheiro As String, ByVal sGrelhaHTML As String, ByVal sPercursoCss As String) As String
        Dim sConteudo As System.Text.StringBuilder
        Dim sRet As String
        Dim sCss As String
        Dim sAss As String

        sConteudo = New System.Text.StringBuilder
        ' Plain concatenation, so sPercursoCss needs its trailing separator: "C:\css\" gives
        ' "C:\css\minimal-table.css", but "C:\css" would give "C:\cssminimal-table.css".
        sCss = sPercursoCss + "minimal-table.css"
        sAss = sPercursoCss + "Assinatura.png"
        Try
            Using tr As System.IO.StreamReader = New System.IO.StreamReader(sFicheiro, System.Text.Encoding.Default)
                Do While True
                    sRet = tr.ReadLine()
                    If sRet Is Nothing Then
                        ' o ficheiro chegou ao fim
                        Exit Do ' Sair do ciclo
                    Else
                        'Faz o que quiseres com a linha que chegou
                        If sRet.Contains("<BODY>") Then
                            ' The whole <BODY> line is discarded, so anything else written on that
                            ' template line is lost.
                            sConteudo.Append(sGrelhaHTML)
                        ElseIf sRet.Contains("@css@") Then
                            sConteudo.Append(Replace(sRet, "@css@", sCss))
                        ElseIf sRet.Contains("@Assinatura.png@") Then
                            sConteudo.Append(Replace(sRet, "@Assinatura.png@", sAss))
                        ElseIf sRet.Contains("<BODY>") Then
                            'Nao faz nada para nao escrever header duplicado
                        Else
                            sConteudo.Append(sRet)
                        End If
                    End If
                Loop
                'ASSIM SE FECHA QUALQUER COISA EM .NET , os pedacos de codigo fazem sempre Close() e Dispose(), nunca esquecer
                tr.Close()
                tr.Dispose()
            End Using
        Catch ex As System.Exception
            ' A read failure is only printed. Whatever was appended before the error is still
            ' returned, and a missing file yields an empty string.
            System.Console.WriteLine(ex.Message)
        End Try
        Return sConteudo.ToString()
    End Function

    ''' <summary>
    ''' Builds a bare HTML table with seven fixed header titles, then one row per DataRow and one
    ''' cell for every column in the table's own order. The columns should therefore match the
    ''' titles in count and meaning.
    ''' </summary>
    Public Function ExportDataTableToHTML(ByVal inDt As DataTable) As String
        Dim sb_HTML As System.Text.StringBuilder
        Dim sConteudo As String
        Dim strTitlesArray(6) As String
        Dim j As Integer = -1
        Dim y As Short

        strTitlesArray(0) = "Id. Doc."
        strTitlesArray(1) = "Data"
        strTitlesArray(2) = "Cliente"
        strTitlesArray(3) = "Nome Cliente"
        strTitlesArray(4) = "Total Doc."
        strTitlesArray(5) = "e_Mail"
        strTitlesArray(6) = "Enviado"
        y = inDt.Rows.Count
        sb_HTML = New System.Text.StringBuilder()
        sb_HTML.Append("<body>")
        sb_HTML.Append("<table >")
        sb_HTML.Append("<tr>")

        sb_HTML.Append("<th style=width:150px>")
        sb_HTML.Append(strTitlesArray(0))
        sb_HTML.Append("</th>")

        sb_HTML.Append("<th style=width:80px>")
        sb_HTML.Append(strTitlesArray(1))
        sb_HTML.Append("</th>")


        sb_HTML.Append("<th style=width:80px>")
        sb_HTML.Append(strTitlesArray(2))
        sb_HTML.Append("</th>")


        sb_HTML.Append("<th style=width:110px>")
        sb_HTML.Append(strTitlesArray(3))
        sb_HTML.Append("</th>")

        sb_HTML.Append("<th style=width:110px>")
        sb_HTML.Append(strTitlesArray(4))
        sb_HTML.Append("</th>")

        sb_HTML.Append("<th style=width:110px>")
        sb_HTML.Append(strTitlesArray(5))
        sb_HTML.Append("</th>")

        sb_HTML.Append("<th style=width:110px>")
        sb_HTML.Append(strTitlesArray(6))
        sb_HTML.Append("</th>")
        sb_HTML.Append("</tr>")

        j = 0

        For Each dRow As DataRow In inDt.Rows

            j = j + 1
            ' j counts rows from 1, so only the final row equals Rows.Count and is bold. With 3
            ' rows the third is bold, and a single row is bold.
            If j = inDt.Rows.Count Then
                sb_HTML.Append("<tr style=font-weight:bold>")
            Else
                sb_HTML.Append("<tr >")
            End If

            For Each dCol As DataColumn In inDt.Columns

                ' Only System.Decimal columns are right-aligned and formatted; Double or integer
                ' columns take the plain branch.
                If dCol.DataType.Name = "Decimal" Then ' numeric values are inserted in the right
                    If Not IsDBNull(dRow.Item(dCol.ColumnName)) Then
                        ' The space in the pattern is a literal group gap, so with a dot as
                        ' decimal separator 1234.5 becomes "1 234.50".
                        sConteudo = Format(dRow.Item(dCol.ColumnName), "### ##0.00").ToString
                        sb_HTML.Append("<td style=text-align:right>" + sConteudo)
                    Else
                        ' A DBNull decimal prints as an empty, left-aligned cell because
                        ' DBNull.ToString returns an empty string.
                        sb_HTML.Append("<td >")
                        sb_HTML.Append(dRow.Item(dCol.ColumnName).ToString)
                    End If
                Else
                    sb_HTML.Append("<td >")
                    sb_HTML.Append(dRow.Item(dCol.ColumnName).ToString)
                End If

                sb_HTML.Append("</td>")
            Next
            sb_HTML.Append("</tr>")
        Next
        sb_HTML.Append("</table>")
        sb_HTML.Append("</body>")

        Return sb_HTML.ToString()

    End Function
    ''' <summary>
    ''' Decodes inPass by calling the scalar database function dbo.U_DPass with sControlo as its
    ''' second argument. It returns the single result cell, untyped, as Object. Both values travel
    ''' as command parameters, not as part of the SQL text.
    ''' </summary>
    Public Function DesencriptaPass(ByVal inPass As String, ByVal sControlo As String)
        Dim dt As New DataTable
        Dim sConexao As New SqlConnection(mySession.ConnectionString)
        Dim sSql As String
        Dim sdaoComando As SqlCommand
        Dim sdaoAdaptador As SqlDataAdapter

        Try
            sSql = "SELECT [dbo].[U_DPass] ( @inPass , @sControlo )"
            sdaoComando = New SqlCommand(sSql, sConexao)
            sdaoComando.Parameters.AddWithValue("@inPass", inPass)
            sdaoComando.Parameters.AddWithValue("@sControlo", sControlo)

            sConexao.Open()
            sdaoAdaptador = New SqlDataAdapter(sdaoComando)
            sdaoAdaptador.Fill(dt)
            sConexao.Close()
            ' Rows(0).Item(0) is the scalar result. An empty result table raises here and falls
            ' into the Catch like any connection error.
            DesencriptaPass = dt.Rows(0).Item(0)

        Catch ex As Exception
            End
        End Try
    End Function

    ''' <summary>
    ''' Uploads filePath to sftpRemotePath, which is the full remote file name rather than a
    ''' directory. Failures are appended to sErro with an "Erro FTP : " prefix instead of being
    ''' thrown, so callers check sErro afterwards.
    ''' </summary>
    Public Sub SendFileToSFTP(ByVal filePath As String, ByVal sftpHost As String, ByVal sftpPort As Integer, ByVal sftpUser As String, ByVal sftpPassword As String, ByVal sftpRemotePath As String, ByRef sErro As String)
        Dim sftpClient As New Renci.SshNet.SftpClient(sftpHost, sftpPort, sftpUser, sftpPassword)
        Try
            sftpClient.Connect()
            ' FileMode.Open requires the local file to exist; otherwise the exception ends up in
            ' sErro.
            Dim fileStream As New System.IO.FileStream(filePath, System.IO.FileMode.Open)
            ' Upload the file to the FTP server.
            sftpClient.UploadFile(fileStream, sftpRemotePath)
            ' Close the file stream.
            sftpClient.Disconnect()
            fileStream.Close()
        Catch ex As Exception
            sErro += "Erro FTP : " + ex.Message

        End Try
    End Sub

    ''' <summary>
    ''' Runs the stored procedure named in SPConteudo for one document key and hands back its return
    ''' code and output message. On code 0 it also returns the first cell of the first result row.
    ''' There is no Try, so SQL errors, or code 0 with no rows, propagate to the caller.
    ''' </summary>
    Public Sub TrataConteudoFTP(ByVal sTpDoc As String, ByVal sSerie As String, ByVal lNum As Long, ByVal iAno As Int16, ByVal SPConteudo As String, ByRef RCFinal As Int32, ByRef sMensagemRetConteudo As String, ByRef sConteudo As String)
        Dim dt As New DataTable

        Using connection As New SqlConnection(mySession.ConnectionString)
            Using SqlComm As New SqlCommand(SPConteudo, connection)

                SqlComm.Parameters.Clear()
                ' StoredProcedure makes SQL Server execute the name with the bound parameters
                ' instead of parsing it as SQL text.
                SqlComm.CommandType = System.Data.CommandType.StoredProcedure

                SqlComm.Parameters.Add(New SqlParameter("@ENF_TpDoc", SqlDbType.NVarChar, 10)).Value = sTpDoc
                SqlComm.Parameters.Add(New SqlParameter("@ENF_Serie", SqlDbType.NVarChar, 15)).Value = sSerie
                SqlComm.Parameters.Add(New SqlParameter("@ENF_Num", SqlDbType.Int)).Value = lNum
                SqlComm.Parameters.Add(New SqlParameter("@ENF_Ano", SqlDbType.SmallInt)).Value = iAno
                Dim sParamMensagemRet As SqlParameter = New SqlParameter("@EDIF_ENF_ConteudoFich_MsgRet", SqlDbType.NVarChar, 500)
                sParamMensagemRet.Direction = ParameterDirection.Output
                SqlComm.Parameters.Add(sParamMensagemRet)
                Dim paramRC As New SqlParameter("@RC", SqlDbType.Int)
                paramRC.Direction = ParameterDirection.ReturnValue
                SqlComm.Parameters.Add(paramRC)

                Using dataAdapter As New SqlDataAdapter(SqlComm)
                    ' Fill opens and closes the connection itself, so no explicit Open is needed.
                    dataAdapter.Fill(dt)
                End Using
                ' The return value from the stored procedure.
                RCFinal = paramRC.Value
                sMensagemRetConteudo = sParamMensagemRet.Value.ToString()
                ' Zero counts as success. Any other code clears sConteudo, so content the caller
                ' passed in is not reused.
                If RCFinal = 0 Then
                    sConteudo = dt.Rows(0).Item(0)
                Else
                    sConteudo = ""
                End If
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Mirrors TrataConteudoFTP for the procedure named in SPNomeFicheiro. It returns the remote
    ''' file name in sNomeFich on code 0 and an empty string otherwise.
    ''' </summary>
    Public Sub TrataNomeFichFTP(ByVal sTpDoc As String, ByVal sSerie As String, ByVal lNum As Long, ByVal iAno As Int16, ByVal SPNomeFicheiro As String, ByRef RCFinal As Int32, ByRef sMensagemRetNome As String, ByRef sNomeFich As String)
        Dim dt As New DataTable

        Using connection As New SqlConnection(mySession.ConnectionString)
            Using SqlComm As New SqlCommand(SPNomeFicheiro, connection)

                SqlComm.Parameters.Clear()
                SqlComm.CommandType = System.Data.CommandType.StoredProcedure

                SqlComm.Parameters.Add(New SqlParameter("@ENF_TpDoc", SqlDbType.NVarChar, 10)).Value = sTpDoc
                SqlComm.Parameters.Add(New SqlParameter("@ENF_Serie", SqlDbType.NVarChar, 15)).Value = sSerie
                SqlComm.Parameters.Add(New SqlParameter("@ENF_Num", SqlDbType.Int)).Value = lNum
                SqlComm.Parameters.Add(New SqlParameter("@ENF_Ano", SqlDbType.SmallInt)).Value = iAno
                Dim sParamMensagemRet As SqlParameter = New SqlParameter("@EDIF_ENF_NomeFich_MsgRet", SqlDbType.NVarChar, 500)
                sParamMensagemRet.Direction = ParameterDirection.Output
                SqlComm.Parameters.Add(sParamMensagemRet)
                ' A ReturnValue parameter is matched by its direction, so the name differing from
                ' @RC in TrataConteudoFTP has no effect.
                Dim paramRC As New SqlParameter("@RCC", SqlDbType.Int)
                paramRC.Direction = ParameterDirection.ReturnValue
                SqlComm.Parameters.Add(paramRC)

                Using dataAdapter As New SqlDataAdapter(SqlComm)
                    dataAdapter.Fill(dt)
                End Using
                ' The return value from the stored procedure.
                RCFinal = paramRC.Value
                sMensagemRetNome = sParamMensagemRet.Value.ToString()
                If RCFinal = 0 Then
                    sNomeFich = dt.Rows(0).Item(0)
                Else
                    sNomeFich = ""
                End If
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Reports the upload outcome, iEnvioOK and sMensagemEnvio, to the procedure named in
    ''' SPAposEnvio and reads back its output message. Unlike the two fetch routines, errors are
    ''' swallowed, so on failure sMensagemRetAposEnvio keeps whatever the caller passed in.
    ''' </summary>
    Public Sub TrataAposEnvioFTP(ByVal sTpDoc As String, ByVal sSerie As String, ByVal lNum As Long, ByVal iAno As Int16, ByVal SPAposEnvio As String, ByVal iEnvioOK As Integer, ByRef sMensagemRetAposEnvio As String, ByVal sMensagemEnvio As String)

        ' Creates the connection.
        Using connection As New SqlConnection(mySession.ConnectionString)
            ' Creates the SqlCommand with its arguments.
            Using SqlComm As New SqlCommand(SPAposEnvio, connection)

                ' Clears command parameters.
                SqlComm.Parameters.Clear()
                ' Defines type of command.
                SqlComm.CommandType = System.Data.CommandType.StoredProcedure

                ' Adds arguments values and their types.
                '.. document type
                SqlComm.Parameters.AddWithValue("@ENF_TpDoc", sTpDoc)
                '.. document serie
                SqlComm.Parameters.AddWithValue("@ENF_Serie", sSerie)
                '.. document number
                SqlComm.Parameters.AddWithValue("@ENF_Num", lNum)
                '.. document year
                SqlComm.Parameters.AddWithValue("@ENF_Ano", iAno)
                'Controlo valor OK SFTP
                SqlComm.Parameters.AddWithValue("@EnvioOK", iEnvioOK)
                ' AddWithValue infers SQL types from the .NET values, whereas the fetch routines
                ' declare types and sizes explicitly.
                SqlComm.Parameters.AddWithValue("@EnvioMsg", sMensagemEnvio)

                ' Defines a parameter from the stored procedure and takes its value.
                Dim sParamMsgRet As New SqlParameter("@EDIF_ENF_AposEnvio_MsgRet", SqlDbType.NVarChar, 500)
                '... defines the parameter as output.
                sParamMsgRet.Direction = ParameterDirection.Output
                SqlComm.Parameters.Add(sParamMsgRet)

                Dim paramRC As New SqlParameter("@RCCC", SqlDbType.Int)
                paramRC.Direction = ParameterDirection.ReturnValue
                SqlComm.Parameters.Add(paramRC)

                Try
                    ' ExecuteNonQuery, unlike Fill, needs an already open connection, so it is
                    ' opened here inside the Try.
                    connection.Open()
                    SqlComm.ExecuteNonQuery()
                    sMensagemRetAposEnvio = sParamMsgRet.Value.ToString()

                Catch ex As Exception

                End Try

            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Sends only when the protocol is "SFTP", in any case. An empty host, "FTP" and any other value
    ''' add their error to sErro. DesencriptaPass runs first, and it ends the application if it
    ''' fails.
    ''' </summary>
    Public Sub EnviaFTP_old(ByVal sFichFinal As String, ByVal sNomeFich As String, ByVal sControlo As String, ByVal sFTP_Host As String, ByVal sFTP_Protocolo As String, ByVal sFTP_Porta As String, ByVal sFTP_User As String, ByVal sFTP_Pass As String, ByVal sFTP_RemoteDirENF As String, ByRef sErro As String)
        ' A Nothing or empty host compares as not greater than "", so nothing is sent and sErro says why.
        If sFTP_Host > "" Then
            Dim sUser As String = sFTP_User
            ' The password is decoded before the protocol is checked, so the database call happens
            ' even when the protocol is then rejected.
            Dim sPass As String = DesencriptaPass(sFTP_Pass, sControlo)
            Dim sFicheiro As String = sFichFinal

            ' UCase makes the comparison case-insensitive, so "sftp" and "Sftp" also reach the
            ' upload.
            If UCase(sFTP_Protocolo) = "FTP" Then
                sErro += "Protocolo não suportado: " & sFTP_Protocolo
            ElseIf UCase(sFTP_Protocolo) = "SFTP" Then
                ' The remote path is the directory and file name concatenated, so
                ' sFTP_RemoteDirENF needs its trailing slash. A non-numeric port becomes 0 through
                ' TransformaEmInteiro.
                SendFileToSFTP(sFicheiro, sFTP_Host, TransformaEmInteiro(sFTP_Porta), sUser, sPass, sFTP_RemoteDirENF + sNomeFich, sErro)
            Else
                sErro += "Protocolo não suportado: " & sFTP_Protocolo
            End If
        Else
            sErro += "Falta o parâmetro FTP_Host"
        End If
    End Sub

    ''' <summary>
    ''' Deletes only when the file exists, so a missing file is not an error; Delete can still
    ''' throw, for example on a locked file.
    ''' </summary>
    Public Sub KillFic(ByVal sFic As String)
        If System.IO.File.Exists(sFic) Then
            System.IO.File.Delete(sFic)
        End If
    End Sub

End Module
