''' <summary>
''' Holds the state of one session: the signed-in user and level, the database connection settings
''' taken from the ini file, the licensing flags, the company in use and the installed modules. Each
''' property reads and writes its private field with no checks, so values are kept exactly as set. A
''' new instance starts with empty strings, level 0, not licensed and in demo mode. Cl_PorComando
''' fills the connection fields and the ini path and stores the instance in mySession for other
''' classes to read.
''' </summary>
Public Class cl_sessao

    Private myUserId As String = String.Empty
    Private myUserName As String = String.Empty
    Private myUserNivel As Integer = 0
    ''' <summary>
    ''' Stays empty until a connection is read from the ini; cl_DataBaseUpdate passes it as is to
    ''' AcessoDados, so database work before then gets an empty connection string.
    ''' </summary>
    Private myConnectionString As String = String.Empty
    ''' <summary>
    ''' Licenciado and VersaoDemo are set independently; a new session reads as not licensed and in
    ''' demo mode until both are assigned.
    ''' </summary>
    Private myLicenciado As Boolean = False
    Private myVersaoDemo As Boolean = True

    ''' <summary>
    ''' Servidor, SqlUser, SqlPassword and NomeBaseDados hold the parts that
    ''' Geral.Base.LigacaoBaseDados returned alongside the connection string; Cl_PorComando copies
    ''' them here but builds no connection from them.
    ''' </summary>
    Private myServidor As String = String.Empty
    Private mySqlUser As String = String.Empty
    Private mySqlPassword As String = String.Empty
    Private myNomeBaseDados As String = String.Empty
    ''' <summary>
    ''' Path of the ini file; Cl_PorComando sets it before connecting and reads it again to open the
    ''' Diversos section for the Controlo key.
    ''' </summary>
    Private myFicheiroIni As String = String.Empty
    Private myAcessoSectores As String = String.Empty

    Private myEmpresa As String = String.Empty
    Private myEmpresa_Nome As String = String.Empty
    Private myModulos As String = String.Empty
    Private myLicenciamento As String = String.Empty

    Public Property User_Id() As String
        Get
            Return myUserId
        End Get
        Set(value As String)
            myUserId = value
        End Set
    End Property

    Public Property User_Name() As String
        Get
            Return myUserName
        End Get
        Set(ByVal Value As String)
            myUserName = Value
        End Set
    End Property

    Public Property User_Nivel() As Integer
        Get
            Return myUserNivel
        End Get
        Set(ByVal Value As Integer)
            myUserNivel = Value
        End Set
    End Property

    Public Property ConnectionString() As String
        Get
            Return myConnectionString
        End Get
        Set(ByVal Value As String)
            myConnectionString = Value
        End Set
    End Property

    Public Property Licenciado() As Boolean
        Get
            Return myLicenciado
        End Get
        Set(ByVal Value As Boolean)
            myLicenciado = Value
        End Set
    End Property

    Public Property VersaoDemo() As Boolean
        Get
            Return myVersaoDemo
        End Get
        Set(ByVal Value As Boolean)
            myVersaoDemo = Value
        End Set
    End Property

    Public Property Servidor() As String
        Get
            Return myServidor
        End Get
        Set(ByVal Value As String)
            myServidor = Value
        End Set
    End Property

    Public Property NomeBaseDados() As String
        Get
            Return myNomeBaseDados
        End Get
        Set(ByVal Value As String)
            myNomeBaseDados = Value
        End Set
    End Property


    Public Property SqlUser() As String
        Get
            Return mySqlUser
        End Get
        Set(ByVal Value As String)
            mySqlUser = Value
        End Set
    End Property

    Public Property SqlPassword() As String
        Get
            Return mySqlPassword
        End Get
        Set(ByVal Value As String)
            mySqlPassword = Value
        End Set
    End Property

    Public Property FicheiroIni() As String
        Get
            Return myFicheiroIni
        End Get
        Set(ByVal Value As String)
            myFicheiroIni = Value
        End Set
    End Property


    Public Property AcessoSectores() As String
        Get
            Return myAcessoSectores
        End Get
        Set(ByVal Value As String)
            myAcessoSectores = Value
        End Set
    End Property

    Public Property Empresa_Uso() As String ' Indica qual a BD de empresa em uso
        Get
            Return myEmpresa
        End Get
        Set(ByVal Value As String)
            myEmpresa = Value
        End Set
    End Property

    Public Property Empresa_Uso_Nome() As String ' Indica qual o nome da empresa que está em uso
        Get
            Return myEmpresa_Nome
        End Get
        Set(ByVal Value As String)
            myEmpresa_Nome = Value
        End Set
    End Property

    Public Property Modulos() As String ' Indica quais os modulos que existem instalados (P - Produção, F - Faturação)
        Get
            Return myModulos
        End Get
        Set(ByVal Value As String)
            myModulos = Value
        End Set
    End Property

    Public Property Licenciamento() As String ' Indica o tipo de licenciamento e Nº de postos (BD=xx-xx)
        Get
            Return myLicenciamento
        End Get
        Set(ByVal Value As String)
            myLicenciamento = Value
        End Set
    End Property


End Class
