' Stand-in for the maker's common library Geral (not served by any registry): reads a plain ini file.
Public Class ini

    Public Property FicheiroIni As String = String.Empty

    ''' <summary>
    ''' The key's value in the section, or an empty string when the file, section or key is missing.
    ''' </summary>
    Public Function Ler(ByVal sSeccao As String, ByVal sChave As String, ByVal bOpcao As Boolean) As String
        If Not System.IO.File.Exists(FicheiroIni) Then Return String.Empty
        Dim sActual As String = String.Empty
        For Each sLinha As String In System.IO.File.ReadAllLines(FicheiroIni)
            sLinha = Trim(sLinha)
            If sLinha.StartsWith("[") AndAlso sLinha.EndsWith("]") Then
                sActual = Mid(sLinha, 2, Len(sLinha) - 2)
            ElseIf String.Equals(sActual, sSeccao, StringComparison.OrdinalIgnoreCase) AndAlso InStr(sLinha, "=") > 0 Then
                If String.Equals(Trim(Split(sLinha, "=")(0)), sChave, StringComparison.OrdinalIgnoreCase) Then
                    Return Trim(Mid(sLinha, InStr(sLinha, "=") + 1))
                End If
            End If
        Next
        Return String.Empty
    End Function

End Class
