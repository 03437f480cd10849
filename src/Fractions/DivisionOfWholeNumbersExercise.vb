' Holds a dialog and a worksheet exercise for dividing a whole number by a fraction, or a fraction
' by a whole number. DivisionWholeNumbersValueSet stores the two operands, the solution and a Task
' number, and reads and writes them as XML. DivisionWholeNumbersExercise shows a value set as
' "operand ÷ operand = answer" on one line. It must be built, formatted, measured and placed in
' that order before it is drawn. Its Edit method fills the editor dialog from the value set, reads
' the boxes back when the user clicks OK, then recomputes and redisplays the solution.
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyMath

Namespace Fractions
''' <summary>
''' Exercise for Division of Whole Numbers.
''' </summary>
Public Class DivisionWholeNumbersEditor
    ''' <summary>
    ''' Initializes a new instance of the <see cref="DivisionWholeNumbersEditor"/> class.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        'add any initialization after the InitializeComponent() call.
        Dim myFont = SystemFonts.MessageBoxFont
        ' Uses the system message-box typeface and style at a fixed 9-point size; controls that do
        ' not set their own font inherit this form font.
        Font = New Font(myFont.Name, 9, myFont.Style)
    End Sub
    ''' <summary>
    ''' Sets the focus to the Numerator TextBox, and selects the text in that box.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        ' Runs on every activation, so the numerator box gets focus with all its text selected and
        ' typing replaces it.
        txtNum.Focus()
        txtNum.SelectionStart = 0
        txtNum.SelectionLength = txtNum.Text.Length
    End Sub
    ''' <summary>
    ''' Setup the Left Operand field (fraction1) as a Fraction.
    ''' </summary>
    ''' <param name="fraction"></param>
    ''' <param name="wholeNumber"></param>
    Public Sub Setup(fraction As Fraction, wholeNumber As Long)
        If fraction Is Nothing Then Throw New ArgumentNullException(NameOf(fraction))
        If fraction.CardinalNumber = 0 Then
            txtWhl.Text = String.Empty
        Else
            txtWhl.Text = CStr(fraction.CardinalNumber)
        End If

        ' Edit always passes the fractional operand here, so the numerator and denominator boxes
        ' hold the fraction and the whole-number box ends up holding wholeNumber.
        txtNum.Text = CStr(fraction.Numerator)
        txtDen.Text = CStr(fraction.Denominator)
        txtWhl.Text = CStr(wholeNumber)
    End Sub

    ''' <summary>
    ''' Lets digits and control characters such as Backspace through in all three boxes and swallows
    ''' every other key, so a minus sign, decimal point or space cannot be typed.
    ''' </summary>
    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtWhl.KeyPress, txtDen.KeyPress, txtNum.KeyPress
        Dim suppressKeypress = True

        ' Char.IsNumber is also true for Unicode numeric characters other than 0-9.
        Select Case Char.IsNumber(e.KeyChar)
            Case True
                e.Handled = False
            Case False
                If Char.IsControl(e.KeyChar) Then
                    e.Handled = False
                Else
                    e.Handled = suppressKeypress
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Checks numerator, then denominator, then whole number, and stops at the first failure,
    ''' reporting it on that box. Numerator and denominator must be non-blank and must not give zero
    ''' from Val, which reads only the leading numeric part. The whole-number box need only be
    ''' non-blank, so zero passes here.
    ''' </summary>
    Private Function IsValidEdit() As Boolean
        If txtNum.Text.Trim = "" Or Val(txtNum.Text.Trim) = 0 Then
            InvalidMessage(txtNum)
            Return False
        End If
        If txtDen.Text.Trim = "" OrElse Val(txtDen.Text.Trim) = 0 Then
            InvalidMessage(txtDen)
            Return False
        End If
        If txtWhl.Text.Trim = "" Then
            InvalidMessage(txtWhl)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' After the warning, selects from the start of the box and focuses it so the user can retype
    ''' straight away.
    ''' </summary>
    Private Shared Sub InvalidMessage(txtBox As TextBox)
        MsgBox("Not a valid number. Must be greater than zero.", MsgBoxStyle.Exclamation, Application.ProductName)
        txtBox.SelectionStart = 0
        txtBox.SelectionLength = 20
        txtBox.Focus()
    End Sub

    ''' <summary>
    ''' Acquire the Left Operand field as a Fraction.
    ''' </summary>
    ''' <returns></returns>
    Public Function AcquireFraction1() As Fraction
        Dim myFraction As Fraction = Nothing
        ' A blank box is written back as 0 before conversion. The constructor takes numerator,
        ' denominator and whole part in that order, as ReadFraction also uses, so the result has
        ' whole part 0.
        If txtNum.Text.Trim = String.Empty Then txtNum.Text = CStr(0)
        If txtDen.Text.Trim = String.Empty Then txtDen.Text = CStr(0)
        myFraction = New Fraction(CInt(txtNum.Text.Trim), CInt(txtDen.Text.Trim), 0)

        Return myFraction
    End Function
    ''' <summary>
    ''' Acquire the Right Operand field as a Fraction.
    ''' </summary>
    ''' <returns></returns>
    Public Function AcquireFraction2() As Fraction
        Dim myFraction As Fraction = Nothing
        If txtWhl.Text = String.Empty Then txtWhl.Text = CStr(0)
        ' Builds a pure whole number; for example, a box holding 7 gives Fraction(0, 0, 7), with
        ' numerator and denominator both 0.
        myFraction = New Fraction(0, 0, CInt(txtWhl.Text.Trim))
        Return myFraction
    End Function

    Private Sub MyEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Validation runs only when the dialog closes with OK; setting e.Cancel keeps it open for
        ' correction. Any other close skips the checks.
        If DialogResult = DialogResult.OK Then
            If IsValidEdit() = False Then e.Cancel = True
        End If
    End Sub
End Class
''' <summary>
''' Represents exercises to show how to divide a whole number by a proper fraction.
''' </summary>
Public Class DivisionWholeNumbersExercise
    Inherits Exercise

    ''' <summary>
    ''' Labels and lines are looked up by the keys "operand", "equals" and "answerLine", so
    ''' CreateStructure must fill them before the format, layout or draw methods index them.
    ''' </summary>
    Private _labels As XLabelCollection = New XLabelCollection()
    Private _lines As XLineCollection = New XLineCollection()

    Private _fraction1Display As XFractionLabel = New XFractionLabel()
    Private _fraction2Display As XFractionLabel = New XFractionLabel()
    Private _solutionDisplay As XFractionLabel = New XFractionLabel()
    Private _valueSet As DivisionWholeNumbersValueSet = New DivisionWholeNumbersValueSet

    Public Sub New(valueSet As DivisionWholeNumbersValueSet)
        _valueSet = valueSet ' need to have a Task value for XML
        UpdateValues(valueSet)
    End Sub

    ''' <summary>
    ''' Copies numerator, denominator and whole part of both operands and of the solution into their
    ''' displays. Solution must already be set, as CalculateSolution does in Edit.
    ''' </summary>
    Public Sub UpdateValues(valueSet As DivisionWholeNumbersValueSet)
        If valueSet Is Nothing Then Throw New ArgumentNullException(NameOf(valueSet))
        Dim myNum = valueSet.Fraction1.Numerator
        Dim myDen = valueSet.Fraction1.Denominator
        Dim myWhl = valueSet.Fraction1.CardinalNumber
        _fraction1Display.SetValues(myNum, myDen, myWhl)

        myNum = valueSet.Fraction2.Numerator
        myDen = valueSet.Fraction2.Denominator
        myWhl = valueSet.Fraction2.CardinalNumber
        _fraction2Display.SetValues(myNum, myDen, myWhl)

        myNum = valueSet.Solution.Numerator
        myDen = valueSet.Solution.Denominator
        myWhl = valueSet.Solution.CardinalNumber
        _solutionDisplay.SetValues(myNum, myDen, myWhl)
    End Sub

    ''' <summary>
    ''' Clearing first means repeated calls rebuild the same three keyed items rather than adding to
    ''' them.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        _lines.Clear()
        _labels.Clear()


        Dim myLabel As XLabel = New XLabel
        _labels.Add(myLabel, "operand")

        myLabel = New XLabel
        _labels.Add(myLabel, "equals")

        Dim myLine As XLine = New XLine
        _lines.Add(myLine, "answerLine")
    End Sub

    Public Sub RefreshStructureFormat(font As Font, reducedFont As Font, color As Color, keyColor As Color)
        _fraction1Display.Update(font, reducedFont, color, keyColor)
        _fraction2Display.Update(font, reducedFont, color, keyColor)
        ' The answer gets keyColor for both colour arguments, so it is drawn wholly in the key
        ' colour, unlike the operands.
        _solutionDisplay.Update(font, reducedFont, keyColor, keyColor)

        _labels("operand").Text = MyMath.Utilities.GetHorizontalDivisionFormat
        _labels("operand").Font = font
        _labels("operand").Alignment = StringAlignment.Center
        _labels("operand").Color = color

        _labels("equals").Text = My.Resources.SymbolEquivalent
        _labels("equals").Font = font
        _labels("equals").Alignment = StringAlignment.Center
        _labels("equals").Color = color

        For Each line As XLine In _lines
            line.Color = color
        Next
    End Sub

    ''' <summary>
    ''' Every part is measured first because the width and height sums below read those sizes. Run
    ''' this after RefreshStructureFormat has set the texts and fonts.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        _fraction1Display.CalculateDimensions()
        _fraction2Display.CalculateDimensions()
        _solutionDisplay.CalculateDimensions()
        For Each label As XLabel In _labels
            label.CalculateDimensions()
        Next

        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' Sums the parts with 2-pixel gaps before and after the left operand and after the division
    ''' sign, and no gaps around the equals sign. Example: widths 30, 10, 20, 10 and 30 give
    ''' 2+30+2+10+2+20+10+30 = 106.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim myWidth As Integer
        myWidth = myWidth + 2
        myWidth = myWidth + _fraction1Display.Width
        myWidth = myWidth + 2
        myWidth = myWidth + _labels("operand").Width
        myWidth = myWidth + 2
        myWidth = myWidth + _fraction2Display.Width
        myWidth = myWidth + _labels("equals").Width
        myWidth = myWidth + _solutionDisplay.Width
        InnerWidth = myWidth
        OuterWidth = myWidth + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Height comes from the left operand alone; SetLocationTop centres the labels on it.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        Dim myFractionHeight = _fraction1Display.Height
        InnerHeight = myFractionHeight
    End Sub

    ''' <summary>
    ''' Set the beginning of the Exercise area (Questions, SubProblems, and Notes), that is after any spacing
    ''' situated to the right of the ExerciseNumber.
    ''' </summary>
    ''' <param name="left"></param>
    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        ' Places the parts left to right past the numbering area, with the same gaps as
        ' CalculateInnerWidthHorizontal; change both together or the parts overrun InnerWidth.
        Dim myOffset = left
        myOffset = myOffset + ExerciseNumberingAreaWidth
        myOffset = myOffset + 2

        _fraction1Display.SetHorizontalLeft(myOffset)
        myOffset = myOffset + _fraction1Display.Width + 2
        _labels("operand").Left = myOffset
        myOffset = myOffset + _labels("operand").Width + 2
        _fraction2Display.SetHorizontalLeft(myOffset)
        myOffset = myOffset + _fraction2Display.Width
        _labels("equals").Left = myOffset
        myOffset = myOffset + _labels("equals").Width
        _solutionDisplay.SetHorizontalLeft(myOffset)
        ' The answer line starts at the solution's left edge and ends at the column's right edge,
        ' left + columnWidth, so its length does not depend on the solution's width.
        _lines("answerLine").X1 = myOffset
        _lines("answerLine").X2 = left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)
        _fraction1Display.SetLocationTop(top)
        _fraction2Display.SetLocationTop(top)
        _solutionDisplay.SetLocationTop(top)

        Dim myOffsetTop As Integer
        ' Centres both labels on the left operand using the equals label's height and integer
        ' division. Example: top 100, operand height 40, label height 14 gives 100 + 20 - 7 = 113.
        myOffsetTop = (top + _fraction1Display.Height \ 2) - (_labels("equals").Height \ 2)
        _labels("equals").Top = myOffsetTop
        _labels("operand").Top = myOffsetTop

        ' Both ends sit at the bottom edge of the solution display, making a horizontal line under
        ' the answer.
        _lines("answerLine").Y1 = _solutionDisplay.Top + _solutionDisplay.Height
        _lines("answerLine").Y2 = _solutionDisplay.Top + _solutionDisplay.Height
    End Sub

    ''' <summary>
    ''' Shifts every part by the same amount, including both ends of each line, so the layout moves
    ''' without being recomputed.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        _fraction1Display.AdjustLocationLeft(leftAdjustment)
        _fraction2Display.AdjustLocationLeft(leftAdjustment)
        _solutionDisplay.AdjustLocationLeft(leftAdjustment)
        For Each label As XLabel In _labels
            label.Left = label.Left + leftAdjustment
        Next
        For Each line As XLine In _lines
            line.X1 = line.X1 + leftAdjustment
            line.X2 = line.X2 + leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        _fraction1Display.AdjustLocationTop(topAdjustment)
        _fraction2Display.AdjustLocationTop(topAdjustment)
        _solutionDisplay.AdjustLocationTop(topAdjustment)
        For Each label As XLabel In _labels
            label.Top = label.Top + topAdjustment
        Next
        For Each line As XLine In _lines
            line.Y1 = line.Y1 + topAdjustment
            line.Y2 = line.Y2 + topAdjustment
        Next
    End Sub

    ''' <summary>
    ''' The answer line is the only line built by CreateStructure, so all options apply to it.
    ''' </summary>
    Public Overrides Sub SetAnswerLineOptions(answerLineOptions As Properties.Common.AnswerLineProperties)
        _lines("answerLine").Visible = answerLineOptions.MyAnswerLineVisibility
        _lines("answerLine").Color = answerLineOptions.MyAnswerLineColor
        _lines("answerLine").DashStyle = answerLineOptions.MyAnswerLineDashStyle
        _lines("answerLine").Width = answerLineOptions.MyAnswerLineWidth
    End Sub

    ''' <summary>
    ''' Only the solution uses the key colour, matching RefreshStructureFormat.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        _solutionDisplay.SetColor(keyColor)
    End Sub

    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        ' Draw ExerciseNumber
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        ' Draw the fractions
        _fraction1Display.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        _fraction2Display.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        ' The answer is drawn only for the key, but the loop below draws the answer line either
        ' way, leaving a space for the student's answer.
        If drawKey = True Then _solutionDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        ' Draw lines & labels
        _labels("operand").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        _labels("equals").Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        For Each line As XLine In _lines
            line.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
    End Sub

    ''' <summary>
    ''' Needs the value set's Solution to have been computed.
    ''' </summary>
    Public Overrides Function AcquireStringSolution() As String
        Return _valueSet.AcquireFormattedSolution
    End Function

    Public Overrides Function Edit() As Boolean
        Using editor As New DivisionWholeNumbersEditor
        ' The dialog's group box is captioned with this exercise's number.
        editor.GroupBox1.Text = ExerciseNumber.Text
        ' For any Task other than 0 the whole number is the divisor, so it must not be zero.
        If _valueSet.Task <> 0 Then
            ' This handler is added after the editor's own FormClosing handler, so it runs second.
            ' It skips its check when IsValidEdit has already cancelled, and otherwise also
            ' rejects a whole number that Val reads as zero.
            AddHandler editor.FormClosing,
                Sub(s As Object, args As FormClosingEventArgs)
                    If editor.DialogResult = DialogResult.OK AndAlso Not args.Cancel AndAlso Val(editor.txtWhl.Text.Trim) = 0 Then
                        MsgBox("Not a valid number. Must be greater than zero.", MsgBoxStyle.Exclamation, Application.ProductName)
                        editor.txtWhl.SelectionStart = 0
                        editor.txtWhl.SelectionLength = 20
                        editor.txtWhl.Focus()
                        args.Cancel = True
                    End If
                End Sub
        End If
        ' Task 0 is whole number ÷ fraction: Fraction1 holds the whole number and Fraction2 the
        ' fraction. Other tasks are fraction ÷ whole number. Either way the editor gets the
        ' fraction plus the whole part of the whole-number operand.
        If _valueSet.Task = 0 Then
            editor.Setup(_valueSet.Fraction2, _valueSet.Fraction1.CardinalNumber)
        Else
            editor.Setup(_valueSet.Fraction1, _valueSet.Fraction2.CardinalNumber)
        End If
        Dim returnValue = editor.ShowDialog()
        If returnValue = DialogResult.OK Then
            ' Reads back with the same mapping. For example, boxes 3/4 and 2 give 2 ÷ 3/4 for Task
            ' 0 and 3/4 ÷ 2 for any other task.
            If _valueSet.Task = 0 Then
                _valueSet.Fraction1 = editor.AcquireFraction2
                _valueSet.Fraction2 = editor.AcquireFraction1
            Else
                _valueSet.Fraction1 = editor.AcquireFraction1
                _valueSet.Fraction2 = editor.AcquireFraction2
            End If

            ' The solution is recomputed before the displays refresh, since UpdateValues reads it.
            _valueSet.CalculateSolution()
            UpdateValues(_valueSet)
            Return True
        End If
        End Using
        ' Any result other than OK leaves the value set unchanged.
        Return False
    End Function

    ''' <summary>
    ''' MemberwiseClone shares references. The displays, collections and ExerciseNumber are replaced
    ''' so that moving the copy does not move the original. _valueSet is cloned as well.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim myExercise As DivisionWholeNumbersExercise
        myExercise = CType(MemberwiseClone(), DivisionWholeNumbersExercise)
        myExercise._fraction1Display = CType(_fraction1Display.Clone, XFractionLabel)
        myExercise._fraction2Display = CType(_fraction2Display.Clone, XFractionLabel)
        myExercise._solutionDisplay = CType(_solutionDisplay.Clone, XFractionLabel)
        myExercise._valueSet = CType(_valueSet.Clone(), DivisionWholeNumbersValueSet)

        myExercise._labels = CType(_labels.Clone(), XLabelCollection)
        myExercise._lines = CType(_lines.Clone(), XLineCollection)
        myExercise.ExerciseNumber = CType(ExerciseNumber.Clone, XLabel)

        Return myExercise
    End Function

    Public Overrides Function WriteXml(writer As Xml.XmlWriter) As Xml.XmlWriter
        Return Nothing
    End Function
End Class
''' <summary>
''' ValueSet for a Division of Whole Numbers exercise.
''' </summary>
Public Class DivisionWholeNumbersValueSet
    Implements ICloneable

    ''' <summary>
    ''' Fraction1 is always the dividend and Fraction2 the divisor, as CalculateSolution shows; Task
    ''' only decides which of them is the whole number.
    ''' </summary>
    Private _fraction1 As Fraction
    Private _fraction2 As Fraction
    Private _solution As Fraction
    Private _task As Integer

    Public Property Fraction1 As Fraction
        Get
            Return _fraction1
        End Get
        Set(value As Fraction)
            _fraction1 = value
        End Set
    End Property

    Public Property Fraction2 As Fraction
        Get
            Return _fraction2
        End Get
        Set(value As Fraction)
            _fraction2 = value
        End Set
    End Property

    Public Property Solution As Fraction
        Get
            Return _solution
        End Get
        Set(value As Fraction)
            _solution = value
        End Set
    End Property

    Public Property Task As Integer
        Get
            Return _task
        End Get
        Set(value As Integer)
            _task = value
        End Set
    End Property

    Public Sub New()
    End Sub

    Public Sub CalculateSolution()
        ' Uses the Fraction division operator and normalises the result. Both operands must be
        ' set, and Solution is out of date after any operand change until this runs again.
        Dim answer = Fraction1 / Fraction2
        answer.Normalize(True)
        Solution = answer
    End Sub

    Public Function AcquireFormattedSolution() As String
        ' Solution must be non-null, so CalculateSolution or ReadXml has to run first.
        Return Solution.ToString
    End Function

    Public Function WriteXml(writer As Xml.XmlWriter) As Xml.XmlWriter
        If writer Is Nothing = False Then
            ' Writes the task attribute, then Fraction1, Fraction2 and Solution as child elements
            ' in that order; ReadXml reads them back by position. A null writer is returned
            ' unchanged and nothing is written.
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("task", CStr(Task))

            writer = Fraction1.WriteXml(writer)
            writer = Fraction2.WriteXml(writer)
            writer = Solution.WriteXml(writer)

            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Sub ReadXml(iterator As Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing = False Then
            ' Task comes from the first attribute of the element the iterator is on. MoveToParent
            ' then returns from that attribute to the element so its children can be selected.
            iterator.Current.MoveToFirstAttribute()
            Task = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToParent()
            Dim myIterator As Xml.XPath.XPathNodeIterator
            myIterator = iterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

            ' The three child elements are taken by position, in the order WriteXml writes them.
            myIterator.MoveNext()
            Fraction1 = ReadFraction(myIterator)

            myIterator.MoveNext()
            Fraction2 = ReadFraction(myIterator)

            myIterator.MoveNext()
            Solution = ReadFraction(myIterator)
        End If
    End Sub

    Private Shared Function ReadFraction(iterator As Xml.XPath.XPathNodeIterator) As Fraction
        ' Reads attributes by position as whole part, numerator and denominator, so the fraction
        ' element must list them in that order. Returning to the parent afterwards lets the
        ' caller's next MoveNext continue from the element.
        iterator.Current.MoveToFirstAttribute()
        Dim fractionWhl As Integer = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute()
        Dim fractionNum As Integer = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute()
        Dim fractionDen As Integer = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        iterator.Current.MoveToParent()
        Dim myFraction As New Fraction(fractionNum, fractionDen, fractionWhl)
        Return myFraction
    End Function

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim myValueSet As DivisionWholeNumbersValueSet
        ' MemberwiseClone copies Task. The three fractions are cloned so that editing the copy
        ' leaves the original alone, which requires all three to be non-null.
        myValueSet = CType(MemberwiseClone(), DivisionWholeNumbersValueSet)
        myValueSet.Fraction1 = CType(Fraction1.Clone(), Fraction)
        myValueSet.Fraction2 = CType(Fraction2.Clone(), Fraction)
        myValueSet.Solution = CType(Solution.Clone(), Fraction)
        Return myValueSet
    End Function

End Class
End Namespace
