Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Fractions
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.WordProblems
Imports VisualHint.SmartPropertyGrid

Namespace FractionWordProblems

    ''' <summary>
    ''' The class supplies fixed values and new objects to the FractionProblemActivity overrides:
    ''' operand settings, captions, a templates file type and caption, default and fallback
    ''' templates, and the value-set, exercise and checker types.
    ''' </summary>
    Public Class ProblemsSubtraction
        Inherits FractionProblemActivity

        ''' <summary>
        ''' The two operand settings share one type. Operand1 and Operand2 return these same
        ''' instances, not copies.
        ''' </summary>
        Public Property Minuend As New FractionsSubtraction
        Public Property Subtrahend As New FractionsSubtraction

        Public Sub New()
            ' ElementName matches the namespace-qualified class name, and Name doubles as the
            ' title text.
            ElementName = "FractionWordProblems.ProblemsSubtraction"
            Name = "Word Problems - Fractions Subtraction"
            Title.Text = Name
        End Sub

        Protected Overrides ReadOnly Property Operand1 As Object
            Get
                Return Minuend
            End Get
        End Property
        Protected Overrides ReadOnly Property Operand2 As Object
            Get
                Return Subtrahend
            End Get
        End Property
        Protected Overrides ReadOnly Property Operand1Caption As String
            Get
                Return "Minuend"
            End Get
        End Property
        Protected Overrides ReadOnly Property Operand2Caption As String
            Get
                Return "Subtrahend"
            End Get
        End Property
        Protected Overrides ReadOnly Property FileType As String
            Get
                Return "FractionSubtractionProblemTemplates"
            End Get
        End Property
        Protected Overrides ReadOnly Property TemplatesCaption As String
            Get
                Return "Fraction Subtraction Problem Templates"
            End Get
        End Property
        Protected Overrides Function GetDefaultTemplates() As TCollection(Of WordProblemTemplate)
            Return ProblemsSubtractionUtilities.GetDefaultTemplates()
        End Function
        Protected Overrides Function GetSafetyProblemTemplate() As WordProblemTemplate
            Return ProblemsSubtractionUtilities.GetSafetyProblemTemplate()
        End Function
        ''' <summary>
        ''' NewValueSet and NewExercise must agree on the type. DirectCast throws
        ''' InvalidCastException for a value set of any other type.
        ''' </summary>
        Protected Overrides Function NewValueSet() As Object
            Return New ProblemsSubtractionValueSet
        End Function
        Protected Overrides Function NewExercise(ByVal valueSet As Object) As Exercise
            Return New ProblemsSubtractionExercise(DirectCast(valueSet, ProblemsSubtractionValueSet))
        End Function
        ''' <summary>The larger fraction is the minuend, so the difference is not negative.</summary>
        Protected Overrides Sub AdjustOperands(ByVal valueSet As Object)
            ' valueSet is late-bound, so it must expose Value1 and Value2 fractions with ToDecimal
            ' at run time. Example: Value1 1/4, Value2 2/3; 0.666… > 0.25, so they swap to Value1
            ' 2/3 and Value2 1/4, giving 5/12. Equal values are left in place.
            If valueSet.Value2.ToDecimal() > valueSet.Value1.ToDecimal() Then
                Dim larger As Fraction = valueSet.Value2
                valueSet.Value2 = valueSet.Value1
                valueSet.Value1 = larger
            End If
        End Sub
        Protected Overrides Function NewChecker() As ProblemTemplateChecker
            ' The checker gets the activity's own answer options and the same Minuend and
            ' Subtrahend objects, not clones, so it sees their current settings.
            Return New ProblemSubtractionTemplateChecker With {.CommonDenominators = CommonDenominators, .AnswersInLowestTerms = AnswersInLowestTerms,
                .AnswersAsMixedNumber = AnswersAsMixedNumber, .Minuend = Minuend, .Subtrahend = Subtrahend}
        End Function
        Protected Overrides Sub CloneOperands(ByVal copy As FractionProblemActivity)
            ' Cloning gives the copy its own operand settings, so edits to one activity do not
            ' reach the other. copy must be a ProblemsSubtraction or DirectCast throws.
            DirectCast(copy, ProblemsSubtraction).Minuend = DirectCast(Minuend.Clone, FractionsSubtraction)
            DirectCast(copy, ProblemsSubtraction).Subtrahend = DirectCast(Subtrahend.Clone, FractionsSubtraction)
        End Sub
    End Class

    ''' <summary>
    ''' Same pattern as subtraction, with two factor settings. Unlike subtraction, this class does
    ''' not reorder the two values itself.
    ''' </summary>
    Public Class ProblemsMultiplication
        Inherits FractionProblemActivity

        Public Property Factor1 As New FractionsMultiplicationFactor
        Public Property Factor2 As New FractionsMultiplicationFactor

        Public Sub New()
            ElementName = "FractionWordProblems.ProblemsMultiplication"
            Name = "Word Problems - Fractions Multiplication"
            Title.Text = Name
        End Sub

        Protected Overrides ReadOnly Property Operand1 As Object
            Get
                Return Factor1
            End Get
        End Property
        Protected Overrides ReadOnly Property Operand2 As Object
            Get
                Return Factor2
            End Get
        End Property
        Protected Overrides ReadOnly Property Operand1Caption As String
            Get
                Return "Factor 1"
            End Get
        End Property
        Protected Overrides ReadOnly Property Operand2Caption As String
            Get
                Return "Factor 2"
            End Get
        End Property
        Protected Overrides ReadOnly Property FileType As String
            Get
                Return "FractionMultiplicationProblemTemplates"
            End Get
        End Property
        Protected Overrides ReadOnly Property TemplatesCaption As String
            Get
                Return "Fraction Multiplication Problem Templates"
            End Get
        End Property
        Protected Overrides Function GetDefaultTemplates() As TCollection(Of WordProblemTemplate)
            Return ProblemsMultiplicationUtilities.GetDefaultTemplates()
        End Function
        Protected Overrides Function GetSafetyProblemTemplate() As WordProblemTemplate
            Return ProblemsMultiplicationUtilities.GetSafetyProblemTemplate()
        End Function
        Protected Overrides Function NewValueSet() As Object
            Return New ProblemsMultiplicationValueSet
        End Function
        Protected Overrides Function NewExercise(ByVal valueSet As Object) As Exercise
            Return New ProblemsMultiplicationExercise(DirectCast(valueSet, ProblemsMultiplicationValueSet))
        End Function
        Protected Overrides Function NewChecker() As ProblemTemplateChecker
            ' Factor1 and Factor2 reach the checker as the same instances the activity holds.
            Return New ProblemMultiplicationTemplateChecker With {.CommonDenominators = CommonDenominators, .AnswersInLowestTerms = AnswersInLowestTerms,
                .AnswersAsMixedNumber = AnswersAsMixedNumber, .Factor1 = Factor1, .Factor2 = Factor2}
        End Function
        Protected Overrides Sub CloneOperands(ByVal copy As FractionProblemActivity)
            ' copy must be a ProblemsMultiplication; each factor is cloned separately, so the
            ' copies share nothing.
            DirectCast(copy, ProblemsMultiplication).Factor1 = DirectCast(Factor1.Clone, FractionsMultiplicationFactor)
            DirectCast(copy, ProblemsMultiplication).Factor2 = DirectCast(Factor2.Clone, FractionsMultiplicationFactor)
        End Sub
    End Class

    ''' <summary>
    ''' Same pattern for division, with Divisor and Dividend settings of one shared type.
    ''' </summary>
    Public Class ProblemsDivision
        Inherits FractionProblemActivity

        Public Property Divisor As New FractionsDivision
        Public Property Dividend As New FractionsDivision

        Public Sub New()
            ElementName = "FractionWordProblems.ProblemsDivision"
            Name = "Word Problems - Fractions Division"
            Title.Text = Name
        End Sub

        ''' <summary>
        ''' Operand1 maps to Divisor and Operand2 to Dividend, and the captions keep that pairing.
        ''' Code that reads operands by position therefore gets the divisor first.
        ''' </summary>
        Protected Overrides ReadOnly Property Operand1 As Object
            Get
                Return Divisor
            End Get
        End Property
        Protected Overrides ReadOnly Property Operand2 As Object
            Get
                Return Dividend
            End Get
        End Property
        Protected Overrides ReadOnly Property Operand1Caption As String
            Get
                Return "Divisor"
            End Get
        End Property
        Protected Overrides ReadOnly Property Operand2Caption As String
            Get
                Return "Dividend"
            End Get
        End Property
        Protected Overrides ReadOnly Property FileType As String
            Get
                Return "FractionDivisionProblemTemplates"
            End Get
        End Property
        Protected Overrides ReadOnly Property TemplatesCaption As String
            Get
                Return "Fraction Division Problem Templates"
            End Get
        End Property
        Protected Overrides Function GetDefaultTemplates() As TCollection(Of WordProblemTemplate)
            Return ProblemsDivisionUtilities.GetDefaultTemplates()
        End Function
        Protected Overrides Function GetSafetyProblemTemplate() As WordProblemTemplate
            Return ProblemsDivisionUtilities.GetSafetyProblemTemplate()
        End Function
        Protected Overrides Function NewValueSet() As Object
            Return New ProblemsDivisionValueSet
        End Function
        ''' <summary>
        ''' The value set must be a ProblemsDivisionValueSet, the type NewValueSet returns, or
        ''' DirectCast throws.
        ''' </summary>
        Protected Overrides Function NewExercise(ByVal valueSet As Object) As Exercise
            Return New ProblemsDivisionExercise(DirectCast(valueSet, ProblemsDivisionValueSet))
        End Function
        Protected Overrides Function NewChecker() As ProblemTemplateChecker
            ' Divisor and Dividend reach the checker as the activity's own instances, not clones.
            Return New ProblemDivisionTemplateChecker With {.CommonDenominators = CommonDenominators, .AnswersInLowestTerms = AnswersInLowestTerms,
                .AnswersAsMixedNumber = AnswersAsMixedNumber, .Divisor = Divisor, .Dividend = Dividend}
        End Function
        Protected Overrides Sub CloneOperands(ByVal copy As FractionProblemActivity)
            ' copy must be a ProblemsDivision; both settings are cloned so the copy owns them.
            DirectCast(copy, ProblemsDivision).Divisor = DirectCast(Divisor.Clone, FractionsDivision)
            DirectCast(copy, ProblemsDivision).Dividend = DirectCast(Dividend.Clone, FractionsDivision)
        End Sub
    End Class
End Namespace
