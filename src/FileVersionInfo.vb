' Holds an application name and its version, both as four separate integer parts and as a
' free-form Version string. Each property only stores and returns its own backing field. Nothing
' here keeps Version in step with the integer parts, so callers that read both must set both.
Imports System
Imports System.Windows.Forms


Public Class FileVersionInfo

    Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so reading ApplicationName before any set
    ''' returns "".
    ''' </summary>
    Private _applicationName As String = String.Empty
    Public Property ApplicationName() As String
        Get
            Return _applicationName
        End Get
        Set(ByVal Value As String)
            _applicationName = Value
        End Set
    End Property

    ''' <summary>
    ''' The four integer parts default to 0 until they are set.
    ''' </summary>
    Private _majorVersion As Integer
    Public Property MajorVersion() As Integer
        Get
            Return _majorVersion
        End Get
        Set(ByVal Value As Integer)
            _majorVersion = Value
        End Set
    End Property

    Private _minorVersion As Integer
    Public Property MinorVersion() As Integer
        Get
            Return _minorVersion
        End Get
        Set(ByVal Value As Integer)
            _minorVersion = Value
        End Set
    End Property

    Private _buildVersion As Integer
    Public Property BuildVersion() As Integer
        Get
            Return _buildVersion
        End Get
        Set(ByVal Value As Integer)
            _buildVersion = Value
        End Set
    End Property

    Private _revisionVersion As Integer
    Public Property RevisionVersion() As Integer
        Get
            Return _revisionVersion
        End Get
        Set(ByVal Value As Integer)
            _revisionVersion = Value
        End Set
    End Property

    Private _version As String = String.Empty
    Public Property Version() As String
        Get
            Return _version
        End Get
        Set(ByVal Value As String)
            _version = Value
        End Set
    End Property

End Class
