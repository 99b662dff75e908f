''' <summary>
''' Holds the state of one login session as plain read/write properties: the user's id, name and
''' numeric level, the database connection details, the licence and demo flags, sector access, and
''' the company in use with its name. No property validates or derives anything. Each getter returns
''' its backing field and each setter overwrites it, so the code that fills the session must keep
''' the values consistent with each other.
''' </summary>
Public Class cl_sessao
    Private myUserId As String = String.Empty
    Private myUserName As String = String.Empty
    Private myUserNivel As Integer = 0
    Private myConnectionString As String = String.Empty

    ''' <summary>
    ''' A fresh instance counts as unlicensed and in demo mode until these are set. The two flags
    ''' are independent, and nothing here keeps them in agreement.
    ''' </summary>
    Private myLicenciado As Boolean = False
    Private myVersaoDemo As Boolean = True

    ''' <summary>
    ''' Server, SQL login, database name and ini path are stored apart from ConnectionString.
    ''' Setting them does not rebuild ConnectionString, and setting ConnectionString does not fill
    ''' them.
    ''' </summary>
    Private myServidor As String = String.Empty
    Private mySqlUser As String = String.Empty
    Private mySqlPassword As String = String.Empty
    Private myNomeBaseDados As String = String.Empty
    Private myFicheiroIni As String = String.Empty

    ''' <summary>
    ''' Sector access is kept as one raw string, with no parsing done here.
    ''' </summary>
    Private myAcessoSectores As String = String.Empty

    ''' <summary>
    ''' These back Empresa_Uso and Empresa_Uso_Nome, whose names differ from the fields.
    ''' </summary>
    Private myEmpresa As String = String.Empty
    Private myEmpresa_Nome As String = String.Empty

    Public Property User_Id() As String
        Get
            Return Me.myUserId
        End Get
        Set(ByVal Value As String)
            Me.myUserId = Value
        End Set
    End Property
    Public Property User_Name() As String
        Get
            Return Me.myUserName
        End Get
        Set(ByVal Value As String)
            Me.myUserName = Value
        End Set
    End Property
    ''' <summary>
    ''' Starts at 0, and any Integer is accepted without a range check.
    ''' </summary>
    Public Property User_Nivel() As Integer
        Get
            Return Me.myUserNivel
        End Get
        Set(ByVal Value As Integer)
            Me.myUserNivel = Value
        End Set
    End Property
    Public Property ConnectionString() As String
        Get
            Return Me.myConnectionString
        End Get
        Set(ByVal Value As String)
            Me.myConnectionString = Value
        End Set
    End Property
    Public Property Licenciado() As Boolean
        Get
            Return Me.myLicenciado
        End Get
        Set(ByVal Value As Boolean)
            Me.myLicenciado = Value
        End Set
    End Property
    Public Property VersaoDemo() As Boolean
        Get
            Return Me.myVersaoDemo
        End Get
        Set(ByVal Value As Boolean)
            Me.myVersaoDemo = Value
        End Set
    End Property
    Public Property Servidor() As String
        Get
            Return Me.myServidor
        End Get
        Set(ByVal Value As String)
            Me.myServidor = Value
        End Set
    End Property
    Public Property NomeBaseDados() As String
        Get
            Return Me.myNomeBaseDados
        End Get
        Set(ByVal Value As String)
            Me.myNomeBaseDados = Value
        End Set
    End Property
    Public Property SqlUser() As String
        Get
            Return Me.mySqlUser
        End Get
        Set(ByVal Value As String)
            Me.mySqlUser = Value
        End Set
    End Property
    Public Property SqlPassword() As String
        Get
            Return Me.mySqlPassword
        End Get
        Set(ByVal Value As String)
            Me.mySqlPassword = Value
        End Set
    End Property
    Public Property FicheiroIni() As String
        Get
            Return Me.myFicheiroIni
        End Get
        Set(ByVal Value As String)
            Me.myFicheiroIni = Value
        End Set
    End Property
    Public Property AcessoSectores() As String
        Get
            Return Me.myAcessoSectores
        End Get
        Set(ByVal Value As String)
            Me.myAcessoSectores = Value
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes myEmpresa. The setter also accepts Nothing, so the String.Empty default
    ''' holds only until the first assignment.
    ''' </summary>
    Public Property Empresa_Uso() As String
        Get
            Return Me.myEmpresa
        End Get
        Set(ByVal Value As String)
            Me.myEmpresa = Value
        End Set
    End Property
    Public Property Empresa_Uso_Nome() As String
        Get
            Return Me.myEmpresa_Nome
        End Get
        Set(ByVal Value As String)
            Me.myEmpresa_Nome = Value
        End Set
    End Property
End Class
