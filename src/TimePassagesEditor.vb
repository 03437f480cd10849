''' <summary>
''' Edits a time passage: the start time and the time that passes, each in hours and minutes.
''' </summary>
Public Class TimePassagesEditor

    Public Sub New()
        InitializeComponent()
        Dim s As System.Drawing.Font = System.Drawing.SystemFonts.MessageBoxFont
        Me.Font = New Drawing.Font(s.Name, 9, s.Style)
    End Sub

End Class
