' Lays out, draws, edits, clones and serializes a worksheet exercise showing two fractions, an
' operator sign, an equals sign and a solution fraction above an answer line.
' MixedOperationsExercise owns three fraction displays, two labels keyed "operand" and "equals",
' and one line keyed "answerLine". Its layout steps depend on each other in order: CreateStructure
' builds the keyed items, RefreshStructureFormat sets text and fonts, CalculateDimensions
' measures, and SetLocationLeft and SetLocationTop place the items from those sizes.
' MixedOperationsValueSet stores the operands, the operation name and the solution, computes the
' solution and reads and writes them as XML.
Imports System.Xml

Namespace Fractions
Public Class MixedOperationsExercise : Inherits Items.Exercise
    'Labels
    Private _labels As New Components.XLabelCollection
    'Lines
    Private _lines As New Components.XLineCollection

    ''' <summary>
    ''' The mixed operations exercise derived from Exercise
    ''' </summary>
    Public Sub New(valueSet As MixedOperationsValueSet)
        ' The value set is stored before the displays are filled, so later edits and redraws read
        ' the same instance that was shown.
        Me.ValueSet = valueSet
        UpdateValues(valueSet)
    End Sub
    ''' <summary>
    ''' Updates the numeric displays
    ''' </summary>
    Public Sub UpdateValues(valueSet As MixedOperationsValueSet)
        ' A null set is rejected up front, because each of the following lines reads properties
        ' from it.
        If valueSet Is Nothing Then Throw New ArgumentNullException("valueSet")
        ' Each display takes numerator, denominator and whole part in that order, copied from the
        ' matching fraction of the set.
        Fraction1Display.SetValues(valueSet.Fraction1.Numerator,
                               valueSet.Fraction1.Denominator,
                               valueSet.Fraction1.CardinalNumber)
        Fraction2Display.SetValues(valueSet.Fraction2.Numerator,
                               valueSet.Fraction2.Denominator,
                               valueSet.Fraction2.CardinalNumber)
        SolutionDisplay.SetValues(valueSet.Solution.Numerator,
                               valueSet.Solution.Denominator,
                               valueSet.Solution.CardinalNumber)
    End Sub


    ''' <summary>
    ''' Left operand display. Its height alone sets InnerHeight and is the reference for vertically
    ''' centring the labels.
    ''' </summary>
    Private Fraction1Display As New Components.XFractionLabel

    Private Fraction2Display As New Components.XFractionLabel

    ''' <summary>
    ''' Solution display. It is drawn only when the key is drawn, and it is the only item recoloured
    ''' by ApplyKeyColorChange.
    ''' </summary>
    Private SolutionDisplay As New Components.XFractionLabel

    Private _valueSet As New MixedOperationsValueSet
    Friend Property ValueSet() As MixedOperationsValueSet
        Get
            Return _valueSet
        End Get
        Set(value As MixedOperationsValueSet)
            _valueSet = value
        End Set
    End Property

    ''' <summary>
    ''' Creates the structure of the exercise
    ''' </summary>
    Public Overrides Sub CreateStructure()
        ' Both collections are emptied first, so repeated calls rebuild exactly two labels and one
        ' line rather than adding duplicates.
        _lines.Clear()
        _labels.Clear()

        ' The keys "operand", "equals" and "answerLine" are the names every later method uses to
        ' look these items up, so they must match exactly.
        Dim cvLabel As New Components.XLabel()
        _labels.Add(cvLabel, "operand")
        cvLabel = New Components.XLabel()
        _labels.Add(cvLabel, "equals")

        Dim nLine As New Components.XLine()
        _lines.Add(nLine, "answerLine")
    End Sub


    ''' <summary>
    ''' Refreshes the structure so that text is properly formatted and corresponds to current format choices.
    ''' </summary>
    Public Sub RefreshStructureFormat(font As Font,
                                      reducedFont As Font,
                                      color As Color,
                                      keyColor As Color)
        Fraction1Display.Update(font, reducedFont, color, keyColor)
        Fraction2Display.Update(font, reducedFont, color, keyColor)
        ' The solution gets keyColor for both colour arguments, so the whole answer shows in the
        ' key colour, while the operands use color for the first.
        SolutionDisplay.Update(font, reducedFont, keyColor, keyColor)

        ' Only these four operation names set the operator symbol. Any other string leaves the
        ' operand label text as it was before.
        Select Case ValueSet.Operation
            Case "addition" : _labels("operand").Text = My.Resources.SymbolAddition
            Case "subtraction" : _labels("operand").Text = My.Resources.SymbolSubtraction
            Case "multiplication" : _labels("operand").Text = My.Resources.SymbolMultiplication
            Case "division" : _labels("operand").Text = MyMath.Utilities.GetHorizontalDivisionFormat()
        End Select
        _labels("operand").Font = font
        _labels("operand").Alignment = StringAlignment.Center
        _labels("operand").Color = color

        _labels("equals").Text = My.Resources.SymbolEquivalent
        _labels("equals").Font = font
        _labels("equals").Alignment = StringAlignment.Center
        _labels("equals").Color = color

        ' Every line takes the text colour here. SetAnswerLineOptions can later override the
        ' answer line's colour, visibility, dash style and width.
        For Each nLine In _lines
            nLine.Color = color
        Next
    End Sub
    ''' <summary>
    ''' Calculates the dimensions of the items
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        'fraction1display and fraction2display
        Fraction1Display.CalculateDimensions()
        Fraction2Display.CalculateDimensions()
        ' All parts are measured before the width and height sums below, because those sums read
        ' the measured Width and Height values.
        SolutionDisplay.CalculateDimensions()
        'labels
        Dim nLabel As Components.XLabel
        For Each nLabel In _labels
            nLabel.CalculateDimensions()
        Next

        'calculate height and width
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' Sums the row from left to right. For example, a 2-pixel margin, a 30-wide fraction, a
    ''' 2-pixel gap, a 10-wide operand, another 2-pixel gap, a 30-wide second fraction, a 10-wide
    ''' equals sign and a 30-wide solution give 2+30+2+10+2+30+10+30 = 116. SetLocationLeft adds the
    ''' same steps, so changes to spacing must be made in both places.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim iWidth As Integer
        iWidth += 2
        iWidth += Fraction1Display.Width
        iWidth += 2
        iWidth += _labels("operand").Width
        iWidth += 2
        iWidth += Fraction2Display.Width
        iWidth += _labels("equals").Width
        iWidth += SolutionDisplay.Width
        Me.InnerWidth = iWidth
        ' The outer width adds the numbering area, which sits to the left of the row.
        Me.OuterWidth = iWidth + Me.ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Height is taken only from the first fraction display, so all three fractions are assumed to
    ''' be laid out at the same height.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        Me.InnerHeight = Fraction1Display.Height
    End Sub


    ''' <summary>
    ''' Sets the left position of the items
    ''' </summary>
    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        ' Walks the same sequence as CalculateInnerWidthHorizontal, starting after the numbering
        ' area, and gives each item the running position before adding its width.
        Dim iLeft As Integer = left
        iLeft += ExerciseNumberingAreaWidth
        iLeft += 2
        Fraction1Display.SetHorizontalLeft(iLeft)
        iLeft += Fraction1Display.Width + 2
        _labels("operand").Left = iLeft
        iLeft += _labels("operand").Width + 2
        Fraction2Display.SetHorizontalLeft(iLeft)
        iLeft += Fraction2Display.Width
        _labels("equals").Left = iLeft
        iLeft += _labels("equals").Width
        SolutionDisplay.SetHorizontalLeft(iLeft)

        ' The answer line starts where the solution starts and extends to the right edge of the
        ' column, left + columnWidth.
        _lines("answerLine").X1 = iLeft
        _lines("answerLine").X2 = left + columnWidth
    End Sub
    ''' <summary>
    ''' Sets the top position of the items
    ''' </summary>
    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)

        Fraction1Display.SetLocationTop(top)
        Fraction2Display.SetLocationTop(top)
        SolutionDisplay.SetLocationTop(top)

        ' Centres the labels on the first fraction using integer halves. For example, with a
        ' 40-high fraction and a 16-high label, the labels sit at top + 20 - 8 = top + 12.
        Dim iTop As Integer = top + Fraction1Display.Height \ 2 - _labels("equals").Height \ 2
        _labels("equals").Top = iTop
        _labels("operand").Top = iTop

        ' Both ends share one Y, which keeps the line horizontal along the bottom edge of the
        ' solution display.
        _lines("answerLine").Y1 = SolutionDisplay.Top + SolutionDisplay.Height
        _lines("answerLine").Y2 = SolutionDisplay.Top + SolutionDisplay.Height
    End Sub

    ''' <summary>
    ''' Shifts every part by the same offset without re-running layout, so the relative positions
    ''' set by SetLocationLeft are preserved.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        Fraction1Display.AdjustLocationLeft(leftAdjustment)
        Fraction2Display.AdjustLocationLeft(leftAdjustment)
        SolutionDisplay.AdjustLocationLeft(leftAdjustment)

        For Each label In _labels
            label.Left += leftAdjustment
        Next
        For Each line In _lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next
    End Sub

    ''' <summary>
    ''' Vertical counterpart of AdjustLocationLeft. Both line ends move together, so the answer line
    ''' stays horizontal.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        Fraction1Display.AdjustLocationTop(topAdjustment)
        Fraction2Display.AdjustLocationTop(topAdjustment)
        SolutionDisplay.AdjustLocationTop(topAdjustment)

        For Each label In _labels
            label.Top += topAdjustment
        Next
        For Each line In _lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
    End Sub
    ''' <summary>
    ''' Applies answer line settings.
    ''' </summary>
    Public Overrides Sub SetAnswerLineOptions(answerLineOptions As Properties.Common.AnswerLineProperties)
        ' These settings overwrite the colour RefreshStructureFormat gave the answer line, so a
        ' later refresh resets that colour.
        _lines("answerLine").Visible = answerLineOptions.MyAnswerLineVisibility
        _lines("answerLine").Color = answerLineOptions.MyAnswerLineColor
        _lines("answerLine").DashStyle = answerLineOptions.MyAnswerLineDashStyle
        _lines("answerLine").Width = answerLineOptions.MyAnswerLineWidth
    End Sub

    ''' <param name="keyColor">The new color for the key text.</param>
    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        ' Only the solution is recoloured. The operands and labels keep the text colour.
        SolutionDisplay.SetColor(keyColor)
    End Sub

    ''' <summary>
    ''' Draws the item
    ''' </summary>
    Public Overrides Sub Draw(graphics As Graphics,
                                  offsetLeft As Integer,
                                  offsetTop As Integer,
                                  zoom As Single,
                                  myStringFormat As StringFormat,
                                  drawKey As Boolean,
                                  toPrinter As Boolean)

        'draw exerise number
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        'draw fractions
        Fraction1Display.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Fraction2Display.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        'draw solutions if key
        If drawKey = True Then
            ' Without the key, the solution space stays blank while the answer line is still drawn
            ' beneath it.
            SolutionDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        End If

        'draw labels
        _labels("operand").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        _labels("equals").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        'draw lines
        Dim nLine As Components.XLine
        ' Lines are drawn with the offsets and zoom only. Their visibility and style come from the
        ' line objects themselves.
        For Each nLine In _lines
            nLine.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
    End Sub

    ''' <summary>
    ''' Acquires the solution in string format.
    ''' </summary>
    Public Overrides Function AcquireStringSolution() As String
        ' Delegates to the value set, which returns the solution fraction's own string form.
        Return Me.ValueSet.AcquireFormattedSolution
    End Function

    ''' <summary>
    ''' Allows the user to edit the item
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        'show editor
        Using nEditor As New MixedOperationsEditor
        ' The dialog's group box shows the exercise number, so the user can see which exercise is
        ' being edited.
        nEditor.GroupBox1.Text = Me.ExerciseNumber.Text
        ' Only the two operands are passed to the editor. The operation is not edited here and
        ' keeps its current value.
        nEditor.Setup(Me.ValueSet.Fraction1, Me.ValueSet.Fraction2)
        Dim iResult As DialogResult = nEditor.ShowDialog()

        ' Values change only on OK. On any other result the exercise is untouched and False is
        ' returned.
        If iResult = DialogResult.OK Then
            'identify other numbers
            ValueSet.Fraction1 = nEditor.AcquireFraction1()
            ValueSet.Fraction2 = nEditor.AcquireFraction2()

            ' calculate the solution of the operation
            ValueSet.CalculateSolution()

            'update displayed values
            UpdateValues(ValueSet)

            ' Returning True tells the caller the values changed. The layout may need
            ' recalculating because display widths can differ.
            Return True
        End If
        End Using
        Return False
    End Function

    ''' <summary>
    ''' Clones the item.
    ''' </summary>
    Public Overrides Function Clone() As Object

        'produces a thorough copy the object.
        Dim myClone As MixedOperationsExercise = MyBase.MemberwiseClone

        ' MemberwiseClone copies references. The value set, displays, labels, lines and number are
        ' replaced with clones, so moving or editing the copy leaves the original in place.
        myClone._valueSet = DirectCast(_valueSet.Clone, MixedOperationsValueSet)
        myClone.Fraction1Display = Fraction1Display.Clone
        myClone.Fraction2Display = Fraction2Display.Clone
        myClone.SolutionDisplay = SolutionDisplay.Clone

        ' Labels and lines are replaced with cloned collections, so moving the copy does not shift
        ' items that the original still draws.
        myClone._labels = _labels.Clone
        myClone._lines = _lines.Clone
        myClone.ExerciseNumber = Me.ExerciseNumber.Clone

        Return myClone

    End Function

    Public Overrides Function WriteXml(writer As XmlWriter) As XmlWriter
        Return Nothing
    End Function
End Class

''' <summary>
''' Holds the numbers for one exercise. The operation string selects which arithmetic
''' CalculateSolution applies.
''' </summary>
Public Class MixedOperationsValueSet : Implements ICloneable
    ''' <summary>
    ''' Public storage container for the value used in the Mixed Operations Exercise
    ''' </summary>

    Public Sub New()

    End Sub
    Private _fraction1 As Fraction
    Public Property Fraction1() As Fraction
        Get
            Return _fraction1
        End Get
        Set(ByVal value As Fraction)
            _fraction1 = value
        End Set
    End Property


    Private _fraction2 As Fraction
    Public Property Fraction2() As Fraction
        Get
            Return _fraction2
        End Get
        Set(ByVal value As Fraction)
            _fraction2 = value
        End Set
    End Property


    Private _solution As Fraction
    Public Property Solution() As Fraction
        Get
            Return _solution
        End Get
        Set(value As Fraction)
            _solution = value
        End Set
    End Property

    ''' <summary>
    ''' Expected values are "addition", "subtraction", "multiplication" and "division", the same
    ''' names the exercise uses to pick its symbol.
    ''' </summary>
    Dim _operation As String
    Public Property Operation() As String
        Get
            Return _operation
        End Get
        Set(value As String)
            _operation = value
        End Set
    End Property

    ''' <summary>
    ''' Applies the Fraction type's operator for the stored operation, normalizes the result and
    ''' replaces Solution with it. Operands and operation are left unchanged.
    ''' </summary>
    Public Sub CalculateSolution()
        Dim fracNew As Fraction = Nothing
        Select Case Me.Operation
            Case "addition"
                fracNew = Me.Fraction1 + Me.Fraction2
                fracNew.Normalize(True)
            Case "subtraction"
                fracNew = Me.Fraction1 - Me.Fraction2
                fracNew.Normalize(True)
            Case "multiplication"
                fracNew = Me.Fraction1 * Me.Fraction2
                fracNew.Normalize(True)
            Case "division"
                fracNew = Me.Fraction1 / Me.Fraction2
                fracNew.Normalize(True)
        End Select

        'apply new settings to solution.
        Solution = fracNew
    End Sub

    Public Function AcquireFormattedSolution() As String
        Return Solution.ToString
    End Function

    ''' <summary>
    ''' Writes one valueSet element with the operation as its attribute and three child fractions in
    ''' the order first operand, second operand, solution. ReadXml depends on that order.
    ''' </summary>
    Public Function WriteXml(writer As XmlWriter) As XmlWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")

            writer.WriteAttributeString("operation", Me.Operation)

            ' Each fraction writes itself and returns the writer, which is reassigned so the
            ' following writes continue on it.
            writer = Me.Fraction1.WriteXml(writer)
            writer = Me.Fraction2.WriteXml(writer)
            writer = Me.Solution.WriteXml(writer)

            writer.WriteEndElement()
        End If

        Return writer
    End Function

    ''' <summary>
    ''' The iterator must be positioned on the valueSet element. Its first attribute is read as the
    ''' operation, then the navigator returns to the element.
    ''' </summary>
    Public Sub ReadXml(iterator As Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            iterator.Current.MoveToFirstAttribute()
            Me.Operation = iterator.Current.Value
            iterator.Current.MoveToParent()

            ' Child elements are read by position, advancing once before each fraction, to match
            ' the order WriteXml produced.
            Dim rootNodeIterator As XPath.XPathNodeIterator = iterator.Current.SelectChildren(XPath.XPathNodeType.Element)
            rootNodeIterator.MoveNext()

            'get fraction1
            Me.Fraction1 = ReadFraction(rootNodeIterator)

            'get fraction 2
            rootNodeIterator.MoveNext()
            Me.Fraction2 = ReadFraction(rootNodeIterator)

            'get answer
            rootNodeIterator.MoveNext()
            Me.Solution = ReadFraction(rootNodeIterator)
        End If
    End Sub

    ''' <summary>
    ''' Reads three attributes by position as whole part, numerator and denominator, then returns to
    ''' the element. This relies on the fraction's attributes being stored in that order.
    ''' </summary>
    Private Shared Function ReadFraction(iterator As Xml.XPath.XPathNodeIterator) As Fraction
        iterator.Current.MoveToFirstAttribute()
        Dim dblCardinalNumber As Integer = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute()
        Dim dblNumerator As Integer = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute()
        Dim dblDenominator As Integer = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        iterator.Current.MoveToParent()

        ' The constructor takes numerator, denominator and whole part, which is a different order
        ' from the one in which the attributes were read.
        Dim fracAnswer As New Fraction(dblNumerator, dblDenominator, dblCardinalNumber)
        Return fracAnswer
    End Function

    ''' <summary>
    ''' MemberwiseClone shares the Operation string, which cannot be changed in place because .NET
    ''' strings are immutable. The three fractions are cloned so edits to the copy do not reach the
    ''' original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone

        'produces a thorough clone of the object
        Dim myClone As MixedOperationsValueSet = MyBase.MemberwiseClone

        myClone.Fraction1 = Me.Fraction1.Clone
        myClone.Fraction2 = Me.Fraction2.Clone
        myClone.Solution = Me.Solution.Clone

        Return myClone
    End Function

End Class
End Namespace
