' Builds a worksheet exercise that turns a mixed number into an improper fraction or the reverse,
' with MixedToImproperValueSet holding the fraction and the direction flag. The constructor and
' UpdateValues fill the mixed-number display, and CalculateSolution derives the improper fraction
' from MixedNumber. The direction decides which display is the question and which is the answer,
' and only the answer side is reduced to lowest terms when that option is set. The formatting,
' layout and drawing methods look up the equals label and answer line that CreateStructure adds,
' and SetLocationLeft places parts using the widths CalculateDimensions measures. Draw shows the
' answer only for the key, while Clone and the XML methods carry the fraction into copies and
' files.
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Properties
Imports ZallaLor.MathResourceStudio7.MyMath
Imports System.Xml
Imports System.Xml.XPath

Namespace Fractions
Public Class MixedToImproperExercise : Inherits Items.Exercise
    ''' <summary>
    ''' Holds the direction flag and source fraction; Clone keeps this same reference in copies
    ''' instead of cloning it.
    ''' </summary>
    Private m_valueSet As MixedToImproperValueSet = New MixedToImproperValueSet
    Private m_labels As XLabelCollection = New XLabelCollection
    Private m_lines As XLineCollection = New XLineCollection

    ''' <summary>
    ''' Set only by the constructor; it decides whether the answer side is divided by its GCD.
    ''' </summary>
    Private m_answersInLowestTerms As Boolean

    Public Property MixedNumberDisplay As XFractionLabel = New XFractionLabel
    Public Property ImproperFractionDisplay As XFractionLabel = New XFractionLabel

    ''' <summary>
    ''' Source fraction that CalculateSolution converts, WriteXml saves and Edit replaces.
    ''' </summary>
    Public Property MixedNumber As Fraction
    Public Property AnswersInLowestTerms As Boolean

    Public Sub New()
    End Sub

    Public Sub New(valueSet As MixedToImproperValueSet, answersInLowestTerms As Boolean)
        If valueSet Is Nothing Then Throw New ArgumentNullException("valueSet")

        m_valueSet = valueSet
        m_answersInLowestTerms = answersInLowestTerms

        Dim mixed = valueSet.MixedNumber
        Dim numerator = mixed.Numerator
        Dim denominator = mixed.Denominator
        Dim cardinal = mixed.CardinalNumber

        ' Only in the improper-to-mixed direction is the mixed number the answer, so only then is
        ' it reduced; for example 1 2/4 has a GCD of 2 and shows as 1 1/2. The whole-number part
        ' is never divided.
        If Not m_valueSet.MixedToImproper Then
            If m_answersInLowestTerms Then
                Dim divisor As Long = GCD(numerator, denominator)
                numerator \= divisor
                denominator \= divisor
            End If
        End If

        MixedNumberDisplay.SetValues(numerator, denominator, cardinal)
        MixedNumber = valueSet.MixedNumber.Clone
    End Sub

    ''' <summary>
    ''' Clears both collections first so each call starts from empty, then adds the entries under
    ''' the keys "equals" and "answerLine" that later methods index.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        m_lines.Clear()
        m_labels.Clear()

        Dim equals As XLabel = New XLabel
        m_labels.Add(equals, "equals")

        Dim answerLine As XLine = New XLine()
        m_lines.Add(answerLine, "answerLine")
    End Sub

    ''' <summary>
    ''' Update structure formatting to use the color value it was given. 
    ''' </summary>
    ''' <param name="keyColor">Color to use for key items</param>
    Public Sub RefreshStructureFormat(font As Font, reducedFont As Font, color As Color, keyColor As Color)
        ' The question display keeps the normal color, while the answer display uses the key color
        ' for all of its text.
        If m_valueSet.MixedToImproper Then
            MixedNumberDisplay.Update(font, reducedFont, color, keyColor)
            ImproperFractionDisplay.Update(font, reducedFont, keyColor, keyColor)
        Else
            MixedNumberDisplay.Update(font, reducedFont, keyColor, keyColor)
            ImproperFractionDisplay.Update(font, reducedFont, color, keyColor)
        End If

        m_labels("equals").Text = My.Resources.SymbolEquivalent
        m_labels("equals").Font = font
        m_labels("equals").Color = color
        m_labels("equals").Alignment = StringAlignment.Center

        ' Answer lines take the normal color here; SetAnswerLineOptions can later set their own
        ' color.
        For Each item In m_lines
            item.Color = color
        Next
    End Sub

    ''' <summary>
    ''' Always fills ImproperFractionDisplay, which is the answer in one direction and the question
    ''' in the other.
    ''' </summary>
    Public Overrides Sub CalculateSolution()
        Dim numerator As Long = MixedNumber.Numerator
        Dim denominator As Long = MixedNumber.Denominator
        Dim cardinal As Long = MixedNumber.CardinalNumber

        ' For 2 3/4 this gives 3 + 2 * 4 = 11, so the result is 11/4 with a whole-number part of
        ' 0.
        numerator += cardinal * denominator
        denominator = denominator
        cardinal = 0

        ' Reduced only when the improper fraction is the answer; for example 1 2/4 becomes 6/4,
        ' the GCD is 2, and the result is 3/2.
        If m_valueSet.MixedToImproper AndAlso m_answersInLowestTerms Then
            Dim divisor As Long = GCD(numerator, denominator)
            numerator \= divisor
            denominator \= divisor
        End If

        ImproperFractionDisplay.SetValues(numerator, denominator, cardinal)
    End Sub

    ''' <summary>
    ''' Euclid's algorithm on absolute values, swapping so that value1 is the larger before each
    ''' remainder step. For GCD(6, 4): 6 Mod 4 = 2, then swap to (4, 2), and 4 Mod 2 = 0, which
    ''' returns 2. If either value is zero it returns 1, so the callers' integer division never
    ''' divides by zero and a zero numerator stays unchanged.
    ''' </summary>
    Private Shared Function GCD(value1 As Long, value2 As Long) As Long
        value1 = Math.Abs(value1)
        value2 = Math.Abs(value2)

        Do
            'Swap so value2 is always the smaller
            If value1 < value2 Then
                Dim temp As Long = value1
                value1 = value2
                value2 = temp
            End If

            If value2 = 0 Then Return 1

            value1 = value1 Mod value2
        Loop While value1 <> 0

        Return value2
    End Function

    ''' <summary>
    ''' Refreshes the mixed-number display from an edited fraction, applying the same answer-side
    ''' reduction as the constructor. It does not touch the improper display, so CalculateSolution
    ''' must follow, as Edit does.
    ''' </summary>
    Public Sub UpdateValues(mixedNumber As Fraction)
        If mixedNumber Is Nothing Then Throw New ArgumentNullException("mixed number")

        Dim numerator As Long = mixedNumber.Numerator
        Dim denominator As Long = mixedNumber.Denominator
        If Not m_valueSet.MixedToImproper AndAlso m_answersInLowestTerms Then
            Dim divisor As Long = GCD(numerator, denominator)
            numerator \= divisor
            denominator \= divisor
        End If
        MixedNumberDisplay.SetValues(numerator, denominator, mixedNumber.CardinalNumber)
    End Sub

    ''' <summary>
    ''' Each part is measured first, because the width and height totals below read those
    ''' measurements.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        MixedNumberDisplay.CalculateDimensions()
        ImproperFractionDisplay.CalculateDimensions()

        For Each item In m_labels
            item.CalculateDimensions()
        Next

        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' The row is mixed display, 2 px gap, equals label, 2 px gap, improper display; for example 30
    ''' + 2 + 10 + 2 + 25 = 69. The outer width then adds the numbering area.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim width As Integer = Nothing

        width += MixedNumberDisplay.Width
        width += 2
        width += m_labels("equals").Width
        width += 2
        width += ImproperFractionDisplay.Width

        InnerWidth = width
        OuterWidth = width + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        InnerHeight = MixedNumberDisplay.Height
    End Sub

    ''' <summary>
    ''' Content starts 2 px past the numbering area, then the question, equals label and answer are
    ''' laid out left to right in the order the direction requires.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        Dim incrementedLeft As Integer = left
        incrementedLeft += ExerciseNumberingAreaWidth
        incrementedLeft += 2

        If m_valueSet.MixedToImproper Then
            SetLocationLeftMixedToImproper(incrementedLeft, columnWidth)
        Else
            SetLocationLeftImproperToMixed(incrementedLeft, columnWidth)
        End If
    End Sub

    Private Sub SetLocationLeftMixedToImproper(incrementedLeft As Integer, columnWidth As Integer)
        MixedNumberDisplay.SetHorizontalLeft(incrementedLeft)
        incrementedLeft += MixedNumberDisplay.Width + 2

        m_labels("equals").Left = incrementedLeft
        incrementedLeft += m_labels("equals").Width + 2

        ImproperFractionDisplay.SetHorizontalLeft(incrementedLeft)
        ' The answer line runs from the left edge of the answer display to the right edge of the
        ' column.
        m_lines("answerLine").X1 = incrementedLeft
        m_lines("answerLine").X2 = Left + columnWidth
    End Sub

    Private Sub SetLocationLeftImproperToMixed(incrementedLeft As Integer, columnWidth As Integer)
        ImproperFractionDisplay.SetHorizontalLeft(incrementedLeft)
        incrementedLeft += ImproperFractionDisplay.Width + 2

        m_labels("equals").Left = incrementedLeft
        incrementedLeft += m_labels("equals").Width + 2

        MixedNumberDisplay.SetHorizontalLeft(incrementedLeft)
        m_lines("answerLine").X1 = incrementedLeft
        m_lines("answerLine").X2 = Left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)

        MixedNumberDisplay.SetLocationTop(top)
        ImproperFractionDisplay.SetLocationTop(top)
        ' Centers the equals label on the mixed display; for example top 100, display height 40
        ' and label height 14 give 100 + 20 - 7 = 113.
        Dim equalsTop As Integer = top + MixedNumberDisplay.Height \ 2 - m_labels("equals").Height \ 2
        m_labels("equals").Top = equalsTop

        ' The answer line sits 1 px below the bottom of the improper-fraction display.
        m_lines("answerLine").Y1 = ImproperFractionDisplay.Top + ImproperFractionDisplay.Height + 1
        m_lines("answerLine").Y2 = ImproperFractionDisplay.Top + ImproperFractionDisplay.Height + 1
    End Sub

    ''' <summary>
    ''' Shifts every already-placed part by the same offset without recomputing the layout.
    ''' AdjustLocationTop below does the same vertically.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        MixedNumberDisplay.AdjustLocationLeft(leftAdjustment)
        ImproperFractionDisplay.AdjustLocationLeft(leftAdjustment)

        For Each item In m_labels
            item.Left = item.Left + leftAdjustment
        Next

        For Each item In m_lines
            item.X1 = item.X1 + leftAdjustment
            item.X2 = item.X2 + leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        MixedNumberDisplay.AdjustLocationTop(topAdjustment)
        ImproperFractionDisplay.AdjustLocationTop(topAdjustment)

        For Each item In m_labels
            item.Top = item.Top + topAdjustment
        Next

        For Each item In m_lines
            item.Y1 = item.Y1 + topAdjustment
            item.Y2 = item.Y2 + topAdjustment
        Next
    End Sub

    ''' <summary>
    ''' Returns the wider of the two whole-number parts.
    ''' </summary>
    Public Function AcquireMaxWholeNumberWidth() As Integer
        Dim cardinalWidth1 As Integer = MixedNumberDisplay.CardinalNumber.Width
        Dim cardinalWidth2 As Integer = ImproperFractionDisplay.CardinalNumber.Width

        Return If(cardinalWidth1 > cardinalWidth2, cardinalWidth1, cardinalWidth2)
    End Function

    ''' <summary>
    ''' Returns the wider of the two fraction widths.
    ''' </summary>
    Public Function AcquireMaxFractionWidth() As Integer
        Dim fractionMaxWidth1 As Integer = MixedNumberDisplay.MaxFractionWidth()
        Dim fractionMaxWidth2 As Integer = ImproperFractionDisplay.MaxFractionWidth()

        Return If(fractionMaxWidth1 < fractionMaxWidth2, fractionMaxWidth2, fractionMaxWidth1)
    End Function

    ''' <summary>
    ''' The answer is a fraction display rather than a separate answer label, so no label width is
    ''' reported.
    ''' </summary>
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return 0
    End Function

    Public Overrides Sub SetAnswerLineOptions(answerLineOptions As Properties.Common.AnswerLineProperties)
        m_lines("answerLine").Visible = answerLineOptions.MyAnswerLineVisibility
        m_lines("answerLine").Color = answerLineOptions.MyAnswerLineColor
        m_lines("answerLine").DashStyle = answerLineOptions.MyAnswerLineDashStyle
        m_lines("answerLine").Width = answerLineOptions.MyAnswerLineWidth
    End Sub

    ''' <summary>
    ''' Only the answer display is recolored, matching the split RefreshStructureFormat uses.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        If m_valueSet.MixedToImproper Then
            ImproperFractionDisplay.SetColor(keyColor)
        Else
            MixedNumberDisplay.SetColor(keyColor)
        End If
    End Sub

    ''' <summary>
    ''' The question display is always drawn, and the answer display only when drawKey is set. The
    ''' equals label and answer line are drawn in both cases.
    ''' </summary>
    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer,
                     zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom,
                            myStringFormat, drawKey, toPrinter)

        If m_valueSet.MixedToImproper Then
            MixedNumberDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            If drawKey Then
                ImproperFractionDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Else
            ImproperFractionDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            If drawKey Then
                MixedNumberDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        End If

        For Each item In m_labels
            item.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Next

        For Each item In m_lines
            item.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
    End Sub

    ''' <summary>
    ''' Returns the text of whichever display is the answer for the current direction.
    ''' </summary>
    Public Overrides Function AcquireStringSolution() As String
        If m_valueSet.MixedToImproper Then
            Return ImproperFractionDisplay.ToString()
        Else
            Return MixedNumberDisplay.ToString()
        End If
    End Function

    Public Overrides Function WriteXml(writer As XmlWriter) As XmlWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("exercise")
            writer = MixedNumber.WriteXml(writer)
            writer.WriteEndElement()
        End If

        Return writer
    End Function

    ''' <summary>
    ''' On OK, the edited fraction replaces MixedNumber, and both displays are rebuilt in order:
    ''' UpdateValues first, then CalculateSolution. The result reports whether anything changed.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using editor As New MixedToImproperEditor()
        editor.GroupBox1.Text = ExerciseNumber.Text
        editor.Setup(MixedNumber)

        Dim result As DialogResult = editor.ShowDialog()

        If result = DialogResult.OK Then
            MixedNumber = editor.AcquireEditedValues()
            UpdateValues(MixedNumber)
            CalculateSolution()
            Return True
        Else
            Return False
        End If
        End Using
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies references, so every mutable member except the value set is
        ' replaced with its own clone.
        Dim clonedExercise As MixedToImproperExercise = MemberwiseClone()
        clonedExercise.MixedNumber = MixedNumber.Clone()
        clonedExercise.MixedNumberDisplay = MixedNumberDisplay.Clone()
        clonedExercise.ImproperFractionDisplay = ImproperFractionDisplay.Clone()
        clonedExercise.m_labels = m_labels.Clone()
        clonedExercise.m_lines = m_lines.Clone()
        clonedExercise.ExerciseNumber = ExerciseNumber.Clone()

        Return clonedExercise
    End Function
End Class

''' <summary>
''' Pairs the source fraction with the direction: True means mixed to improper.
''' </summary>
Public Class MixedToImproperValueSet : Implements ICloneable
    Public Property MixedNumber As Fraction
    Public Property MixedToImproper As Boolean

    Public Function WriteXml(writer As XmlWriter) As XmlWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("ValueSet")
            ' CStr produces the Boolean text that ReadXml turns back into a value with CBool.
            writer.WriteAttributeString("MixedToImproper", CStr(MixedToImproper))
            writer = MixedNumber.WriteXml(writer)
            writer.WriteEndElement()
        End If

        Return writer
    End Function

    ''' <summary>
    ''' Reads the direction from the first attribute only if that attribute is named
    ''' mixedtoimproper, without regard to case. It then reads the fraction from the first child
    ''' element.
    ''' </summary>
    Public Sub ReadXml(iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            iterator.Current.MoveToFirstAttribute()
            If iterator.Current.Name.ToLowerInvariant() = "mixedtoimproper" Then
                MixedToImproper = CBool(iterator.Current.Value)
                iterator.Current.MoveToParent()
            End If

            Dim children As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
            children.MoveNext()
            MixedNumber = ReadFraction(children)
        End If
    End Sub

    ''' <summary>
    ''' Reads the element's first three attributes by position, taking them as cardinal, numerator
    ''' and denominator in that order.
    ''' </summary>
    Private Shared Function ReadFraction(iterator As XPathNodeIterator) As Fraction
        iterator.Current.MoveToFirstAttribute()
        Dim cardinal As Integer = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute()
        Dim numerator As Integer = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute()
        Dim denominator As Integer = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        iterator.Current.MoveToParent()

        ' The Fraction constructor takes numerator, denominator, cardinal, which differs from the
        ' order the attributes are read in.
        Return New Fraction(numerator, denominator, cardinal)
    End Function

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim clonedValueSet As MixedToImproperValueSet = MemberwiseClone()
        clonedValueSet.MixedNumber = MixedNumber.Clone()

        Return clonedValueSet
    End Function
End Class
End Namespace
