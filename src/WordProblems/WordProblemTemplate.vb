Namespace WordProblems
    ''' <summary>
    ''' A word-problem template: its text with tags, whether it is in use and, for problems with
    ''' several unknowns, which value it solves for.
    ''' </summary>
    Public Class WordProblemTemplate
        Implements ICloneable

        Public Property Text As String = String.Empty
        Public Property Active As Boolean = True
        Public Property SolveFor As Integer

        Public Overridable Function Clone() As Object Implements ICloneable.Clone
            Return MemberwiseClone()
        End Function
    End Class

    ''' <summary>
    ''' The template checkers of this namespace share the root checker form.
    ''' </summary>
    Public Class ProblemTemplateChecker
        Inherits Global.ZallaLor.MathResourceStudio7.ProblemTemplateChecker
    End Class
End Namespace
