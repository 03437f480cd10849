Imports System.Drawing.Printing

''' <summary>
''' The program's own event data. They stand in the root namespace (not in a namespace named
''' EventArgs, which would hide System.EventArgs from every handler).
''' </summary>
Public Class MyEventArgs
    Inherits System.EventArgs
End Class

Public Class ChangePageEventArgs
    Inherits System.EventArgs

    Public Sub New(ByVal nextPage As Boolean)
        Me.NextPage = nextPage
    End Sub

    ''' <summary>True moves one page forward, False one page back.</summary>
    Public ReadOnly Property NextPage As Boolean
End Class

Public Class EditEventArgs
    Inherits System.EventArgs

    Public Sub New(ByVal propertyId As Integer)
        Me.PropertyId = CType(propertyId, Enumerations.PropertyIdEnumeration)
    End Sub

    Public ReadOnly Property PropertyId As Enumerations.PropertyIdEnumeration
End Class

Public Class EditEventArgsExtended
    Inherits EditEventArgs

    Public Sub New(ByVal propertyId As Enumerations.PropertyIdEnumeration, ByVal propertyName As String)
        MyBase.New(propertyId)
        Me.PropertyName = propertyName
    End Sub

    Public ReadOnly Property PropertyName As String
End Class

Public Class PrinterChangeEventArgs
    Inherits System.EventArgs

    Public Sub New(ByVal printerSettings As PrinterSettings)
        Me.PrinterSettings = printerSettings
    End Sub

    Public ReadOnly Property PrinterSettings As PrinterSettings
End Class
