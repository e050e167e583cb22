' Stand-in for the maker's common library Geral (not served by any registry): the database
' connection from the ini file and the users' password transformation.
Public Class Base

    ''' <summary>
    ''' Reads [BaseDados] from the ini file, builds the SqlClient connection string and returns True
    ''' when a connection opens with it.
    ''' </summary>
    Public Function LigacaoBaseDados(ByRef sConnStr As String, ByRef sServidor As String, ByRef sUtilizador As String,
                                     ByRef sPassword As String, ByRef sBaseDados As String, ByVal sFicheiroIni As String) As Boolean
        Dim oIni As New ini With {.FicheiroIni = sFicheiroIni}
        sServidor = oIni.Ler("BaseDados", "Servidor", False)
        sUtilizador = oIni.Ler("BaseDados", "Utilizador", False)
        sPassword = oIni.Ler("BaseDados", "Password", False)
        sBaseDados = oIni.Ler("BaseDados", "BaseDados", False)
        sConnStr = "Data Source=" & sServidor & ";Initial Catalog=" & sBaseDados & ";User ID=" & sUtilizador & ";Password=" & sPassword
        Try
            Using cn As New SqlConnection(sConnStr)
                cn.Open()
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Shifts each character by 3 plus its position modulo 5; the length stays the same.
    ''' </summary>
    Public Function Encripta(ByVal sTexto As String) As String
        Return Desloca(sTexto, 1)
    End Function

    Public Function Desencripta(ByVal sTexto As String) As String
        Return Desloca(sTexto, -1)
    End Function

    Private Function Desloca(ByVal sTexto As String, ByVal iSentido As Integer) As String
        Dim sb As New System.Text.StringBuilder
        For i As Integer = 0 To Len(sTexto) - 1
            sb.Append(ChrW(AscW(sTexto(i)) + iSentido * (3 + i Mod 5)))
        Next
        Return sb.ToString()
    End Function

End Class
