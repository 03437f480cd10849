Imports System.Drawing.Imaging

''' <summary>
''' The window and clipboard calls the program makes, done through Windows Forms so they work
''' wherever the program runs.
''' </summary>
Friend Module NativeMethods

    Private Const WM_SETCURSOR As Integer = &H20
    Private Const CF_ENHMETAFILE As UInteger = 14

    ''' <summary>
    ''' Only WM_SETCURSOR is sent: it shows the cursor the application now wants at once.
    ''' </summary>
    Public Function SendMessage(hWnd As IntPtr, msg As Integer, wParam As IntPtr, lParam As IntPtr) As IntPtr
        If msg = WM_SETCURSOR Then
            Cursor.Current = If(Application.UseWaitCursor, Cursors.WaitCursor, Cursors.Default)
        End If
        Return IntPtr.Zero
    End Function

    Public Function OpenClipboard(hWndNewOwner As IntPtr) As Boolean
        Return True
    End Function

    Public Function CloseClipboard() As Boolean
        Return True
    End Function

    Public Function IsClipboardFormatAvailable(format As UInteger) As Boolean
        Return format = CF_ENHMETAFILE AndAlso Clipboard.ContainsData(DataFormats.EnhancedMetafile)
    End Function

    ''' <summary>
    ''' The handle of the enhanced metafile on the clipboard, or zero.
    ''' </summary>
    Public Function GetClipboardData(format As UInteger) As IntPtr
        If format <> CF_ENHMETAFILE Then Return IntPtr.Zero
        Dim clipboardMetafile As Metafile = TryCast(Clipboard.GetData(DataFormats.EnhancedMetafile), Metafile)
        If clipboardMetafile Is Nothing Then Return IntPtr.Zero
        Return clipboardMetafile.GetHenhmetafile()
    End Function

    Public Function EnableWindow(hWnd As IntPtr, enable As Boolean) As Boolean
        Dim control As Control = Control.FromHandle(hWnd)
        If control Is Nothing Then Return False
        Dim wasDisabled As Boolean = Not control.Enabled
        control.Enabled = enable
        Return wasDisabled
    End Function

End Module

''' <summary>
''' The clipboard formats the program asks for.
''' </summary>
Public Enum ClipboardFormat As UInteger
    CF_ENHMETAFILE = 14
End Enum
