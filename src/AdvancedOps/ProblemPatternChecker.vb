' Forms the base for a pattern-checking window. Form load and the check button both call the
' overridable CheckTemplate, which does nothing here, so an override has to read TemplateText and
' draw into PictureBox1. The constructor derives every font from the system message-box font, and
' ExpressionFont is the one handed to expression builders. DrawNotValidMessage replaces the
' preview with a red error label.
Imports ZallaLor.MathResourceStudio7.Components

Namespace AdvancedOps
Public Class ProblemPatternChecker

    Public MyRandom As New Random()
    Public ExpressionFont As Font
    Private _templateText As String
    Public Property TemplateText() As String
        Get
            Return _templateText
        End Get
        Set(ByVal value As String)
            _templateText = value
        End Set
    End Property

    Public Sub New()
        InitializeComponent()
        ' The form uses 9 pt, the label 9.75 pt and expressions 10.5 pt, each keeping the system
        ' font's name and style.
        Dim myfont As Font = SystemFonts.MessageBoxFont
        Me.Font = New Font(myfont.Name, 9.0F, myfont.Style)
        Me.RadLabel1.Font = New Font(myfont.Name, 9.75F, myfont.Style)
        Me.ExpressionFont = New Font(myfont.Name, 10.5F, myfont.Style)

    End Sub

    Public Sub WordProblemsTemplateChecker_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Checking on load shows a preview before any click.
        Me.CheckTemplate()
    End Sub

    Public Sub ButtonCheckTemplate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonCheckTemplate.Click
        Me.CheckTemplate()
    End Sub

    Public Overridable Sub CheckTemplate()
    End Sub

    Public Sub DrawNotValidMessage()
        Dim mySize As New Size()
        mySize.Width = Me.PictureBox1.Width
        mySize.Height = Me.PictureBox1.Height
        Dim oldImage As Image = Me.PictureBox1.Image
        ' This is the same replace-then-dispose sequence used for previews, so repeated checks do
        ' not leak bitmaps.
        Me.PictureBox1.Image = New Bitmap(mySize.Width, mySize.Height)
        If oldImage IsNot Nothing Then oldImage.Dispose()
        Dim myGraphics As Graphics = Graphics.FromImage(Me.PictureBox1.Image)
        myGraphics.Clear(Color.White)
        Dim myLabel As New XLabel()
        myLabel.Text = "Not a valid pattern."
        ' labelFont is disposed after drawing. The label is not reused, so its reference to the
        ' disposed font is never read.
        Dim labelFont As New Font(Me.Font.Name, 10.5F, Me.Font.Style)
        myLabel.Font = labelFont
        ' Measure only after setting the font, because the size depends on it.
        myLabel.CalculateDimensions()
        myLabel.Left = 0
        myLabel.Top = 0
        myLabel.Color = Color.Red

        Dim myStringFormat As New StringFormat()
        myLabel.Draw(myGraphics, 0, 0, 1.0F, myStringFormat, False, False)
        myStringFormat.Dispose()
        labelFont.Dispose()
        myGraphics.Dispose()
        Me.PictureBox1.Refresh()
    End Sub
End Class
End Namespace
