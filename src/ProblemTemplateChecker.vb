''' <summary>
''' Sets up a window that checks word problem templates: the constructor sizes fonts and makes the
''' result box read-only, and both loading and the check button call CheckTemplate. The public
''' template text and collections are left for that check to read.
''' </summary>
Public Class ProblemTemplateChecker

  Public MyRandom As New Random()

  Public Property TemplateText As String
  Public Property ProblemTemplates As New MyCollections.TCollection(Of WordProblems.WordProblemTemplate)

  Public Property ProblemObjects1 As New MyCollections.TCollection(Of WordProblems.ProblemObject)
  Public Property ProblemObjects2 As New MyCollections.TCollection(Of WordProblems.ProblemObject)
  Public Property ProblemNames As New MyCollections.TCollection(Of WordProblems.ProblemName)
  Public Property ProblemShoppingItems As New MyCollections.TCollection(Of ConsumerMath.ShoppingItem)

  Public Sub New()
    InitializeComponent()

    ' Every font keeps the system message box font's name and style but gets a fixed size.
    Dim fnt = System.Drawing.SystemFonts.MessageBoxFont
    Me.Font = New Drawing.Font(fnt.Name, 9, fnt.Style)
    Me.RadLabel1.Font = New Drawing.Font(fnt.Name, 9.75F, fnt.Style)
    TextBoxCheck.Font = New Drawing.Font(fnt.Name, 11.25F, fnt.Style)
    TextBoxCheck.ReadOnly = True

  End Sub

  Public Sub WordProblemsTemplateChecker_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    CheckTemplate()
  End Sub

  Sub ButtonCheckTemplate_Click(sender As Object, e As EventArgs) Handles ButtonCheckTemplate.Click
    CheckTemplate()
  End Sub

  ''' <summary>
  ''' Empty here, so nothing is checked unless a derived class overrides this.
  ''' </summary>
  Public Overridable Sub CheckTemplate()

  End Sub

End Class
