' Builds and lays out one simple-interest word problem for a worksheet. SimpleInterestValueSet
' holds principal, rate and time, and CreateQuestion derives interest and balance from them. It
' formats all five values as text, fills the problem template and picks the answer string by
' SolveFor. SimpleInterestExercise wraps a value set: CreateStructure must run before
' RefreshStructureFormat, since every later step looks up the "problem" and "solution" labels by
' key. The value set's CreateQuestion should also run first, or those labels get empty text.
' Layout then runs CalculateDimensions or ReCalculateDimensions, then SetLocationLeft and
' SetLocationTop, and Draw paints the result.
Option Explicit On
Option Strict On

Imports System.Xml
Imports System.Xml.XPath
Imports System.Math

Namespace ConsumerMath
Public Class SimpleInterestExercise
    Inherits Items.Exercise

    ''' <summary>
    ''' Holds exactly two labels keyed "problem" and "solution", which every layout and drawing
    ''' method below looks up by key.
    ''' </summary>
    Private m_labels As New Components.XLabelCollection()
    Private m_answerLine As New Components.XLine()
    Private m_valueSet As New SimpleInterestValueSet()


    ''' <summary>
    ''' Keeps the given value set, whose ProblemText and Solution are read later by
    ''' RefreshStructureFormat and AcquireStringSolution.
    ''' </summary>
    Public Sub New(ByVal valueSet As SimpleInterestValueSet)
        m_valueSet = valueSet

    End Sub


    Public Overrides Sub CreateStructure()
        ' Clearing first lets the structure be rebuilt from scratch on a repeated call.
        m_labels.Clear()

        ' Create Controls For Question
        Dim a As New Components.XLabel
        a.Alignment = StringAlignment.Near
        m_labels.Add(a, "solution")

        a = New Components.XLabel
        a.Alignment = StringAlignment.Near
        m_labels.Add(a, "problem")

    End Sub


    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        If font Is Nothing Then
            ' With no font given, a 12-point sans-serif font is used.
            font = FontUtilities.GetFullStyleSansSerifFont(12.0F)
        End If

        Me.Color = color

        m_labels("solution").Text = m_valueSet.Solution
        m_labels("problem").Text = m_valueSet.ProblemText

        ' Text is assigned before this loop because each label's height is computed from its text
        ' and font.
        For Each l As Components.XLabel In m_labels
            l.Font = font
            l.CalculateDimensions() 'This sets the height of this label
            l.Color = color
        Next

        ' Set after the loop so the key color overrides the general color just given to the
        ' solution label.
        m_labels("solution").Color = keyColor

        m_answerLine.Color = color

    End Sub


    Public Overrides Sub CalculateDimensions()
        Me.CalculateInnerWidthHorizontal()
        Me.CalculateInnerHeightHorizontal()

    End Sub


    Public Overrides Sub ReCalculateDimensions(ByVal newWidth As Integer)
        ' The problem label takes the new width less the numbering column, e.g. 500 - 40 = 460,
        ' and its height is recomputed for that width.
        m_labels("problem").Width = newWidth - Me.ExerciseNumberingAreaWidth
        m_labels("problem").CalculateHeight()

        Me.CalculateInnerWidthHorizontal()
        Me.CalculateInnerHeightHorizontal()

    End Sub


    Private Sub CalculateInnerWidthHorizontal()
        'Hold the width value we had calculated so we can reuse it
        Dim held As Integer = m_labels("problem").Width

        ' Inner width follows the problem label, and outer width adds the numbering column back,
        ' e.g. 460 + 40 = 500.
        Me.InnerWidth = held
        Me.OuterWidth = held + Me.ExerciseNumberingAreaWidth

    End Sub


    Private Sub CalculateInnerHeightHorizontal()
        ' Height counts the solution label even though Draw shows it only with the key, so the
        ' layout does not shift between key and non-key output. Example: 40 + 10 + 20, plus a
        ' 2-pixel answer line, gives 72.
        Me.InnerHeight = m_labels("problem").Height
        Me.InnerHeight += 10 'Space between the two
        Me.InnerHeight += m_labels("solution").Height

        If m_answerLine.Visible Then
            'Give room for Answer Line
            Me.InnerHeight += m_answerLine.Width
        End If
    End Sub


    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return m_labels("solution").Width

    End Function


    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        ' Both labels are indented past the numbering column. With left 100, numbering width 40
        ' and column 300, the answer line runs from X1 = 140 to X2 = 400.
        Dim indentLeft As Integer = left + Me.ExerciseNumberingAreaWidth
        m_labels("problem").Left = indentLeft
        m_labels("solution").Left = indentLeft

        m_answerLine.X1 = m_labels("solution").Left
        m_answerLine.X2 = m_labels("solution").Left + columnWidth - Me.ExerciseNumberingAreaWidth

    End Sub


    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        m_labels("problem").Top = top
        ' Uses the same 10-pixel gap that CalculateInnerHeightHorizontal adds, so the two must
        ' change together.
        m_labels("solution").Top = top + m_labels("problem").Height + 10


        ' Y1 and Y2 are equal, so the answer line is horizontal along the bottom edge of the
        ' solution label.
        m_answerLine.Y1 = m_labels("solution").Top + m_labels("solution").Height
        m_answerLine.Y2 = m_labels("solution").Top + m_labels("solution").Height

    End Sub


    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        m_labels("solution").Color = keyColor

    End Sub


    ''' <summary>
    ''' No editor exists for this exercise type, so it reports that to the user and returns False.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Utilities.ShowNoEditorMessage()
        Return False

    End Function


    Public Overrides Function AcquireStringSolution() As String
        Return m_valueSet.Solution

    End Function

    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
        m_answerLine.Visible = answerLineOptions.MyAnswerLineVisibility
        m_answerLine.Color = answerLineOptions.MyAnswerLineColor
        m_answerLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
        m_answerLine.Width = answerLineOptions.MyAnswerLineWidth

    End Sub


    ''' <summary>
    ''' Shifts every label and both line ends by the same amount, so relative positions are kept.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each l As Components.XLabel In m_labels
            l.Left += leftAdjustment
        Next

        m_answerLine.X1 += leftAdjustment
        m_answerLine.X2 += leftAdjustment

    End Sub


    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        For Each l As Components.XLabel In m_labels
            l.Top += topAdjustment
        Next

        m_answerLine.Y1 += topAdjustment
        m_answerLine.Y2 += topAdjustment

    End Sub


    ''' <summary>Clone object</summary>
    Public Overrides Function Clone() As Object
        ' MemberwiseClone would share the value set, labels, answer line and numbering label with
        ' the original, so each is replaced by its own clone.
        Dim aType As SimpleInterestExercise = DirectCast(Me.MemberwiseClone(), SimpleInterestExercise)

        aType.m_valueSet = DirectCast(m_valueSet.Clone, SimpleInterestValueSet)
        aType.m_labels = DirectCast(m_labels.Clone(), Components.XLabelCollection)
        aType.m_answerLine = DirectCast(m_answerLine.Clone(), Components.XLine)
        aType.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone(), Components.XLabel)

        Return aType
    End Function


    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        ' The solution label is painted only when drawKey is set. The answer line is painted
        ' whenever it is visible, with or without the key.
        For Each l As Components.XLabel In m_labels
            If l.Key = "solution" Then
                If drawKey Then
                    l.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Else
                l.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If

        Next

        If m_answerLine.Visible Then
            m_answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
        End If

    End Sub


    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        Return Nothing
    End Function

End Class


Public Class SimpleInterestValueSet
    Implements ICloneable

    Private _itemIndex As Integer
    ''' <summary>
    ''' Selects the answer in CreateQuestion: 0 interest, 1 principal, 2 time, 3 rate, 4 balance.
    ''' Any other value leaves Solution unchanged.
    ''' </summary>
    Private _solveFor As Integer
    Private _problemTemplate As String = String.Empty
    Private _problemText As String = String.Empty
    ''' <summary>
    ''' Time is in years. Its wording goes through CInt, which rounds to the nearest whole number.
    ''' </summary>
    Private _time As Decimal
    Private _principal As Decimal
    Private _principalShowCents As Boolean
    ''' <summary>
    ''' Rate is a percentage, so 5 means 5 percent.
    ''' </summary>
    Private _rate As Decimal
    Private _interest As Decimal
    Private _balance As Decimal
    Private _solution As String = String.Empty


    Public Property ItemIndex() As Integer
        Get
            Return _itemIndex
        End Get
        Set(ByVal value As Integer)
            _itemIndex = value
        End Set
    End Property
    Public Property SolveFor() As Integer
        Get
            Return _solveFor
        End Get
        Set(ByVal value As Integer)
            _solveFor = value
        End Set
    End Property
    Public Property ProblemTemplate() As String
        Get
            Return _problemTemplate
        End Get
        Set(ByVal value As String)
            _problemTemplate = value
        End Set
    End Property
    Public Property ProblemText() As String
        Get
            Return _problemText
        End Get
        Set(ByVal value As String)
            _problemText = value
        End Set
    End Property
    Public Property Time() As Decimal
        Get
            Return _time
        End Get
        Set(ByVal value As Decimal)
            _time = value
        End Set
    End Property
    Public Property Principal() As Decimal
        Get
            Return _principal
        End Get
        Set(ByVal value As Decimal)
            _principal = value
        End Set
    End Property
    Public Property PrincipalShowCents() As Boolean
        Get
            Return _principalShowCents
        End Get
        Set(ByVal value As Boolean)
            _principalShowCents = value
        End Set
    End Property
    Public Property Rate() As Decimal
        Get
            Return _rate
        End Get
        Set(ByVal value As Decimal)
            _rate = value
        End Set
    End Property
    Public Property Interest() As Decimal
        Get
            Return _interest
        End Get
        Set(ByVal value As Decimal)
            _interest = value
        End Set
    End Property
    Public Property Balance() As Decimal
        Get
            Return _balance
        End Get
        Set(ByVal value As Decimal)
            _balance = value
        End Set
    End Property
    Public Property Solution() As String
        Get
            Return _solution
        End Get
        Set(ByVal value As String)
            _solution = value
        End Set
    End Property


    Public Sub CreateQuestion()
        Dim strInterest As String = String.Empty
        Dim strPrincipal As String = String.Empty
        Dim strRate As String = String.Empty
        Dim strTime As String = String.Empty
        Dim strBalance As String = String.Empty

        'Calculate Interest
        Me.Interest = CDec(Me.Principal * (Me.Rate * 0.01) * Me.Time)
        ' Rate * 0.01 is a Double, so the interest is computed in Double and converted back by
        ' CDec. Example: 1000 at 5 for 3 years gives 1000 * 0.05 * 3 = 150 interest and a balance
        ' of 1150.
        Me.Balance = (Me.Principal + Me.Interest)
        ' Only the principal may drop its cents; interest and balance always show two decimals.
        ' FormatCurrency follows the current culture.
        If Me.PrincipalShowCents Then
            strPrincipal = FormatCurrency(Me.Principal, 2)
        Else
            strPrincipal = FormatCurrency(Me.Principal, 0)
        End If

        strTime = StringUtilities.SmallNumToWord(CInt(Me.Time)) + " " + StringUtilities.TimePluralityYears(CInt(Me.Time))
        ' CStr keeps the Decimal's scale, so 5D gives "5%" and 5.50D gives "5.50%".
        strRate = CStr(Me.Rate) + "%"
        strInterest = FormatCurrency(Me.Interest, 2)
        strBalance = FormatCurrency(Me.Balance, 2)

        ' The template receives the already formatted strings, so the problem text and the
        ' solution use identical wording.
        Me.ProblemText = SimpleInterestUtilities.GetProblemText(strPrincipal, strRate, strTime, strInterest, strBalance, Me.ProblemTemplate)

        Select Case Me.SolveFor
            Case 0  'Interest
                Me.Solution = strInterest
            Case 1  'Principal
                Me.Solution = strPrincipal
            Case 2  'Time
                Me.Solution = strTime
            Case 3  'Rate
                Me.Solution = strRate
            Case 4  'Balance
                Me.Solution = strBalance
        End Select
    End Sub

    ''' <summary>
    ''' Only the display text and solution are written, not the numeric inputs, so reading this
    ''' element back restores the text alone. A null writer is passed back with nothing written.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
        If Not writer Is Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("problemText", Me.ProblemText)
            writer.WriteAttributeString("solution", Me.Solution)
            writer.WriteEndElement()
        End If

        Return writer
    End Function
    ''' <summary>
    ''' Reads the attributes of the current node, with names matched case-insensitively. "itemText"
    ''' is taken as another name for the problem text, and unknown attributes are ignored.
    ''' </summary>
    Public Sub ReadXml(ByVal myIterator As XPathNodeIterator)

        If Not myIterator Is Nothing Then
            ' The first attribute is handled before the loop because MoveToNextAttribute only
            ' steps past the current one. The iterator's current navigator is left on an attribute
            ' afterwards.
            myIterator.Current.MoveToFirstAttribute()
            Select Case myIterator.Current.Name.ToLowerInvariant
                Case "itemText".ToLowerInvariant, "problemText".ToLowerInvariant
                    Me.ProblemText = myIterator.Current.Value
                Case "solution".ToLowerInvariant
                    Me.Solution = myIterator.Current.Value
            End Select

            While myIterator.Current.MoveToNextAttribute
                Select Case myIterator.Current.Name.ToLowerInvariant
                    Case "itemText".ToLowerInvariant, "problemText".ToLowerInvariant
                        Me.ProblemText = myIterator.Current.Value
                    Case "solution".ToLowerInvariant
                        Me.Solution = myIterator.Current.Value
                End Select
            End While

        End If
    End Sub

    ''' <summary>
    ''' A shallow copy gives an independent object here, since every field is a value type or an
    ''' immutable string.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim aType As SimpleInterestValueSet = DirectCast(Me.MemberwiseClone(), SimpleInterestValueSet)

        Return aType
    End Function


End Class
End Namespace
