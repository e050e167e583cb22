Option Explicit On

Imports System
Imports System.Windows.Forms
Imports Geral

Namespace EDI_Forn
    Friend NotInheritable Class Program

        Private Sub New()
        End Sub

        <STAThread()> _
        Public Shared Sub Main()
            Dim oLogin As FrmLogin
            Dim lOk As Boolean = False

            Application.EnableVisualStyles()
            Application.SetCompatibleTextRenderingDefault(False)

            ' Command() returns the raw command line, and the number of pipe-separated fields
            ' picks the mode: no pipe gives one element (UBound 0) and shows the login, while
            ' exactly five fields such as a|b|c|d|e (UBound 4) send one document with no window.
            ' Any other count ends the program.
            Dim linhaComando As String = Command()

            Dim Param() As String = Split(linhaComando, "|")

            If UBound(Param) = 0 Then
                oLogin = New FrmLogin()
                ' Forced False first so that closing the login without success ends the program
                ' instead of opening the main form.
                oLogin.PodeSeguir = False
                oLogin.ShowDialog()
                lOk = oLogin.PodeSeguir
                oLogin = Nothing

                If lOk Then
                    Application.Run(New FrmMain)
                Else
                    End
                End If

            ElseIf UBound(Param) = 4 Then
                ' Vendas
                Dim EsteFicheiro As New Cl_PorComando
                EsteFicheiro.EnviarUmDocumento(Param)

            Else
                End

            End If

        End Sub

    End Class
End Namespace
