' Holds one fraction addition word problem: two operand fractions, their sum, and the template,
' names and object words used to phrase it. CalculateSolution adds the operands and shapes the sum
' into Result. CreateQuestion then passes Result, the operands and the wording fields to
' ProblemsAdditionUtilities to build Solution and ProblemText, so it must run after
' CalculateSolution. WriteXml and ReadXml persist only ProblemText and Solution, so operands,
' names and Result are not restored from XML.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.Fractions
Imports ZallaLor.MathResourceStudio7.WordProblems

Namespace FractionWordProblems
Public Class ProblemsAdditionValueSet
    Implements System.ICloneable

    Private _itemIndex As Integer
    ''' <summary>
    ''' The two operands; Result is set from their sum by CalculateSolution.
    ''' </summary>
    Private _value1 As Fraction
    Private _value2 As Fraction
    Private _result As Fraction
    ''' <summary>
    ''' String fields start empty rather than Nothing, so CreateQuestion and WriteXml get empty text
    ''' for anything never assigned.
    ''' </summary>
    Private _problemText As String = String.Empty
    Private _problemTemplate As String = String.Empty
    Private _solution As String = String.Empty
    Private _singularObject As String = String.Empty
    Private _pluralObject As String = String.Empty
    Private _name1 As String = String.Empty
    Private _name2 As String = String.Empty
    Private _nameMale1 As String = String.Empty
    Private _nameMale2 As String = String.Empty
    Private _nameFemale1 As String = String.Empty
    Private _nameFemale2 As String = String.Empty
    ''' <summary>
    ''' Only stored and exposed here; none of this class's methods read it.
    ''' </summary>
    Private _numberFormat As NumberFormatType = NumberFormatType.NumbersLessThanTenAsWords

    Public Property ItemIndex() As Integer
        Get
            Return Me._itemIndex
        End Get
        Set(ByVal value As Integer)
            Me._itemIndex = value
        End Set
    End Property

    Public Property Value1() As Fraction
        Get
            Return Me._value1
        End Get
        Set(ByVal value As Fraction)
            Me._value1 = value
        End Set
    End Property

    Public Property Value2() As Fraction
        Get
            Return Me._value2
        End Get
        Set(ByVal value As Fraction)
            Me._value2 = value
        End Set
    End Property

    Public Property Result() As Fraction
        Get
            Return Me._result
        End Get
        Set(ByVal value As Fraction)
            Me._result = value
        End Set
    End Property

    Public Property ProblemText() As String
        Get
            Return Me._problemText
        End Get
        Set(ByVal value As String)
            Me._problemText = value
        End Set
    End Property

    Public Property ProblemTemplate() As String
        Get
            Return Me._problemTemplate
        End Get
        Set(ByVal value As String)
            Me._problemTemplate = value
        End Set
    End Property

    Public Property Solution() As String
        Get
            Return Me._solution
        End Get
        Set(ByVal value As String)
            Me._solution = value
        End Set
    End Property

    Public Property SingularObject() As String
        Get
            Return Me._singularObject
        End Get
        Set(ByVal value As String)
            Me._singularObject = value
        End Set
    End Property

    Public Property PluralObject() As String
        Get
            Return Me._pluralObject
        End Get
        Set(ByVal value As String)
            Me._pluralObject = value
        End Set
    End Property

    Public Property Name1() As String
        Get
            Return Me._name1
        End Get
        Set(ByVal value As String)
            Me._name1 = value
        End Set
    End Property

    Public Property Name2() As String
        Get
            Return Me._name2
        End Get
        Set(ByVal value As String)
            Me._name2 = value
        End Set
    End Property

    Public Property NameMale1() As String
        Get
            Return Me._nameMale1
        End Get
        Set(ByVal value As String)
            Me._nameMale1 = value
        End Set
    End Property

    Public Property NameMale2() As String
        Get
            Return Me._nameMale2
        End Get
        Set(ByVal value As String)
            Me._nameMale2 = value
        End Set
    End Property

    Public Property NameFemale1() As String
        Get
            Return Me._nameFemale1
        End Get
        Set(ByVal value As String)
            Me._nameFemale1 = value
        End Set
    End Property

    Public Property NameFemale2() As String
        Get
            Return Me._nameFemale2
        End Get
        Set(ByVal value As String)
            Me._nameFemale2 = value
        End Set
    End Property

    Public Property NumberFormat() As NumberFormatType
        Get
            Return Me._numberFormat
        End Get
        Set(ByVal value As NumberFormatType)
            Me._numberFormat = value
        End Set
    End Property

    ''' <summary>
    ''' Always stores a new Result, even if Result was already set.
    ''' </summary>
    Public Sub CalculateSolution(ByVal answerInLowestTerms As Boolean, ByVal answerAsMixedNumber As Boolean)
        Dim newResult As Fraction = Value1 + Value2
        ' Reduction is optional; without it the sum keeps whatever terms the Fraction addition
        ' produced.
        If answerInLowestTerms Then newResult.ToLowestTerms()
        If answerAsMixedNumber Then
            newResult.ToMixedNumber()
        Else
            ' When mixed form is not requested, only whole results with denominator 1 or equal
            ' numerator and denominator go to mixed form. For example, 3/3 or 5/1 take this
            ' branch. An unreduced whole value such as 6/3 has numerator 6 not equal to 3, so it
            ' is made improper.
            If newResult.Denominator = 1 OrElse newResult.Numerator = newResult.Denominator Then
                newResult.ToMixedNumber()
            Else
                newResult.ToImproperFraction()
            End If
        End If
        ' Result gets a clone of the working value rather than the working value itself.
        Result = newResult.Clone()
    End Sub

    ''' <summary>
    ''' Uses the current Result, so call CalculateSolution first or the text is built from a stale
    ''' or unset sum.
    ''' </summary>
    Public Sub CreateQuestion()
        Solution = ProblemsAdditionUtilities.GetSolution(ProblemTemplate, Value1, Value2, Result, True)
        ProblemText = ProblemsAdditionUtilities.GetProblemText(Value1, Value2, Result, ProblemTemplate, Name1, Name2, NameMale1, NameMale2, NameFemale1, NameFemale2, SingularObject, PluralObject, True)
    End Sub

    ''' <summary>
    ''' Writes one empty valueSet element with two attributes and returns the same writer for
    ''' chaining. A Nothing writer writes nothing and returns Nothing.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("problemText", ProblemText)
            writer.WriteAttributeString("solution", Solution)
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Reads attributes of the iterator's current node. Names are compared in lower case, so
    ''' problemText and ProblemText both match, and unrecognised attributes are ignored.
    ''' </summary>
    Public Sub ReadXml(ByVal myIterator As XPathNodeIterator)
        If myIterator IsNot Nothing Then
            ' The first attribute is handled apart because MoveToFirstAttribute positions the
            ' navigator. The loop below only visits the attributes after it.
            myIterator.Current.MoveToFirstAttribute()
            Dim att As String = myIterator.Current.Name.ToLowerInvariant()
            Select Case att
                Case "problemText".ToLowerInvariant()
                    ProblemText = myIterator.Current.Value
                Case "solution".ToLowerInvariant()
                    Solution = myIterator.Current.Value
            End Select
            ' Ends when MoveToNextAttribute finds no more attributes. The navigator is left on an
            ' attribute, not moved back to the element.
            Do While myIterator.Current.MoveToNextAttribute()
                att = myIterator.Current.Name.ToLowerInvariant()
                Select Case att
                    Case "problemText".ToLowerInvariant()
                        ProblemText = myIterator.Current.Value
                    Case "solution".ToLowerInvariant()
                        Solution = myIterator.Current.Value
                End Select
            Loop
        End If
    End Sub

    ''' <summary>
    ''' MemberwiseClone copies field values, so any reference-typed fields in the clone refer to the
    ''' same objects as the source.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function

End Class
End Namespace
