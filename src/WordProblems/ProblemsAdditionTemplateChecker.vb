' Builds one sample addition word problem from the template text so the user can check it. It
' picks two names each from the mixed, male and female name collections, one object, and two
' random values within the configured ranges, fills the template, and writes the problem and its
' answer to TextBoxCheck. CheckTemplate is the entry point and only forwards TemplateText to
' PreviewTemplate, so the range and NumberFormat properties must be set before it is called to
' shape the sample.
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath

Namespace WordProblems
Public Class ProblemsAdditionTemplateChecker
    Inherits ProblemTemplateChecker

#Region " Variables "

    ''' <summary>
    ''' By default numbers are written as words and both values range from 2 to 9.
    ''' </summary>
    Private _numberFormat As NumberFormatType = NumberFormatType.AllNumbersAsWords

    Private _firstValueRangeHigh As Integer = 9
    Private _firstValueRangeLow As Integer = 2
    Private _secondValueRangeHigh As Integer = 9
    Private _secondValueRangeLow As Integer = 2

#End Region

#Region " Properties "

    Public Property NumberFormat() As NumberFormatType
        Get
            Return _numberFormat
        End Get
        Set(ByVal value As NumberFormatType)
            _numberFormat = value
        End Set
    End Property

    Public Property FirstValueRangeHigh() As Integer
        Get
            Return _firstValueRangeHigh
        End Get
        Set(ByVal Value As Integer)
            _firstValueRangeHigh = Value
        End Set
    End Property

    Public Property FirstValueRangeLow() As Integer
        Get
            Return _firstValueRangeLow
        End Get
        Set(ByVal value As Integer)
            _firstValueRangeLow = value
        End Set
    End Property

    Public Property SecondValueRangeHigh() As Integer
        Get
            Return _secondValueRangeHigh
        End Get
        Set(ByVal Value As Integer)
            _secondValueRangeHigh = Value
        End Set
    End Property

    Public Property SecondValueRangeLow() As Integer
        Get
            Return _secondValueRangeLow
        End Get
        Set(ByVal value As Integer)
            _secondValueRangeLow = value
        End Set
    End Property

#End Region

#Region " Constructor "

    Public Sub New()
        InitializeComponent()
        Me.Text = "Template Check and Preview"
    End Sub

#End Region

#Region " Public Methods "

    Public Overrides Sub CheckTemplate()
        PreviewTemplate(Me.TemplateText)
    End Sub

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' firstHigh is loaded from the low bound and firstLow from the high bound, so
    ''' Random.Next(firstHigh, firstLow + 1) below draws from low to high inclusive; the + 1 is
    ''' needed because Next excludes its upper argument. With the defaults each value falls in 2 to
    ''' 9. CheckMinValue's result replaces the lower bound before drawing.
    ''' </summary>
    Private Sub PreviewTemplate(ByVal template As String)
        Dim firstHigh As Integer = Me.FirstValueRangeLow
        Dim firstLow As Integer = Me.FirstValueRangeHigh
        Dim secondHigh As Integer = Me.SecondValueRangeLow
        Dim secondLow As Integer = Me.SecondValueRangeHigh

        firstHigh = Utilities.CheckMinValue(firstHigh, firstLow)
        secondHigh = Utilities.CheckMinValue(secondHigh, secondLow)
        ' Each name collection gets its own random index list, and elements 0 and 1 of that list
        ' pick its two names.
        Dim objects As TCollection(Of ProblemObject) = ProblemUtilities.GetActiveObjectsCollection(Me.ProblemObjects1)
        Dim names As TCollection(Of ProblemName) = ProblemUtilities.GetActiveNamesCollection(Me.ProblemNames, "mixed")
        Dim nameIndex1 As ArrayList = Utilities.GetRandomIndexArray(names.Count, 2)
        Dim maleNames As TCollection(Of ProblemName) = ProblemUtilities.GetActiveNamesCollection(Me.ProblemNames, "male")
        Dim maleNameIndex As ArrayList = Utilities.GetRandomIndexArray(maleNames.Count, 2)
        Dim femaleNames As TCollection(Of ProblemName) = ProblemUtilities.GetActiveNamesCollection(Me.ProblemNames, "female")
        Dim femaleNameIndex As ArrayList = Utilities.GetRandomIndexArray(femaleNames.Count, 2)

        ' Random.Next(objects.Count) gives an index from 0 to Count - 1, and the singular and
        ' plural forms come from that same object.
        Dim objIndex As Integer = FormWorkspace.MyRandom.Next(objects.Count)
        Dim objLetter As String = objects(objIndex).Singular
        Dim objPluralLetter As String = objects(objIndex).Plural

        Dim pName1 As String = names(nameIndex1(0)).Name
        Dim pName2 As String = names(nameIndex1(1)).Name
        Dim mPName1 As String = maleNames(maleNameIndex(0)).Name
        Dim mPName2 As String = maleNames(maleNameIndex(1)).Name
        Dim fPName1 As String = femaleNames(femaleNameIndex(0)).Name
        Dim fPName2 As String = femaleNames(femaleNameIndex(1)).Name

        Dim first As Integer = FormWorkspace.MyRandom.Next(firstHigh, firstLow + 1)
        Dim second As Integer = FormWorkspace.MyRandom.Next(secondHigh, secondLow + 1)
        ' The sum is passed as the third value so the template can refer to it; 4 and 7 give 11.
        Dim third As Integer = first + second

        Dim stringPrecursor As String = "This is a sample of how your problem will appear when the tags are replaced with data selected from the current value ranges, name collection, and object collection as set in the exercise set options:" + vbCrLf + vbCrLf
        Dim beginText As String = ProblemsAdditionUtilities.GetProblemText(first, second, third, template, pName1, pName2, mPName1, mPName2, fPName1, fPName2, objLetter, objPluralLetter, Me.NumberFormat)
        Dim fullAnswerText As String = String.Empty
        Dim answer As String = ProblemsAdditionUtilities.GetSolution(template, first, second, third)

        ' GetSolution's text decides the answer line: blank gives no answer line, a lone ? means a
        ' value the answer needs was missing, and anything else is shown after Answer:.
        Select Case answer.Trim
            Case String.Empty
                fullAnswerText = String.Empty
            Case "?"
                fullAnswerText = "Answer: Could not be calculated due to missing value(s)."
            Case Else
                fullAnswerText = "Answer: " & answer
        End Select

        ' Two line breaks separate problem and answer, so a blank answer leaves the text ending in
        ' those breaks.
        Dim fullText As String = beginText & vbCrLf & vbCrLf & fullAnswerText

        Me.TextBoxCheck.Text = fullText
    End Sub

#End Region

End Class
End Namespace
