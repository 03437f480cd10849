''' <summary>
''' Matches the workspace font on load and leaves the report text unselected.
''' </summary>
Public Class FormErrorReport

    Private Sub FormErrorReport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Font = FormWorkspace.Font
        Me.TextBox1.SelectionStart = 0
        Me.TextBox1.SelectionLength = 0
    End Sub
End Class
