' Holds the inputs and results of one subtraction word problem: three numbers, a template, names,
' object words and a number format, plus the generated problem text and solution. CreateQuestion
' turns the inputs into text through ProblemsSubtractionUtilities. WriteXml stores only the
' finished text and solution. ReadXml loads them from the element's attributes. When neither is
' present, ReadXml instead reads the construction values from the parent element's attributes and
' regenerates the text. Clone gives the exercise an independent copy.
Imports ZallaLor.MathResourceStudio7.MyMath

Namespace WordProblems
Public Class ProblemsSubtractionValueSet : Implements ICloneable

#Region "Public Members"

    'store the basic answer
    Private _itemIndex As Integer
    ''' <summary>
    ''' Set only by the ReadXml fallback, taken from the parent element's first attribute.
    ''' </summary>
    Public Property ItemIndex() As Integer
        Get
            Return _itemIndex
        End Get
        Set(ByVal value As Integer)
            _itemIndex = value
        End Set
    End Property

    ' store the problem construction code and values
    Private _value1 As Integer
    Public Property Value1() As Integer
        Get
            Return _value1
        End Get
        Set(ByVal value As Integer)
            _value1 = value
        End Set
    End Property
    Private _value2 As Integer
    Public Property Value2() As Integer
        Get
            Return _value2
        End Get
        Set(ByVal value As Integer)
            _value2 = value
        End Set
    End Property
    Private _result As Integer
    Public Property Result() As Integer
        Get
            Return _result
        End Get
        Set(ByVal value As Integer)
            _result = value
        End Set
    End Property
    Private _problemText As String = String.Empty
    Public Property ProblemText() As String
        Get
            Return _problemText
        End Get
        Set(ByVal value As String)
            _problemText = value
        End Set
    End Property
    Private _problemTemplate As String = String.Empty
    Public Property ProblemTemplate() As String
        Get
            Return _problemTemplate
        End Get
        Set(ByVal value As String)
            _problemTemplate = value
        End Set
    End Property
    Private _solution As String = String.Empty
    Public Property Solution() As String
        Get
            Return _solution
        End Get
        Set(ByVal value As String)
            _solution = value
        End Set
    End Property

    'names and objects (must be parallel)
    Private _singularObject As String = String.Empty
    Public Property SingularObject() As String
        Get
            Return _singularObject
        End Get
        Set(ByVal value As String)
            _singularObject = value
        End Set
    End Property
    Private _pluralObject As String = String.Empty
    Public Property PluralObject() As String
        Get
            Return _pluralObject
        End Get
        Set(ByVal value As String)
            _pluralObject = value
        End Set
    End Property
    Private _name1 As String = String.Empty
    Public Property Name1() As String
        Get
            Return _name1
        End Get
        Set(ByVal value As String)
            _name1 = value
        End Set
    End Property
    Private _name2 As String = String.Empty
    Public Property Name2() As String
        Get
            Return _name2
        End Get
        Set(ByVal value As String)
            _name2 = value
        End Set
    End Property
    Private _nameMale1 As String = String.Empty
    Public Property NameMale1() As String
        Get
            Return _nameMale1
        End Get
        Set(ByVal value As String)
            _nameMale1 = value
        End Set
    End Property
    Private _nameMale2 As String = String.Empty
    Public Property NameMale2() As String
        Get
            Return _nameMale2
        End Get
        Set(ByVal value As String)
            _nameMale2 = value
        End Set
    End Property
    Private _nameFemale1 As String = String.Empty
    Public Property NameFemale1() As String
        Get
            Return _nameFemale1
        End Get
        Set(ByVal value As String)
            _nameFemale1 = value
        End Set
    End Property
    Private _nameFemale2 As String = String.Empty
    Public Property NameFemale2() As String
        Get
            Return _nameFemale2
        End Get
        Set(ByVal value As String)
            _nameFemale2 = value
        End Set
    End Property

    ''' <summary>
    ''' This default stays in effect when the fallback read finds no numberFormat attribute.
    ''' </summary>
    Private _numberFormat As NumberFormatType = NumberFormatType.NumbersLessThanTenAsWords
    Public Property NumberFormat() As NumberFormatType
        Get
            Return _numberFormat
        End Get
        Set(ByVal value As NumberFormatType)
            _numberFormat = value
        End Set
    End Property

#End Region

#Region "Public Methods"

    Public Sub CreateQuestion()
        ' The solution is built before the problem text, and both come from the current property
        ' values, so every input must be set before this call or the text will reflect older
        ' values.
        Solution = ProblemsSubtractionUtilities.GetSolution(ProblemTemplate, Value1, Value2, Result)

        ProblemText = ProblemsSubtractionUtilities.GetProblemText(Value1, Value2, Result, ProblemTemplate, Name1, Name2, NameMale1, NameMale2, NameFemale1, NameFemale2, SingularObject, PluralObject, NumberFormat)
    End Sub

    Public Function WriteXml(writer As Xml.XmlWriter) As Xml.XmlWriter
        If Not writer Is Nothing Then
            ' Only the finished text and solution are written, so reading this element back takes
            ' the first branch of ReadXml and never regenerates the text.
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("problemText", ProblemText)
            writer.WriteAttributeString("solution", Solution)
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Sub ReadXml(myIterator As Xml.XPath.XPathNodeIterator)
        If Not myIterator Is Nothing Then
            ' The first attribute is handled before the loop because MoveToNextAttribute moves on
            ' from the current one; names are lower-cased on both sides, so attribute case does
            ' not matter.
            myIterator.Current.MoveToFirstAttribute()
            Select Case myIterator.Current.Name.ToLowerInvariant
                Case "problemText".ToLowerInvariant
                    ProblemText = myIterator.Current.Value
                Case "solution".ToLowerInvariant
                    Solution = myIterator.Current.Value
            End Select

            Do While myIterator.Current.MoveToNextAttribute
                Select Case myIterator.Current.Name.ToLowerInvariant
                    Case "problemText".ToLowerInvariant
                        ProblemText = myIterator.Current.Value
                    Case "solution".ToLowerInvariant
                        Solution = myIterator.Current.Value
                End Select
            Loop
        End If

        ' The fallback runs only when both strings are empty or whitespace, so a stored solution
        ' alone blocks regeneration.
        If ProblemText.Trim = String.Empty AndAlso Solution.Trim = String.Empty Then
            If Not myIterator Is Nothing Then
                ' Moves from the attributes up to the parent element and reads its first attribute
                ' as the item index, whatever that attribute is called.
                myIterator.Current.MoveToParent()
                myIterator.Current.MoveToFirstAttribute()
                ItemIndex = Utilities.IntegerStringToInvariantInteger(myIterator.Current.Value)

                ' Starts from the parent's second attribute, since the first was already used as
                ' ItemIndex.
                Do While myIterator.Current.MoveToNextAttribute
                    Select Case myIterator.Current.Name.ToLowerInvariant
                        Case "value1".ToLowerInvariant
                            ' CInt throws an InvalidCastException if the attribute text is not
                            ' numeric.
                            Me.Value1 = CInt(myIterator.Current.Value)
                        Case "value2".ToLowerInvariant
                            Me.Value2 = CInt(myIterator.Current.Value)
                        Case "result".ToLowerInvariant
                            Me.Result = CInt(myIterator.Current.Value)
                        Case "problemtemplate".ToLowerInvariant
                            Me.ProblemTemplate = myIterator.Current.Value
                        Case "singularobject".ToLowerInvariant
                            Me.SingularObject = myIterator.Current.Value
                        Case "pluralobject".ToLowerInvariant
                            Me.PluralObject = myIterator.Current.Value
                        Case "name1".ToLowerInvariant
                            Me.Name1 = myIterator.Current.Value
                        Case "name2".ToLowerInvariant
                            Me.Name2 = myIterator.Current.Value
                        Case "numberFormat".ToLowerInvariant
                            ' The format is stored as an integer and cast to the enum; CType does
                            ' not reject integers outside the defined members.
                            Me.NumberFormat = CType(CInt(myIterator.Current.Value), NumberFormatType)
                    End Select
                Loop
            End If

            ' Runs even when myIterator is Nothing, in which case it rebuilds the text from
            ' whatever values the properties already hold.
            CreateQuestion()

        End If

    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' MemberwiseClone copies every field, and all of them are Integers, Strings or an enum, so
        ' setting a property on the copy leaves the original unchanged.
        Return Me.MemberwiseClone
    End Function

#End Region

End Class
End Namespace
