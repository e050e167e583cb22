' Stand-in for Microsoft SQL Server (speaking TDS, handing the SQL to SQLite): the customer's
' database functions (U_EPass, U_DPass) and stored procedures (u_SP_EDIF_ENF_*), done in VB.

Partial Public Class Session

    Private Sub RegisterFunctions()
        db.CreateFunction(Of String, String, String)("U_EPass", AddressOf EPass)
        db.CreateFunction(Of String, String, String)("U_DPass", AddressOf DPass)
    End Sub

    Private Shared Function Shift(key As String, i As Integer) As Integer
        Return If(String.IsNullOrEmpty(key), 0, AscW(key(i Mod key.Length)))
    End Function

    ''' <summary>Keyed cipher: each character moved up by the key's character at its place, written as 4 hex digits.</summary>
    Public Shared Function EPass(text As String, key As String) As String
        If text Is Nothing Then Return Nothing
        Return String.Concat(text.Select(Function(ch, i) ((AscW(ch) + Shift(key, i)) And &HFFFF).ToString("X4")))
    End Function

    ''' <summary>The inverse of EPass with the same key; text that EPass cannot have written gives "".</summary>
    Public Shared Function DPass(text As String, key As String) As String
        If text Is Nothing Then Return Nothing
        If text.Length Mod 4 <> 0 OrElse Not Regex.IsMatch(text, "^[0-9A-Fa-f]*$") Then Return ""
        Return String.Concat(Enumerable.Range(0, text.Length \ 4).Select(
            Function(i) ChrW((Convert.ToInt32(text.Substring(i * 4, 4), 16) - Shift(key, i)) And &HFFFF)))
    End Function

    ''' <summary>A stored procedure called by name: result set, RETURNSTATUS, output parameters, DONEPROC.</summary>
    Private Sub RunProcedure(name As String, pars As List(Of Par), w As Buf)
        Dim arg = Function(n As String) pars.FirstOrDefault(Function(p) p.Name.Equals(n, StringComparison.OrdinalIgnoreCase))?.Value
        Dim tp = arg("@ENF_TpDoc"), serie = arg("@ENF_Serie"), num = arg("@ENF_Num"), ano = arg("@ENF_Ano")
        Dim status = 0, msg As String = Nothing
        Try
            Select Case name.ToLowerInvariant()
                Case "u_sp_edif_enf_conteudofich", "u_sp_edif_enf_nomefich"
                    Dim doc = Query("SELECT c.TpDoc, c.Serie, c.NNumDoc, c.Data, c.Terceiro, f.Nome, c.TotDoc, " &
                                    "ifnull(c.Base1, 0) + ifnull(c.Base2, 0) + ifnull(c.Base3, 0) + ifnull(c.Base4, 0) " &
                                    "FROM DocGcCab c LEFT JOIN Fornec f ON f.Codigo = c.Terceiro " &
                                    "WHERE c.TpDoc = @p0 AND c.Serie = @p1 AND c.NNumDoc = @p2 AND CAST(substr(c.Data, 1, 4) AS INTEGER) = @p3",
                                    tp, serie, num, ano)
                    If doc Is Nothing Then
                        status = 1 : msg = $"Documento {tp}/{serie}/{num}/{ano} não existe"
                    Else
                        Dim text As String, content = name.ToLowerInvariant().EndsWith("conteudofich")
                        If content Then
                            Dim n = Function(v As Object) If(TypeOf v Is DBNull, "", CDbl(v).ToString("0.00", CultureInfo.InvariantCulture))
                            text = String.Join(vbCrLf, {
                                $"DOC;{doc(0)};{doc(1)};{doc(2)};{CStr(doc(3)).Substring(0, 10)}",
                                $"FORNECEDOR;{doc(4)};{doc(5)}",
                                $"TOTAL;{n(doc(6))};{n(doc(7))}", ""})
                        Else
                            text = $"{doc(0)}_{doc(1)}_{doc(2)}_{ano}.txt"
                        End If
                        Dim col As New Col With {.Name = If(content, "ConteudoFich", "NomeFich"), .Kind = &HE7, .Size = &HFFFF}
                        WriteResult(New List(Of Col) From {col}, New List(Of Object()) From {New Object() {text}}, w, &HFF)
                    End If
                Case "u_sp_edif_enf_aposenvio"
                    Exec("INSERT INTO isi_EDIF_ENF_Cab (TPDOC, SERIE, NNUMDOC, ANO, Env, Env_Data, Env_Msg) " &
                         "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, substr(@p6, 1, 200)) ON CONFLICT (TPDOC, SERIE, NNUMDOC, ANO) " &
                         "DO UPDATE SET Env = excluded.Env, Env_Data = excluded.Env_Data, Env_Msg = excluded.Env_Msg",
                         tp, serie, num, ano, If(Convert.ToInt64(If(arg("@EnvioOK"), 0)) <> 0, 1, 0), Date.Now, arg("@EnvioMsg"))
                Case Else
                    w.Err(2812, $"Could not find stored procedure '{name}'.") : w.Done(&HFE, 2, 0, 0)
                    Return
            End Select
        Catch ex As Exception
            SqlError(ex, w) : w.Done(&HFE, 2, 0, 0)
            Return
        End Try
        w.Write(CByte(&H79)) : w.Write(status)
        For i = 0 To pars.Count - 1
            If pars(i).Output Then w.RetVal(i, pars(i), msg)
        Next
        w.Done(&HFE, 0, 0, 0)
    End Sub
End Class
