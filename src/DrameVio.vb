Imports System
Imports System.Net
Imports System.IO
Imports System.Net.Sockets

Module TALDENOVars
    ''' <summary>
    ''' Shared install paths and settings. The field initializers run when the module is first used,
    ''' which is when INI and BGS are built.
    ''' </summary>
    Public Const SystemDir As String = "c:\sonda\"
    Public Const WebUpgradeDir As String = "/install/"
    Public Const VersionUp As String = "1.0.0"
    Public ServerSEC As String = "http://qos.vendor.example"
    Public SERVER1 As String = ""
    Public SERVER2 As String = ""
    ''' <summary>
    ''' The system temporary folder, including its trailing separator.
    ''' </summary>
    Public TempDir As String = System.IO.Path.GetTempPath()
    ''' <summary>
    ''' The per-machine settings file is named after the host, so host "PC01" gives
    ''' "c:\sonda\PC01.ini".
    ''' </summary>
    Public INI As INIFiles = New INIFiles(SystemDir + System.Net.Dns.GetHostName + ".ini")
    Public BGS As INIFiles = New INIFiles("c:\sonda\bin\Begins.ini")
    Public Updatename As String = "c:\sonda\AutoUpgrade.cmd"
    Public UpdateNewname As String = "c:\sonda\Upgrade.cmd"
    Public Restartname As String = "c:\sonda\AutoRestart.cmd"
End Module

''' <summary>
''' Holds a URL, a version and a current version. The properties are readable anywhere, but their
''' Friend setters allow changes only inside the assembly.
''' </summary>
Public Class ClassDataBmonitor
    Private _URL As String
    Private _Version As String
    Private _CurrentVersion As String

    Sub New()
    End Sub

    Sub New(ByVal URL As String, Version As String)
        _URL = URL
        _Version = Version
    End Sub

    Public Property URL As String
        Get
            Return _URL
        End Get
        Friend Set(value As String)
            _URL = value
        End Set
    End Property

    Public Property Version As String
        Get
            Return _Version
        End Get
        Friend Set(value As String)
            _Version = value
        End Set
    End Property

    Public Property CurrentVersion As String
        Get
            Return _CurrentVersion
        End Get
        Friend Set(value As String)
            _CurrentVersion = value
        End Set
    End Property
End Class

''' <summary>
''' One file-list entry: a name that is appended to a base folder path, plus an action code.
''' getNameList sets the code to "-" for entries to delete.
''' </summary>
Public Class ClassFiles
    Private _Name As String
    Private _Action As String

    Sub New()
    End Sub

    Sub New(Name As String, Action As String)
        _Name = Name
        _Action = Action
    End Sub

    Public Property Name As String
        Get
            Return _Name
        End Get
        Friend Set(value As String)
            _Name = value
        End Set
    End Property

    Public Property [Action] As String
        Get
            Return _Action
        End Get
        Friend Set(value As String)
            _Action = value
        End Set
    End Property
End Class
