' Lays out one greatest-common-factor exercise as two rows, each showing a number, its factor list
' and a shared answer column, and holds the values and worked answer in a value set that can be
' cloned and stored as XML. The value set fills its solution and factor strings in
' CalculateSolution, and RefreshStructureFormat copies them into labels and takes the column
' widths from those labels. CreateStructure must run before any other layout call, because every
' later step looks labels up by key. CalculateDimensions or ReCalculateDimensions then sizes the
' exercise, CreateExpandedLines builds the ruled rows, and SetLocationLeft and SetLocationTop
' place everything before Draw paints it.
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Properties.Common

Namespace Numeration
Public Class GreatestCommonFactorExercise
    Inherits Items.Exercise

    ''' <summary>
    ''' Keyed "value1", "value2", "factors1", "factors2" and "solution"; a lookup by any other key
    ''' depends on the collection, so these names must match across all methods.
    ''' </summary>
    Private m_labels As New XLabelCollection
    Private m_lines As New XLineCollection
    ''' <summary>
    ''' Ruled lines under the first factor label, one per expected text row, built by
    ''' CreateExpandedLines; m_expandedLines2 does the same for the second factor label.
    ''' </summary>
    Private m_expandedLines1 As New XLineCollection
    Private m_expandedLines2 As New XLineCollection
    ''' <summary>
    ''' This default instance is replaced in the constructor by the caller's value set.
    ''' </summary>
    Private m_valueSet As New GreatestCommonFactorValueSet

    ''' <summary>
    ''' Column widths taken from the measured labels in RefreshStructureFormat and read by both the
    ''' width calculation and SetLocationLeft, so the two stay in step.
    ''' </summary>
    Public Property MaxValuesWidth As Integer
    Public Property MaxFactorsWidth As Integer
    Public Property MaxSolutionWidth As Integer

    'Constructor
    Public Sub New(ByVal valueSet As GreatestCommonFactorValueSet)
        MyBase.New()

        ' The caller's value set is kept by reference, so later changes to it through Edit or
        ' ReadXml are seen by whoever else holds it.
        Me.m_valueSet = valueSet
    End Sub

    ''' <summary>
    ''' Only the labels and the single solution line are rebuilt here; the expanded lines are
    ''' cleared separately in CreateExpandedLines. The number and answer labels use Far alignment so
    ''' they sit right-aligned in their columns.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        'Clear the collections
        m_labels.Clear()
        m_lines.Clear()

        'Create and add labels and lines to Collections
        Dim label As XLabel
        label = New XLabel
        label.Alignment = StringAlignment.Far
        m_labels.Add(label, "value1")

        label = New XLabel
        label.Alignment = StringAlignment.Far
        m_labels.Add(label, "value2")

        label = New XLabel
        label.Alignment = StringAlignment.Near
        m_labels.Add(label, "factors1")

        label = New XLabel
        label.Alignment = StringAlignment.Near
        m_labels.Add(label, "factors2")

        label = New XLabel
        label.Alignment = StringAlignment.Far
        m_labels.Add(label, "solution")

        Dim line As New XLine
        m_lines.Add(line, "solution")
    End Sub

    ''' <summary>
    ''' Copies the value set's current text into each label, measures it, and derives the column
    ''' widths from the measurements, so CalculateSolution must have run first or the factor and
    ''' solution texts may be empty.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        'Set Labels
        Dim xLabel As XLabel
        For Each xLabel In m_labels
            Select Case xLabel.Key
                Case "value1"
                    xLabel.Text = MyMath.Utilities.NumberToCurrentCultureFormat(Me.m_valueSet.Value1)
                    xLabel.Font = font
                    xLabel.Color = color

                Case "value2"
                    xLabel.Text = MyMath.Utilities.NumberToCurrentCultureFormat(Me.m_valueSet.Value2)
                    xLabel.Font = font
                    xLabel.Color = color

                Case "factors1"
                    xLabel.Text = m_valueSet.Factors1
                    xLabel.Font = font
                    ' Factor lists and the solution are answer material, so they take the key
                    ' colour while the two numbers use the normal colour.
                    xLabel.Color = keyColor
                Case "factors2"
                    xLabel.Text = m_valueSet.Factors2
                    xLabel.Font = font
                    xLabel.Color = keyColor

                Case "solution"
                    xLabel.Text = m_valueSet.Solution
                    xLabel.Font = font
                    xLabel.Color = keyColor

                Case Else
            End Select
            ' Measuring after text and font are set gives the widths and heights that the column
            ' and height calculations below depend on.
            xLabel.CalculateDimensions()
        Next

        'line
        Dim line As XLine
        For Each line In m_lines
            line.Color = color
        Next

        'set the MaxValuesWidth
        If m_labels("value1").Width > Me.m_labels("value2").Width Then
            MaxValuesWidth = Me.m_labels("value1").Width
        Else
            MaxValuesWidth = m_labels("value2").Width
        End If
        'set the MaxFactorsWidth
        If m_labels("factors1").Width > Me.m_labels("factors2").Width Then
            MaxFactorsWidth = Me.m_labels("factors1").Width
        Else
            MaxFactorsWidth = Me.m_labels("factors2").Width
        End If
        'set the MaxSolutionWidth
        MaxSolutionWidth = m_labels("solution").Width
    End Sub

    ''' <summary>
    ''' Uses the widths found in RefreshStructureFormat, so that method must be called first.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        Me.CalculateInnerWidthHorizontal()
        Me.CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' Gives both factor labels the full width left after the numbering area and recomputes their
    ''' heights for that width, so the factor column then equals that width and both heights may
    ''' change.
    ''' </summary>
    Public Overrides Sub ReCalculateDimensions(newWidth As Integer)
        'reset width of factor labels so that they can be recalculated
        m_labels("factors1").Width = newWidth - Me.ExerciseNumberingAreaWidth
        m_labels("factors1").CalculateHeight()
        m_labels("factors2").Width = newWidth - Me.ExerciseNumberingAreaWidth
        m_labels("factors2").CalculateHeight()

        'reset max factor width
        If m_labels("factors1").Width > Me.m_labels("factors2").Width Then
            Me.MaxFactorsWidth = Me.m_labels("factors1").Width
        Else
            Me.MaxFactorsWidth = Me.m_labels("factors2").Width
        End If

        Me.CalculateInnerWidthHorizontal()
        Me.CalculateInnerHeightHorizontal()

    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        ' Four pixels of lead, then the numbers, a 15-pixel gap, the factors, another gap and the
        ' answer; with widths 30, 80 and 20 the inner width is 4+30+15+80+15+20 = 164.
        Dim calculatedWidth As Integer = 4 + Me.MaxValuesWidth + 15 + Me.MaxFactorsWidth + 15 + Me.MaxSolutionWidth
        Me.InnerWidth = calculatedWidth
        Me.OuterWidth = calculatedWidth + Me.ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' The two rows are stacked, so the height is the sum of the two factor label heights; the
    ''' number labels are assumed to be no taller than their factor labels.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        'inner height
        Me.InnerHeight = m_labels("factors1").Height + m_labels("factors2").Height
    End Sub

    ''' <summary>
    ''' Valid only after RefreshStructureFormat has measured the solution label.
    ''' </summary>
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return m_labels("solution").Width
    End Function

    ''' <summary>
    ''' Must run after the factor label heights are final and before SetLocationLeft, SetLocationTop
    ''' and SetAnswerLineOptions, which only touch lines already in these collections.
    ''' </summary>
    Public Sub CreateExpandedLines()
        Me.m_expandedLines1.Clear()
        Me.m_expandedLines2.Clear()

        'determine number of lines needed (based on the expected single line solution height)
        '+1 because last line on label is not drawn
        Dim answerLineHeight As Integer = m_labels("solution").Height + 1
        ' Integer division counts whole answer-sized rows; for a factor height of 45 and a
        ' solution height of 14 the row height is 15, giving 3.
        Dim numberOfLines As Integer = m_labels("factors1").Height \ answerLineHeight
        Dim line As XLine
        ' The loop runs from 0 to the count inclusive, so 3 rows yields 4 lines, and even a zero
        ' count yields one line.
        For i As Integer = 0 To numberOfLines
            line = New XLine
            ' New lines copy the number label's colour; SetAnswerLineOptions overrides it only if
            ' called after this method.
            line.Color = m_labels("value1").Color
            Me.m_expandedLines1.Add(line)
        Next

        'determine number of lines needed (based on the expected single line solution height)
        numberOfLines = m_labels("factors2").Height \ answerLineHeight
        For i As Integer = 0 To numberOfLines
            line = New XLine
            line.Color = m_labels("value1").Color
            Me.m_expandedLines2.Add(line)
        Next
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        Dim myLeft As Integer

        ' The number column's right edge, found by adding the numbering area, the 4-pixel lead and
        ' the widest number; each number label is placed its own width to the left of that edge,
        ' so both end at the same point.
        myLeft = left + Me.ExerciseNumberingAreaWidth + 4 + Me.MaxValuesWidth
        m_labels("value1").Left = myLeft - m_labels("value1").Width
        m_labels("value2").Left = myLeft - m_labels("value2").Width

        ' Same 15-pixel gaps as CalculateInnerWidthHorizontal, so the placed columns fill exactly
        ' the calculated inner width.
        myLeft += 15
        m_labels("factors1").Left = myLeft
        m_labels("factors2").Left = myLeft

        myLeft += Me.MaxFactorsWidth + 15
        m_labels("solution").Left = myLeft
        m_lines("solution").X1 = m_labels("solution").Left
        m_lines("solution").X2 = m_labels("solution").Left + Me.MaxSolutionWidth

        'expanded lines 1
        Dim line As XLine
        For Each line In Me.m_expandedLines1
            line.X1 = m_labels("factors1").Left
            line.X2 = m_labels("factors1").Left + Me.MaxFactorsWidth
        Next

        'expanded lines 2
        For Each line In Me.m_expandedLines2
            line.X1 = m_labels("factors2").Left
            line.X2 = m_labels("factors2").Left + Me.MaxFactorsWidth
        Next
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        'value and factor labels
        m_labels("value1").Top = top
        ' The second row starts below the first factor label, so the number and factor labels of
        ' each row share a top.
        m_labels("value2").Top = top + m_labels("factors1").Height
        m_labels("factors1").Top = top
        m_labels("factors2").Top = top + m_labels("factors1").Height

        'solution
        m_labels("solution").Top = top
        ' Both ends share one Y, so the solution line is horizontal and sits at the bottom of the
        ' answer label.
        m_lines("solution").Y1 = m_labels("solution").Top + m_labels("solution").Height
        m_lines("solution").Y2 = m_labels("solution").Top + m_labels("solution").Height

        'expanded lines
        Dim answerLineHeight As Integer = m_labels("solution").Height
        ' Expanded lines are spaced one solution-label height apart, starting one such height
        ' below the row top, so each sits under a line of factor text.
        Dim anchor As Integer = top + answerLineHeight
        Dim line As XLine
        For Each line In Me.m_expandedLines1
            line.Y1 = anchor
            line.Y2 = anchor
            anchor += answerLineHeight
        Next

        anchor = m_labels("factors2").Top + answerLineHeight
        For Each line In m_expandedLines2
            line.Y1 = anchor
            line.Y2 = anchor
            anchor += answerLineHeight
        Next
    End Sub

    ''' <summary>
    ''' Only the key labels change colour; the number labels and lines keep theirs.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        m_labels("solution").Color = keyColor
        m_labels("factors1").Color = keyColor
        m_labels("factors2").Color = keyColor
    End Sub

    ''' <summary>
    ''' Returns True and recalculates the solution after OK, False on cancel leaving the values
    ''' unchanged.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using form As New GreatestCommonFactorEditor
        form.GroupBox1.Text = Me.ExerciseNumber.Text
        form.TextBox1.Text = CStr(Me.m_valueSet.Value1)
        form.TextBox2.Text = CStr(Me.m_valueSet.Value2)
        Dim result As DialogResult = form.ShowDialog
        If result = Windows.Forms.DialogResult.OK Then
            'Value1
            If form.TextBox1.Text <> String.Empty Then
                Me.m_valueSet.Value1 = CInt(form.TextBox1.Text)
            End If
            'Value2
            If form.TextBox2.Text <> String.Empty Then
                Me.m_valueSet.Value2 = CInt(form.TextBox2.Text)
            End If
            ' Factor strings and the solution are refreshed here, but the labels only show them
            ' after RefreshStructureFormat runs again.
            m_valueSet.CalculateSolution()
            Return True
        Else
            Return False
        End If
        End Using
    End Function

    Public Overrides Function AcquireStringSolution() As String
        Dim answer As String
        answer = m_valueSet.Solution
        Return answer
    End Function

    ''' <summary>
    ''' One set of answer-line options applies to the solution line and every expanded line, so they
    ''' look alike.
    ''' </summary>
    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As AnswerLineProperties)
        m_lines("solution").Visible = answerLineOptions.MyAnswerLineVisibility
        m_lines("solution").Color = answerLineOptions.MyAnswerLineColor
        m_lines("solution").DashStyle = answerLineOptions.MyAnswerLineDashStyle
        m_lines("solution").Width = answerLineOptions.MyAnswerLineWidth

        'expanded lines
        Dim line As XLine
        For Each line In Me.m_expandedLines1
            line.Visible = answerLineOptions.MyAnswerLineVisibility
            line.Color = answerLineOptions.MyAnswerLineColor
            line.DashStyle = answerLineOptions.MyAnswerLineDashStyle
            line.Width = answerLineOptions.MyAnswerLineWidth
        Next
        For Each line In Me.m_expandedLines2
            line.Visible = answerLineOptions.MyAnswerLineVisibility
            line.Color = answerLineOptions.MyAnswerLineColor
            line.DashStyle = answerLineOptions.MyAnswerLineDashStyle
            line.Width = answerLineOptions.MyAnswerLineWidth
        Next
    End Sub

    ''' <summary>
    ''' Shifts every label and both ends of every line by the same amount, keeping the layout intact
    ''' after a move.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        'Labels
        Dim label As XLabel
        For Each label In Me.m_labels
            label.Left = label.Left + leftAdjustment
        Next

        'Lines
        Dim line As XLine
        For Each line In Me.m_lines
            line.X1 = line.X1 + leftAdjustment
            line.X2 = line.X2 + leftAdjustment
        Next

        For Each line In Me.m_expandedLines1
            line.X1 = line.X1 + leftAdjustment
            line.X2 = line.X2 + leftAdjustment
        Next

        For Each line In Me.m_expandedLines2
            line.X1 = line.X1 + leftAdjustment
            line.X2 = line.X2 + leftAdjustment
        Next
    End Sub

    ''' <summary>
    ''' Vertical counterpart of AdjustLocationLeft, moving all labels and lines by the same offset.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        'Labels
        Dim label As XLabel
        For Each label In Me.m_labels
            label.Top = label.Top + topAdjustment
        Next

        'Lines
        Dim line As XLine
        For Each line In Me.m_lines
            line.Y1 = line.Y1 + topAdjustment
            line.Y2 = line.Y2 + topAdjustment
        Next

        For Each line In Me.m_expandedLines1
            line.Y1 = line.Y1 + topAdjustment
            line.Y2 = line.Y2 + topAdjustment
        Next

        For Each line In Me.m_expandedLines2
            line.Y1 = line.Y1 + topAdjustment
            line.Y2 = line.Y2 + topAdjustment
        Next
    End Sub

    ''' <summary>
    ''' MemberwiseClone alone would leave the copy sharing this object's value set and collections,
    ''' so each is replaced with its own clone.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim newExercise As GreatestCommonFactorExercise = CType(MyBase.MemberwiseClone, GreatestCommonFactorExercise)
        newExercise.m_valueSet = CType(Me.m_valueSet.Clone, GreatestCommonFactorValueSet)
        newExercise.m_labels = CType(Me.m_labels.Clone, XLabelCollection)
        newExercise.m_lines = CType(Me.m_lines.Clone, XLineCollection)
        newExercise.m_expandedLines1 = CType(Me.m_expandedLines1.Clone, XLineCollection)
        newExercise.m_expandedLines2 = CType(Me.m_expandedLines2.Clone, XLineCollection)
        newExercise.ExerciseNumber = CType(Me.ExerciseNumber.Clone, XLabel)

        Return newExercise
    End Function

    ''' <summary>
    ''' Value labels are always drawn, the factor and answer labels only when the key is drawn, and
    ''' visible lines are drawn either way.
    ''' </summary>
    Public Overrides Sub Draw(graphics As System.Drawing.Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As System.Drawing.StringFormat, drawKey As Boolean, toPrinter As Boolean)
        'number
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        'labels
        Dim xLabel As XLabel
        For Each xLabel In m_labels
            Select Case xLabel.Key
                Case "solution", "factors1", "factors2"
                    If drawKey Then
                        ' Only draw the solution values if key is drawn
                        xLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                    End If
                Case Else
                    'do exercise stuff
                    xLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End Select
        Next

        'lines
        Dim line As XLine
        For Each line In m_lines
            If line.Visible = True Then
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
        For Each line In Me.m_expandedLines1
            If line.Visible = True Then
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
        For Each line In Me.m_expandedLines2
            If line.Visible = True Then
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
    End Sub

    Public Overrides Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
        Return Nothing
    End Function
End Class
''' <summary>
''' Holds the two input numbers, the option for listing 1 and the number itself, and the derived
''' factor and solution strings that CalculateSolution produces.
''' </summary>
Public Class GreatestCommonFactorValueSet
    Implements ICloneable

    Public Property Value1 As Integer
    Public Property Value2 As Integer
    Public Property Factors1 As String
    Public Property Factors2 As String
    Public Property Solution As String

    ''' <summary>
    ''' Chooses between the 1-based and 2-based factor loops in GetFactors.
    ''' </summary>
    Public Property IncludeOneAndNumber As Boolean

    ''' <summary>
    ''' The GCF is computed first because it is the upper bound used to trim both factor lists.
    ''' </summary>
    Public Sub CalculateSolution()
        'this method assumes Value1 and Value2 are set
        Dim greatestCommonFactor As Integer = GCF(Value1, Value2)
        Me.Solution = MyMath.Utilities.NumberToCurrentCultureFormat(greatestCommonFactor)
        Me.Factors1 = GetFactors(Value1, Me.IncludeOneAndNumber, greatestCommonFactor)
        Me.Factors2 = GetFactors(Value2, Me.IncludeOneAndNumber, greatestCommonFactor)

    End Sub

    ''' <summary>
    ''' Euclid's algorithm on absolute values: for 12 and 18, swapping gives 18 and 12, then 18 mod
    ''' 12 = 6, swapping gives 12 and 6, then 12 mod 6 = 0, so 6 is returned.
    ''' </summary>
    Private Shared Function GCF(value1 As Integer, value2 As Integer) As Integer

        value1 = System.Math.Abs(value1)
        value2 = System.Math.Abs(value2)
        Do
            ' Keeping value1 as the larger means the Mod always reduces the larger number.
            If value1 < value2 Then
                Dim t = value1
                value1 = value2
                value2 = t
            End If
            ' If either input is zero this returns 1, and because it is checked before the Mod, no
            ' division by zero occurs.
            If value2 = 0 Then
                Return 1
            End If
            value1 = value1 Mod value2
        Loop While value1 <> 0

        Return value2
    End Function

    ''' <summary>
    ''' Lists the divisors of number in ascending order, stopping once past the GCF; for 12 with a
    ''' GCF of 6 this gives "1, 2, 3, 4, 6", or "2, 3, 4, 6" without 1 and the number.
    ''' </summary>
    Private Shared Function GetFactors(number As Integer, includeOneAndOriginal As Boolean, greatestCommonFactor As Integer) As String
        Dim result As New Text.StringBuilder
        Dim outputString As String

        If includeOneAndOriginal Then
            For i As Integer = 1 To number
                ' Divisors larger than the GCF are left out of the list.
                If i > greatestCommonFactor Then Exit For
                If number Mod i = 0 Then
                    result.Append(", " & CStr(i))
                End If
            Next
        Else

            ' Excludes 1 and the number itself; a number of 2 or less, or a negative number, runs
            ' no iterations.
            For i As Integer = 2 To number - 1
                If i > greatestCommonFactor Then Exit For
                If number Mod i = 0 Then
                    result.Append(", " & CStr(i))
                End If
            Next
        End If

        outputString = result.ToString()
        ' Every entry is prefixed with ", ", so dropping the first two characters leaves a plain
        ' comma-separated list.
        If result.Length > 1 Then
            outputString = outputString.Substring(2) 'Substring removes the first ", "
        End If
        ' When no divisor was found, such as for a prime with 1 excluded, the text reads "None".
        If outputString = String.Empty Then
            outputString = "None"
        End If

        Return outputString

    End Function
    ''' <summary>
    ''' Writes a single valueSet element whose two attributes use invariant-culture digits, so the
    ''' file reads the same on any locale.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
        If writer IsNot Nothing Then
            'Start valueSet
            writer.WriteStartElement("valueSet")

            'Value1
            writer.WriteAttributeString("value1", Me.Value1.ToString(CultureInfo.InvariantCulture))

            'Value2
            writer.WriteAttributeString("value2", Me.Value2.ToString(CultureInfo.InvariantCulture))

            'End valueSet
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Reads the attributes by position, first value1 then value2, which matches the order WriteXml
    ''' writes them. Solution and factor strings are not set here, so CalculateSolution must run
    ''' afterwards.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            'valueSet
            iterator.Current.MoveToFirstAttribute()

            'Value1
            Me.Value1 = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()

            'Value2
            Me.Value2 = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

        End If
    End Sub

    ''' <summary>
    ''' A shallow copy is enough because every member is an Integer, Boolean or immutable String, so
    ''' the clone shares no changeable state.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        'perform a shallow copy
        Dim myClone As GreatestCommonFactorValueSet
        myClone = CType(Me.MemberwiseClone, GreatestCommonFactorValueSet)
        Return myClone
    End Function

End Class
End Namespace
