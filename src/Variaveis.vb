''' <summary>
''' Process-wide state: mySession's connection string feeds every database helper, so set it first.
''' </summary>
Module Variaveis
    Public mySession As cl_sessao
    Public Const sNomeAplicacao As String = "EDI Fornecedores"
    Public Const iNumeroAplicacao As Integer = 82
    Public myboxAlertBackColor As Color = Color.FromArgb(0, 115, 198)
    Public myboxAlertForekColor As Color = Color.White
End Module
