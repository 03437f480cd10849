Namespace CustomWordProblems
    ''' <summary>One parsed part of a custom word problem's question.</summary>
    Public Class WordProblemsParseComponent
    End Class

    ''' <summary>The program's button, as the custom word problem dialogs name it.</summary>
    Public Class MyRadButton
        Inherits Global.ZallaLor.MathResourceStudio7.MyRadButton
    End Class

    ''' <summary>The program's tooltip, as the custom word problem dialogs name it.</summary>
    Public Class MySuperTooltip
        Inherits Global.ZallaLor.MathResourceStudio7.MySuperTooltip
    End Class

    ''' <summary>Property grid row ids of the custom word problems' settings.</summary>
    Public Enum PropertyGridLocationEnumeration
        Templates = 12
        ProblemObjects1
        ProblemObjects2 = 16
        Names = 14
        FavorNonFractionalAnswers = 2
        NumberFormat = 3
    End Enum
End Namespace
