Imports Geral

''' <summary>
''' Brings the EDI tables in line with the catalog version kept in isi_Sistema, in the row with
''' Numero 82.
''' </summary>
Public Class cl_DataBaseUpdate

    ''' <summary>
    ''' Reads the stored version. Version 0 creates every table. Version 1 runs its own compatibility
    ''' step and that of version 2; version 2 runs its own. When every statement of the steps
    ''' succeeded, the version is set to iNovaVersao. Any other stored version changes nothing. The
    ''' function returns True whatever the steps did.
    ''' </summary>
    Public Function dbUpdate(ByVal iNovaVersao As Integer) As Boolean
        'Função responsavel por retornar a versão da BD e comparar com a Nova Versão do Catalogo
        'para assim executar os updates na mesma
        Dim sSql As String = String.Empty
        Dim oDs As DataTable
        Dim oAceDs As AcessoDados
        Dim iVersaoBD As Integer
        Dim bOk As Boolean

        sSql = "SELECT VersaoCatalogo FROM  isi_Sistema " & _
                "WHERE  (Numero = " & iNumeroAplicacao & ")"

        'Preenche dataset
        oAceDs = New AcessoDados
        oAceDs.ConectionString = mySession.ConnectionString.ToString()
        oDs = oAceDs.DataTable_Get(sSql)
        oAceDs = Nothing

        ' Rows(0) needs the isi_Sistema row 82 to exist; an empty result throws here.
        iVersaoBD = TransformaEmInteiro(oDs.Rows(0)("VersaoCatalogo"))

        'Executa os update's conforme a versão da BD
        Select Case iVersaoBD

            ' CriarTabelas already builds Forn_Autoriz and the ENF tables, so no compatibility
            ' step follows it.
            Case 0
                'Criar 
                bOk = CriarTabelas()

                ' If a statement of the step fails, the old version stays for the next run.
                If bOk Then Updatecatalogo(iNovaVersao)

            Case 1
                bOk = Compatibiliza_01()
                bOk = Compatibiliza_02() And bOk

                If bOk Then Updatecatalogo(iNovaVersao)

            Case 2
                bOk = Compatibiliza_02()

                If bOk Then Updatecatalogo(iNovaVersao)

        End Select


        Return True

    End Function

    'Função que executa o ficheiro de Update
    Private Function Update(ByVal sFile As String, ByVal iCatalogo As Integer) As Boolean

        Dim sLinha As String
        Dim sSqL As String = String.Empty
        Dim oAceDs As New AcessoDados
        Dim BStatus As Boolean
        oAceDs.ConectionString = mySession.ConnectionString.ToString()
        Try
            ' Statements are split at lines whose trimmed text is exactly GO, and blank lines are
            ' dropped. Text after the last GO is not executed.
            FileOpen(1, sFile, OpenMode.Input)

            'Executa o Script
            Do Until EOF(1)
                sLinha = LineInput(1)
                If Trim(sLinha) = "GO" Then
                    ' The return value is the result of the last batch run. It is False when the
                    ' file has no GO line.
                    BStatus = oAceDs.ExecutaSql(sSqL)
                    sSqL = ""
                Else
                    If Trim(sLinha) <> "" Then
                        sSqL = sSqL & sLinha & vbCrLf
                    End If
                End If
            Loop

            'Fecha o ficheiro
            FileClose(1)

        Catch ex As Exception
            MsgBox(ex.Message.ToString)
            FileClose(1)
            BStatus = False
        End Try

        oAceDs = Nothing

        Return BStatus

    End Function

    ''' <summary>
    ''' Writes iVersao into row 82 and returns the ExecutaSql result.
    ''' </summary>
    Private Function Updatecatalogo(ByVal iVersao As Integer) As Boolean
        Dim sSql As String = String.Empty
        Dim bRes As Boolean = False
        Dim oAceDs As New AcessoDados

        sSql = "UPDATE  isi_Sistema " & _
                "SET VersaoCatalogo =" & iVersao & " " & _
                "WHERE  (Numero = " & iNumeroAplicacao & ")"

        oAceDs.ConectionString = mySession.ConnectionString.ToString()
        bRes = oAceDs.ExecutaSql(sSql)

        Return bRes
    End Function

    ''' <summary>
    ''' Upgrades version 1: the Acesso column is removed and Forn_Autoriz is added. Acesso values
    ''' are not carried across, and every existing user starts with Forn_Autoriz null. Returns
    ''' False when a statement failed.
    ''' </summary>
    Public Function Compatibiliza_01() As Boolean

        Dim sSql As String = String.Empty
        Dim bOk As Boolean = True
        Dim oADO As New Geral.AcessoDados
        oADO.ConectionString = mySession.ConnectionString.ToString()

        sSql = "ALTER TABLE  isi_EDIF_Utilizadores "
        sSql = sSql & " Drop Column Acesso"
        bOk = oADO.ExecutaSql(sSql) And bOk

        sSql = "ALTER TABLE  isi_EDIF_Utilizadores ADD"
        sSql = sSql & " Forn_Autoriz nvarchar(100) null"
        bOk = oADO.ExecutaSql(sSql) And bOk

        Return bOk
    End Function

    ''' <summary>
    ''' Upgrades version 2, and version 1 after its own step, by adding the ENF header and line
    ''' tables. The definitions match those in CriarTabelas, so both paths end with the same schema.
    ''' Returns False when a statement failed.
    ''' </summary>
    Public Function Compatibiliza_02() As Boolean

        Dim sSql As String = String.Empty
        Dim bOk As Boolean = True
        Dim oADO As New Geral.AcessoDados
        oADO.ConectionString = mySession.ConnectionString.ToString()

        '--- Edifact - > Nova Tabela Cabeçalho ENF
        sSql = "CREATE Table [dbo].[isi_EDIF_ENF_Cab]("
        ' TPDOC, SERIE, NNUMDOC and ANO together identify one document. Env and Rec with their
        ' dates hold the send and receive state.
        sSql = sSql & " [TPDOC] [nvarchar](10) Not NULL,    [SERIE] [nvarchar](15) Not NULL,    [NNUMDOC] [Int] Not NULL,    [ANO] [smallint] Not NULL,"
        sSql = sSql & " [Env] [bit] NULL,    [Env_Data] [DateTime] NULL,   [Env_Msg] [nvarchar](200) NULL, [Rec] [bit] NULL,    [Rec_Data] [DateTime] NULL, "
        sSql = sSql & " Constraint [PK_isi_EDIF_ENF_Cab] PRIMARY KEY CLUSTERED "
        sSql = sSql & " ("
        sSql = sSql & " [TPDOC] Asc,"
        sSql = sSql & " [SERIE] ASC,"
        sSql = sSql & " [NNUMDOC] Asc,"
        sSql = sSql & " [ANO] ASC"
        sSql = sSql & " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
        sSql = sSql & " ) ON [PRIMARY]"
        bOk = oADO.ExecutaSql(sSql) And bOk

        '--- Edifact - > Nova Tabela Linha ENF
        sSql = "CREATE Table [dbo].[isi_EDIF_ENF_Lin]("
        ' The line table repeats the document key and adds NumLinha, so each line is unique within
        ' its document.
        sSql = sSql & " [TPDOC] [nvarchar](10) Not NULL,    [SERIE] [nvarchar](15) Not NULL,    [NNUMDOC] [Int] Not NULL,    [ANO] [smallint] Not NULL,"
        sSql = sSql & " NumLinha smallint Not Null, "
        sSql = sSql & " Constraint [PK_isi_EDIF_ENF_Lin] PRIMARY KEY CLUSTERED "
        sSql = sSql & " ("
        sSql = sSql & " [TPDOC] Asc,"
        sSql = sSql & " [SERIE] ASC,"
        sSql = sSql & " [NNUMDOC] Asc,"
        sSql = sSql & " [ANO] ASC,"
        sSql = sSql & " [NumLinha] ASC"
        sSql = sSql & " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
        sSql = sSql & " ) ON [PRIMARY]"
        bOk = oADO.ExecutaSql(sSql) And bOk

        Return bOk
    End Function

    ''' <summary>
    ''' Full schema for a database at version 0, including the columns and tables that the later
    ''' upgrades add. Returns False when a statement failed.
    ''' </summary>
    Public Function CriarTabelas() As Boolean

        Dim sSql As String = String.Empty
        Dim bOk As Boolean = True
        Dim oADO As New Geral.AcessoDados
        oADO.ConectionString = mySession.ConnectionString.ToString()

        '--- Tabela Utilizadores
        sSql = "CREATE Table [dbo].[isi_EDIF_Utilizadores]("
        sSql = sSql & " [CodUtil] [nvarchar](9) Not NULL,    [Nome] [nvarchar](50) NULL,    [Password] [nvarchar](8) NULL,    [Nivel] [Int] NULL,"
        sSql = sSql & " [Forn_Autoriz] [nvarchar](100) NULL,"
        sSql = sSql & " Constraint [PK_isi_EDIF_Utilizadores] PRIMARY KEY CLUSTERED "
        sSql = sSql & " ("
        sSql = sSql & "  [CodUtil] Asc"
        sSql = sSql & " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
        sSql = sSql & " ) ON [PRIMARY]"
        bOk = oADO.ExecutaSql(sSql) And bOk

        '--- Definição Fornecedores Edifact
        sSql = "CREATE Table [dbo].[isi_EDIF_Forn]("
        sSql = sSql & " [CodFornec] [nvarchar](15) Not NULL,"
        sSql = sSql & " [EDI_ENF_Ativo] Bit Not NULL,"
        sSql = sSql & " Constraint [PK_isi_EDIF_Forn] PRIMARY KEY CLUSTERED "
        sSql = sSql & " ("
        sSql = sSql & " [CodFornec] Asc"
        sSql = sSql & " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
        sSql = sSql & " ) ON [PRIMARY]"
        bOk = oADO.ExecutaSql(sSql) And bOk

        '--- Tabela Configuração
        sSql = " CREATE Table [dbo].[isi_EDIF_Config]("
        ' FTP_Port is stored as text and converted to an integer only at send time. FTP_Pass is
        ' passed through DesencriptaPass before use.
        sSql = sSql & " [Numero] [smallint] Not NULL,    [FTP_Host] [nvarchar](max) NULL,    [FTP_Protocolo] [nvarchar](10) NULL,    [FTP_Port] [nvarchar](50) NULL,"
        sSql = sSql & " [FTP_User] [nvarchar](max) NULL,    [FTP_Pass] [nvarchar](max) NULL,    [FTP_RemoteDir_ENF] [nvarchar](max) NULL,    [FTP_RemoteDir_CENF] [nvarchar](max) NULL,    [FTP_LocalDir_ENF] [nvarchar](max) NULL,"
        sSql = sSql & " [FTP_LocalDir_CENF] [nvarchar](max) NULL,"
        sSql = sSql & " Constraint [PK_isi_EDIF_Config] PRIMARY KEY CLUSTERED "
        sSql = sSql & " ("
        sSql = sSql & " [Numero] Asc"
        sSql = sSql & " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
        sSql = sSql & " ) ON [PRIMARY] TEXTIMAGE_ON [PRIMARY]"
        bOk = oADO.ExecutaSql(sSql) And bOk

        '--- Edifact - > Nova Tabela Cabeçalho ENF
        sSql = "CREATE Table [dbo].[isi_EDIF_ENF_Cab]("
        ' Must stay identical to the definition in Compatibiliza_02.
        sSql = sSql & " [TPDOC] [nvarchar](10) Not NULL,    [SERIE] [nvarchar](15) Not NULL,    [NNUMDOC] [Int] Not NULL,    [ANO] [smallint] Not NULL,"
        sSql = sSql & " [Env] [bit] NULL,    [Env_Data] [DateTime] NULL,   [Env_Msg] [nvarchar](200) NULL, [Rec] [bit] NULL,    [Rec_Data] [DateTime] NULL, "
        sSql = sSql & " Constraint [PK_isi_EDIF_ENF_Cab] PRIMARY KEY CLUSTERED "
        sSql = sSql & " ("
        sSql = sSql & " [TPDOC] Asc,"
        sSql = sSql & " [SERIE] ASC,"
        sSql = sSql & " [NNUMDOC] Asc,"
        sSql = sSql & " [ANO] ASC"
        sSql = sSql & " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
        sSql = sSql & " ) ON [PRIMARY]"
        bOk = oADO.ExecutaSql(sSql) And bOk

        '--- Edifact - > Nova Tabela Linha ENF
        sSql = "CREATE Table [dbo].[isi_EDIF_ENF_Lin]("
        sSql = sSql & " [TPDOC] [nvarchar](10) Not NULL,    [SERIE] [nvarchar](15) Not NULL,    [NNUMDOC] [Int] Not NULL,    [ANO] [smallint] Not NULL,"
        sSql = sSql & " NumLinha smallint Not Null, "
        sSql = sSql & " Constraint [PK_isi_EDIF_ENF_Lin] PRIMARY KEY CLUSTERED "
        sSql = sSql & " ("
        sSql = sSql & " [TPDOC] Asc,"
        sSql = sSql & " [SERIE] ASC,"
        sSql = sSql & " [NNUMDOC] Asc,"
        sSql = sSql & " [ANO] ASC,"
        sSql = sSql & " [NumLinha] ASC"
        sSql = sSql & " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
        sSql = sSql & " ) ON [PRIMARY]"
        bOk = oADO.ExecutaSql(sSql) And bOk

        Return bOk
    End Function

End Class
