' Sends one document from the command line: it builds the shared session from an ini file, reads
' the FTP settings, asks three database functions named by string for the file content, the file
' name and the after-send handling, writes the file to the local ENF folder and uploads it. The
' three Trata routines receive the document arguments in the order 1, 3, 4, 2 of sParametros.
' Control goes content, then name, then file write, then upload, and the after-send call runs last
' whatever the earlier steps reported.
Imports System.IO

Public Class Cl_PorComando

    Public Sub EnviarUmDocumento(ByVal sParametros() As String)

        ' sParametros needs at least five entries: index 0 is the ini path and indices 1 to 4
        ' identify the document; fewer entries throw before anything is sent.
        Dim sIniFile As String = sParametros(0)
        Dim oSessao As New cl_sessao
        oSessao.FicheiroIni = sIniFile
        ' mySession is the shared session that other classes read, for example cl_DataBaseUpdate
        ' builds its connections from mySession.ConnectionString, so it is filled in before any
        ' database work below.
        mySession = oSessao

        ' variaveis gerais
        Dim sConnStrBD As String = String.Empty
        Dim sServidor As String = String.Empty
        Dim sUtilizador As String = String.Empty
        Dim sPassword As String = String.Empty
        Dim sBaseDados As String = String.Empty

        'classes e objects
        Dim oJanelas As New Geral.Base

        ' When the ini cannot be read, the session's connection fields stay empty and the run
        ' still goes on to read the configuration.
        If oJanelas.LigacaoBaseDados(sConnStrBD, sServidor, sUtilizador, sPassword, sBaseDados, mySession.FicheiroIni.ToString) = True Then
            With mySession
                .ConnectionString = sConnStrBD
                .Servidor = sServidor.ToString
                .SqlUser = sUtilizador.ToString
                .SqlPassword = sPassword.ToString
                .NomeBaseDados = sBaseDados
                .FicheiroIni = sIniFile
            End With
        End If

        oJanelas = Nothing

        Dim sFuncConteudoFich As String = "u_SP_EDIF_ENF_ConteudoFich"
        Dim sFuncNomeFic As String = "u_SP_EDIF_ENF_NomeFich"
        Dim sFuncAposEnvio As String = "u_SP_EDIF_ENF_AposEnvio"

        Dim iErroFunc As Int32
        Dim sErroFunc As String = ""
        Dim sErroHeader As String = ""
        Dim sErroTail As String = ""
        Dim sConteudoFich As String
        Dim sFichFinal As String = ""
        Dim sMsgEnvio As String = ""
        Dim sNomeFich As String
        Dim sErroEnvio As String

        Dim oAcDados As New CL_Dados
        Dim oDs_Config As DataTable

        Dim sFTP_Host As String
        Dim sFTP_Protocolo As String
        Dim sFTP_Port As String
        Dim sFTP_User As String
        Dim sFTP_Pass As String
        Dim sFTP_RemoteDirENF As String
        Dim sFTP_LocalDir_ENF As String

        Dim sControlo As String
        'Ler Configurações
        oDs_Config = oAcDados.LerConfig_FTP(1)

        ' Configuration number 1 must return a row; this method has no Try, so an empty table
        ' stops it with an exception.
        sFTP_LocalDir_ENF = oDs_Config.Rows(0)("FTP_LocalDir_ENF")

        ' Adds a trailing backslash so the file name can be appended: C:\Env becomes C:\Env\ and
        ' with a.txt gives C:\Env\a.txt. An empty folder value makes Mid throw, as its start
        ' position would be 0.
        If Mid(sFTP_LocalDir_ENF, Len(sFTP_LocalDir_ENF), 1) = "\" Then
            'Ok
        Else
            sFTP_LocalDir_ENF = sFTP_LocalDir_ENF & "\"
        End If

        'Controlo sempre na seccao diversos do ini
        Dim oIni As New Geral.ini
        oIni.FicheiroIni = mySession.FicheiroIni

        ' Controlo is the key that EnviaFTP hands to DesencriptaPass together with FTP_Pass.
        sControlo = oIni.Ler("Diversos", "Controlo", False)
        sFTP_Host = RotinasComuns.TransformaEmString(oDs_Config.AsEnumerable()(0)("FTP_Host"))
        sFTP_Protocolo = RotinasComuns.TransformaEmString(oDs_Config.AsEnumerable()(0)("FTP_Protocolo"))
        sFTP_Port = RotinasComuns.TransformaEmString(oDs_Config.AsEnumerable()(0)("FTP_Port"))
        sFTP_User = RotinasComuns.TransformaEmString(oDs_Config.AsEnumerable()(0)("FTP_User"))
        sFTP_Pass = RotinasComuns.TransformaEmString(oDs_Config.AsEnumerable()(0)("FTP_Pass"))
        sFTP_RemoteDirENF = RotinasComuns.TransformaEmString(oDs_Config.AsEnumerable()(0)("FTP_RemoteDir_ENF"))

        sErroFunc = ""
        sErroHeader = ""
        sErroTail = ""
        sMsgEnvio = ""
        sErroEnvio = ""
        sNomeFich = ""
        sConteudoFich = ""

        Call RotinasComuns.TrataConteudoFTP(sParametros(1), sParametros(3), sParametros(4), sParametros(2), sFuncConteudoFich, iErroFunc, sErroFunc, sConteudoFich)

        'Trata o erro da Function ConteudoFich 
        If iErroFunc = 0 Then

            'Chama a funcao que trata do nome do ficheiro FTP
            Call RotinasComuns.TrataNomeFichFTP(sParametros(1), sParametros(3), sParametros(4), sParametros(2), sFuncNomeFic, iErroFunc, sErroHeader, sNomeFich)

            'Trata o erro da Function NomeFic 
            If iErroFunc = 0 Then
                sFichFinal = sFTP_LocalDir_ENF & sNomeFich
                ' The writer below opens in append mode, so the old file of the same name is
                ' removed first; otherwise the new content would follow the old.
                Call RotinasComuns.KillFic(sFichFinal)
                Using oSWEnvio As New StreamWriter(sFichFinal, True)
                    oSWEnvio.Write(sConteudoFich)
                End Using
            End If
        End If

        Dim iEnvio As Short

        ' Comparing with the empty string tests for any error text; an error from either function
        ' skips the upload.
        If sErroFunc > "" Or sErroHeader > "" Then
            iEnvio = 1
        Else
            iEnvio = 0
        End If

        If sErroFunc > "" Then sMsgEnvio = "Erro: " & sFuncConteudoFich & "  " & sErroFunc
        If sErroHeader > "" Then sMsgEnvio = "Erro: " & sFuncNomeFic & "  " & sErroHeader

        ' From here iEnvio means the upload result: 1 when EnviaFTP left sErroEnvio empty, 0 with
        ' the error placed in sMsgEnvio otherwise.
        If iEnvio = 0 Then

            Call EnviaFTP(sFichFinal, sNomeFich, sControlo, sFTP_Host, sFTP_Protocolo, sFTP_Port, sFTP_User, sFTP_Pass, sFTP_RemoteDirENF, sErroEnvio)

            If sErroEnvio > "" Then
                sMsgEnvio = "Erro: Envio por SFTP  " & sErroEnvio
                iEnvio = 0
            Else
                sMsgEnvio = ""
                iEnvio = 1
            End If
        End If

        Call RotinasComuns.TrataAposEnvioFTP(sParametros(1), sParametros(3), sParametros(4), sParametros(2), sFuncAposEnvio, iEnvio, sErroTail, sMsgEnvio)

    End Sub

    ''' <summary>
    ''' Only SFTP uploads. An empty host, FTP, or any other protocol value adds its error to sErro,
    ''' so that the document is not recorded as sent.
    ''' </summary>
    Public Sub EnviaFTP(ByVal sFichFinal As String, ByVal sNomeFich As String, ByVal sControlo As String, ByVal sFTP_Host As String,
                        ByVal sFTP_Protocolo As String, ByVal sFTP_Porta As String, ByVal sFTP_User As String, ByVal sFTP_Pass As String, ByVal sFTP_RemoteDirENF As String,
                        ByRef sErro As String)
        Dim sLocalFile As String
        Dim sUsername As String
        Dim sPass As String

        If sFTP_Host > "" Then
            sUsername = sFTP_User
            sPass = RotinasComuns.DesencriptaPass(sFTP_Pass, sControlo)
            sLocalFile = sFichFinal

            Select Case UCase(sFTP_Protocolo)
                Case "FTP"
                    sErro += "Protocolo não suportado: " & sFTP_Protocolo
                Case "SFTP"
                    ' The remote path is the folder joined straight to the file name with no
                    ' separator added, so FTP_RemoteDir_ENF has to end with one: /in/ and a.txt
                    ' give /in/a.txt.
                    Call RotinasComuns.SendFileToSFTP(sLocalFile, sFTP_Host, RotinasComuns.TransformaEmInteiro(sFTP_Porta), sUsername, sPass, sFTP_RemoteDirENF & sNomeFich, sErro)

                Case Else
                    sErro += "Protocolo não suportado: " & sFTP_Protocolo
            End Select
        Else
            sErro += "Falta o parâmetro FTP_Host"
        End If

    End Sub


End Class
