' Wraps the Windows Forms clipboard so callers get a plain result instead of an ExternalException,
' which the clipboard raises when another process holds it. The Contains functions report a busy
' clipboard as holding no text. The getters and setters try a second time after a first failure,
' and the setters do nothing for empty input.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Module ClipboardWrapper
    Public Function ContainsAnyText() As Boolean
        ' OrElse stops at the first format found, so plain text is checked first and RTF last.
        Return ContainsText() OrElse ContainsUnicode() OrElse ContainsRtf()
    End Function
    Public Function ContainsText() As Boolean
        Try
            Return Clipboard.ContainsText(TextDataFormat.Text)
        Catch ex As ExternalException
            Return False
        End Try
    End Function
    Public Function ContainsUnicode() As Boolean
        Try
            Return Clipboard.ContainsText(TextDataFormat.UnicodeText)
        Catch ex As ExternalException
            Return False
        End Try
    End Function
    Public Function ContainsRtf() As Boolean
        Try
            Return Clipboard.ContainsText(TextDataFormat.Rtf)
        Catch ex As ExternalException
            Return False
        End Try
    End Function
    Public Function GetAnyText() As String
        Try
            Return Clipboard.GetText()
        Catch ex As ExternalException
            ' This is the second attempt after the clipboard was busy, and a failure here reaches
            ' the caller.
            Return Clipboard.GetText()
        End Try
    End Function
    Public Function GetRtf() As String
        Try
            Return Clipboard.GetText(TextDataFormat.Rtf)
        Catch ex As ExternalException
            Return Clipboard.GetText(TextDataFormat.Rtf)
        End Try
    End Function
    Public Sub SetText(ByVal text As String)
        ' In Visual Basic a Nothing string also equals String.Empty, so null input returns here
        ' too and the clipboard keeps its contents.
        If text = String.Empty Then
            Return
        End If
        Try
            Clipboard.SetText(text, TextDataFormat.UnicodeText)
        Catch ex As ExternalException
            Try
                Clipboard.SetText(text, TextDataFormat.UnicodeText)
            Catch ex2 As ExternalException
            End Try
        End Try
    End Sub
    Public Sub SetRtf(ByVal rtf As String)
        If rtf = String.Empty Then
            Return
        End If
        Try
            Clipboard.SetText(rtf, TextDataFormat.Rtf)
        Catch ex As ExternalException
            Try
                Clipboard.SetText(rtf, TextDataFormat.Rtf)
            Catch ex2 As ExternalException
            End Try
        End Try
    End Sub
End Module
