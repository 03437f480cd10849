' Telerik split container themed as a plain RadSplitContainer, using north-south and west-east
' sizing cursors for horizontal and vertical splitters.
Imports System.Windows.Forms
Imports Telerik.WinControls.UI
Public Class MyRadSplitContainer
    Inherits RadSplitContainer

    Public Overrides Property ThemeClassName As String
        Get
            Return GetType(RadSplitContainer).FullName
        End Get
        Set(value As String)

        End Set
    End Property

    Private isResizing As Boolean
    Public Sub New()
        MyBase.HorizontalResizeCursor = Cursors.SizeNS
        MyBase.VerticalResizeCursor = Cursors.SizeWE
    End Sub
End Class
