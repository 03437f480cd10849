' Builds and lays out a lowest-common-multiple exercise: two values stacked vertically, beside
' each a list of its multiples, and the LCM as the answer, with ruled lines under the answer and
' under each wrapped row of multiples. The value set computes the answer and the multiples
' strings, and stores only the two values in XML. The exercise builds its labels and lines in
' CreateStructure, and RefreshStructureFormat then fills their text, measures them and caches the
' column widths. The dimension methods, CreateExpandedLines and the SetLocation methods then size
' and place everything from those widths and label heights. Layout state is shared through the
' keyed label and line collections and the three cached max widths.
Imports System.Xml
Imports System.Xml.XPath
Imports System.Text
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.MyMath.Utilities
Imports ZallaLor.MathResourceStudio7.Exports
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.Properties
Imports ZallaLor.MathResourceStudio7.Properties.Common
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Dialogs

Namespace Numeration
    Public Class LowestCommonMultipleExercise
        Inherits Exercise

#Region "Private Fields"
        ''' <summary>
        ''' Labels keyed "value1", "value2", "multiples1", "multiples2" and "solution"; most methods
        ''' index them by these keys, so they fail until CreateStructure has run.
        ''' </summary>
        Private m_labels As New XLabelCollection
        ''' <summary>
        ''' Holds the single answer line keyed "solution", drawn under the solution label.
        ''' </summary>
        Private m_lines As New XLineCollection
        ''' <summary>
        ''' One ruled line per wrapped row of the first multiples label, built by
        ''' CreateExpandedLines.
        ''' </summary>
        Private m_expandedLines1 As New XLineCollection
        Private m_expandedLines2 As New XLineCollection
        ''' <summary>
        ''' Replaced by the constructor's argument, so the exercise shares the caller's value set
        ''' rather than keeping this initial instance.
        ''' </summary>
        Private m_valueSet As New LowestCommonMultipleValueSet
#End Region

#Region "Public Methods"
        Public Sub New(valueSet As LowestCommonMultipleValueSet)
            m_valueSet = valueSet
        End Sub

        ''' <summary>
        ''' Clears and re-adds every label and the answer line, so calling it again does not
        ''' duplicate keys. Values are right-aligned (Far) so their right edges line up, and the
        ''' multiples are left-aligned (Near) so they start at a common column.
        ''' </summary>
        Public Overrides Sub CreateStructure()
            m_labels.Clear()
            m_lines.Clear()

            Dim myLabel As New XLabel
            With myLabel
                .Alignment = StringAlignment.Far
            End With
            m_labels.Add(myLabel, "value1")

            myLabel = New XLabel
            With myLabel
                .Alignment = StringAlignment.Far
            End With
            m_labels.Add(myLabel, "value2")

            myLabel = New XLabel
            With myLabel
                .Alignment = StringAlignment.Near
            End With
            m_labels.Add(myLabel, "multiples1")

            myLabel = New XLabel
            With myLabel
                .Alignment = StringAlignment.Near
            End With
            m_labels.Add(myLabel, "multiples2")

            myLabel = New XLabel
            With myLabel
                .Alignment = StringAlignment.Far
            End With
            m_labels.Add(myLabel, "solution")

            Dim myLine As New XLine
            m_lines.Add(myLine, "solution")
        End Sub

        ''' <summary>
        ''' Text comes from the value set, so CalculateSolution must already have filled Multiples1,
        ''' Multiples2 and Solution. Values use the normal color and the answer parts use the key
        ''' color. Each label is measured after its text and font are set, and then the widest value
        ''' and the widest multiples list are cached for the column layout.
        ''' </summary>
        Public Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color)
            For Each item In m_labels
                Select Case item.Key
                    Case "value1"
                        With item
                            .Text = NumberToCurrentCultureFormat(m_valueSet.Value1)
                            .Font = font
                            .Color = color
                        End With
                    Case "value2"
                        With item
                            .Text = NumberToCurrentCultureFormat(m_valueSet.Value2)
                            .Font = font
                            .Color = color
                        End With
                    Case "multiples1"
                        With item
                            .Text = m_valueSet.Multiples1
                            .Font = font
                            .Color = keyColor
                        End With
                    Case "multiples2"
                        With item
                            .Text = m_valueSet.Multiples2
                            .Font = font
                            .Color = keyColor
                        End With
                    Case "solution"
                        With item
                            .Text = m_valueSet.Solution
                            .Font = font
                            .Color = keyColor
                        End With
                    Case Else
                End Select
                ' Runs for every key, including unmatched ones, so each label's Width and Height
                ' match its current text and font.
                item.CalculateDimensions()
            Next

            For Each item In m_lines
                item.Color = color
            Next

            ' The wider of the two values sets the value column width; with widths 30 and 20 the
            ' column is 30.
            If m_labels("value1").Width > m_labels("value2").Width Then
                _maxValuesWidth = m_labels("value1").Width
            Else
                _maxValuesWidth = m_labels("value2").Width
            End If

            If m_labels("multiples1").Width > m_labels("multiples2").Width Then
                _maxMultiplesWidth = m_labels("multiples1").Width
            Else
                _maxMultiplesWidth = m_labels("multiples2").Width
            End If

            _maxSolutionWidth = m_labels("solution").Width
        End Sub

        ''' <summary>
        ''' Width must be computed before height only in the sense that both read the widths and
        ''' heights already measured by RefreshStructureFormat.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End Sub

        ''' <summary>
        ''' Forces both multiples labels to the full available width less the numbering area and
        ''' recomputes their heights, so long lists wrap onto more rows. Both widths become equal,
        ''' so the max is that width; the inner width is then rebuilt from it.
        ''' </summary>
        Public Overrides Sub ReCalculateDimensions(newWidth As Integer)
            m_labels("multiples1").Width = newWidth - ExerciseNumberingAreaWidth
            m_labels("multiples1").CalculateHeight()

            m_labels("multiples2").Width = newWidth - ExerciseNumberingAreaWidth
            m_labels("multiples2").CalculateHeight()

            If m_labels("multiples1").Width > m_labels("multiples2").Width Then
                _maxMultiplesWidth = m_labels("multiples1").Width
            Else
                _maxMultiplesWidth = m_labels("multiples2").Width
            End If

            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End Sub

        Private Sub CalculateInnerWidthHorizontal()
            ' Calculate the inner width
            Dim width As Integer = 4 + _maxValuesWidth + 15 + _maxMultiplesWidth + 15 + _maxSolutionWidth
            InnerWidth = width
            OuterWidth = width + ExerciseNumberingAreaWidth
        End Sub

        Private Sub CalculateInnerHeightHorizontal()
            ' The two multiples rows are stacked, and each value sits level with its own row, so
            ' the exercise height is the sum of the two multiples label heights.
            InnerHeight = m_labels("multiples1").Height + m_labels("multiples2").Height
        End Sub

        Public Overrides Function AcquireAnswerLabelWidth() As Integer
            Return m_labels("solution").Width
        End Function

        ''' <summary>
        ''' Creates one line per row of each multiples label, so it needs measured heights and the
        ''' value label color set by RefreshStructureFormat. The loop runs from 0 to the row count,
        ''' making one line more than the integer quotient: with a multiples height of 60 and a
        ''' solution height of 19, rowHeight is 20, 60 \ 20 = 3 and four lines are made. Lines are
        ''' created with only a color, so SetAnswerLineOptions and both SetLocation methods must run
        ''' afterwards to style and place them.
        ''' </summary>
        Public Sub CreateExpandedLines()
            m_expandedLines1.Clear()
            m_expandedLines2.Clear()

            Dim rowHeight As Integer = m_labels("solution").Height + 1
            Dim numberOfRows As Integer = m_labels("multiples1").Height \ rowHeight

            Dim myXLine As XLine
            For index As Integer = 0 To numberOfRows
                myXLine = New XLine
                With myXLine
                    .Color = m_labels("value1").Color
                End With
                m_expandedLines1.Add(myXLine)
            Next

            numberOfRows = m_labels("multiples2").Height \ rowHeight
            For index As Integer = 0 To numberOfRows
                myXLine = New XLine
                With myXLine
                    .Color = m_labels("value1").Color
                End With
                m_expandedLines2.Add(myXLine)
            Next
        End Sub

        ''' <summary>
        ''' The value column's right edge is at left + numbering area + 4 + widest value, and each
        ''' value's Left is that edge less its own width. With widths 30 and 20, value2 starts 10
        ''' pixels right of value1 and both end together.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)

            Dim xPos As Integer = left + ExerciseNumberingAreaWidth + 4 + _maxValuesWidth
            m_labels("value1").Left = xPos - m_labels("value1").Width
            m_labels("value2").Left = xPos - m_labels("value2").Width

            xPos += 15
            m_labels("multiples1").Left = xPos
            m_labels("multiples2").Left = xPos

            ' The answer column starts after the full multiples width plus a 15 pixel gap, and its
            ' line spans the cached answer width.
            xPos += _maxMultiplesWidth + 15
            m_labels("solution").Left = xPos
            m_lines("solution").X1 = m_labels("solution").Left
            m_lines("solution").X2 = m_labels("solution").Left + _maxSolutionWidth

            ' Ruled lines span the full multiples column width, not each row's text width.
            For Each myXLine As XLine In m_expandedLines1
                myXLine.X1 = m_labels("multiples1").Left
                myXLine.X2 = m_labels("multiples1").Left + _maxMultiplesWidth
            Next

            For Each myXLine In m_expandedLines2
                myXLine.X1 = m_labels("multiples2").Left
                myXLine.X2 = m_labels("multiples2").Left + _maxMultiplesWidth
            Next
        End Sub

        ''' <summary>
        ''' The second value and second multiples row start below the whole first multiples label,
        ''' so a wrapped first list pushes the second pair down. The answer line is placed at the
        ''' bottom edge of the solution label.
        ''' </summary>
        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            MyBase.SetLocationTop(top)

            m_labels("value1").Top = top
            m_labels("value2").Top = top + m_labels("multiples1").Height
            m_labels("multiples1").Top = top
            m_labels("multiples2").Top = top + m_labels("multiples1").Height

            m_labels("solution").Top = top
            m_lines("solution").Y1 = m_labels("solution").Top + m_labels("solution").Height
            m_lines("solution").Y2 = m_labels("solution").Top + m_labels("solution").Height

            ' The lines are spaced at the solution label height, the height of one row of the
            ' wrapped multiples, each under its row.
            Dim rowHeight As Integer = m_labels("solution").Height
            Dim yPos As Integer = top + rowHeight
            For Each myXLine As XLine In m_expandedLines1
                myXLine.Y1 = yPos
                myXLine.Y2 = yPos
                yPos += rowHeight
            Next

            ' The second set of lines starts under the first row of the second multiples label.
            yPos = m_labels("multiples2").Top + rowHeight
            For Each myXLine As XLine In m_expandedLines2
                myXLine.Y1 = yPos
                myXLine.Y2 = yPos
                yPos += rowHeight
            Next
        End Sub

        ''' <summary>
        ''' Recolors only the answer labels; the lines keep the colors set by SetAnswerLineOptions.
        ''' </summary>
        Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
            m_labels("solution").Color = keyColor
            m_labels("multiples1").Color = keyColor
            m_labels("multiples2").Color = keyColor
        End Sub

        ''' <summary>
        ''' Opens the editor with the current values; on OK, a blank text box keeps that value
        ''' unchanged, and the solution and multiples are recalculated. Returns True only on OK, and
        ''' the dialog is disposed either way by the Using block.
        ''' </summary>
        Public Overrides Function Edit() As Boolean
            Using myLowestCommonMultipleEditor As New LowestCommonMultipleEditor

            With myLowestCommonMultipleEditor
                .GroupBox1.Text = ExerciseNumber.Text
                .TextBox1.Text = m_valueSet.Value1
                .TextBox2.Text = m_valueSet.Value2
            End With

            Dim myDialogResult As DialogResult = myLowestCommonMultipleEditor.ShowDialog()

            If myDialogResult = Windows.Forms.DialogResult.OK Then
                ' Acquire the data generated in the dialog box
                With myLowestCommonMultipleEditor
                    If .TextBox1.Text <> String.Empty Then
                        m_valueSet.Value1 = CInt(.TextBox1.Text)
                    End If
                    If .TextBox2.Text <> String.Empty Then
                        m_valueSet.Value2 = CInt(.TextBox2.Text)
                    End If
                End With

                m_valueSet.CalculateSolution()

                Return True
            Else
                Return False
            End If
            End Using
        End Function

        Public Overrides Function AcquireStringSolution() As String
            Return m_valueSet.Solution
        End Function

        ''' <summary>
        ''' Applies the same visibility, color, dash style and width to the answer line and to every
        ''' ruled row line that exists at the time of the call.
        ''' </summary>
        Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As AnswerLineProperties)
            m_lines("solution").Visible = answerLineOptions.MyAnswerLineVisibility
            m_lines("solution").Color = answerLineOptions.MyAnswerLineColor
            m_lines("solution").DashStyle = answerLineOptions.MyAnswerLineDashStyle
            m_lines("solution").Width = answerLineOptions.MyAnswerLineWidth

            For Each myLine As XLine In m_expandedLines1
                myLine.Visible = answerLineOptions.MyAnswerLineVisibility
                myLine.Color = answerLineOptions.MyAnswerLineColor
                myLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
                myLine.Width = answerLineOptions.MyAnswerLineWidth
            Next

            For Each myLine As XLine In m_expandedLines2
                myLine.Visible = answerLineOptions.MyAnswerLineVisibility
                myLine.Color = answerLineOptions.MyAnswerLineColor
                myLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
                myLine.Width = answerLineOptions.MyAnswerLineWidth
            Next
        End Sub

        ''' <summary>
        ''' Shifts every label and line by the same amount, keeping their relative layout; the base
        ''' call moves the inherited parts.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)

            For Each myLabel In m_labels
                myLabel.Left = myLabel.Left + leftAdjustment
            Next

            For Each myLine In m_lines
                myLine.X1 = myLine.X1 + leftAdjustment
                myLine.X2 = myLine.X2 + leftAdjustment
            Next

            For Each myLine In m_expandedLines1
                myLine.X1 = myLine.X1 + leftAdjustment
                myLine.X2 = myLine.X2 + leftAdjustment
            Next

            For Each myLine In m_expandedLines2
                myLine.X1 = myLine.X1 + leftAdjustment
                myLine.X2 = myLine.X2 + leftAdjustment
            Next
        End Sub

        Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)

            For Each myLabel In m_labels
                myLabel.Top = myLabel.Top + topAdjustment
            Next

            For Each myLine In m_lines
                myLine.Y1 = myLine.Y1 + topAdjustment
                myLine.Y2 = myLine.Y2 + topAdjustment
            Next

            For Each myLine In m_expandedLines1
                myLine.Y1 = myLine.Y1 + topAdjustment
                myLine.Y2 = myLine.Y2 + topAdjustment
            Next

            For Each myLine In m_expandedLines2
                myLine.Y1 = myLine.Y1 + topAdjustment
                myLine.Y2 = myLine.Y2 + topAdjustment
            Next
        End Sub

        ''' <summary>
        ''' MemberwiseClone copies the collection and value set references, so each is replaced here
        ''' with its own Clone result, as is the exercise number label, instead of being left as a
        ''' reference shared with the original.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim clonedObj As LowestCommonMultipleExercise = DirectCast(MemberwiseClone(), LowestCommonMultipleExercise)

            clonedObj.m_labels = DirectCast(m_labels.Clone(), XLabelCollection)
            clonedObj.m_lines = DirectCast(m_lines.Clone(), XLineCollection)
            clonedObj.m_expandedLines1 = DirectCast(m_expandedLines1.Clone(), XLineCollection)
            clonedObj.m_expandedLines2 = DirectCast(m_expandedLines2.Clone(), XLineCollection)
            clonedObj.m_valueSet = DirectCast(m_valueSet.Clone(), LowestCommonMultipleValueSet)

            clonedObj.ExerciseNumber = DirectCast(ExerciseNumber.Clone, XLabel)

            Return clonedObj
        End Function

        ''' <summary>
        ''' Values and the exercise number are always drawn, while the multiples and the answer
        ''' appear only when drawKey is set. Lines are drawn whenever they are visible, regardless
        ''' of drawKey.
        ''' </summary>
        Public Overrides Sub Draw(graphics As Graphics,
                          offsetLeft As Integer, offsetTop As Integer, zoom As Single,
                          myStringFormat As StringFormat,
                          drawKey As Boolean, toPrinter As Boolean)
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            For Each item In m_labels
                Select Case item.Key
                    Case "solution", "multiples1", "multiples2"
                        If drawKey Then
                            item.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                        End If
                    Case Else
                        item.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End Select
            Next

            For Each myXLine As XLine In m_lines
                If myXLine.Visible Then
                    myXLine.Draw(graphics, offsetLeft, offsetTop, zoom)
                End If
            Next

            For Each myXLine As XLine In m_expandedLines1
                If myXLine.Visible Then
                    myXLine.Draw(graphics, offsetLeft, offsetTop, zoom)
                End If
            Next

            For Each myXLine As XLine In m_expandedLines2
                If myXLine.Visible Then
                    myXLine.Draw(graphics, offsetLeft, offsetTop, zoom)
                End If
            Next
        End Sub

        Public Overrides Function WriteXml(writer As XmlWriter) As XmlWriter
            Return Nothing
        End Function
#End Region

#Region "Public Properties"
        Private _maxValuesWidth As Integer
        Public Property MaxValuesWidth As Integer
            Get
                Return _maxValuesWidth
            End Get
            Set(value As Integer)
                _maxValuesWidth = value
            End Set
        End Property

        Private _maxMultiplesWidth As Integer
        Public Property MaxMultiplesWidth As Integer
            Get
                Return _maxMultiplesWidth
            End Get
            Set(value As Integer)
                _maxMultiplesWidth = value
            End Set
        End Property

        Private _maxSolutionWidth As Integer
        Public Property MaxSolutionWidth As Integer
            Get
                Return _maxSolutionWidth
            End Get
            Set(value As Integer)
                _maxSolutionWidth = value
            End Set
        End Property

#End Region
    End Class

    ''' <summary>
    ''' Holds the two input values and the strings derived from them; only the values are written to
    ''' and read from XML.
    ''' </summary>
    Public Class LowestCommonMultipleValueSet
        Implements ICloneable

#Region "Private Fields"
#End Region

#Region "Constructors"
        Public Sub New()

        End Sub
#End Region

#Region "Public Properties"
        Private _value1 As Integer
        Public Property Value1 As Integer
            Get
                Return _value1
            End Get
            Set(value As Integer)
                _value1 = value
            End Set
        End Property

        Private _value2 As Integer
        Public Property Value2 As Integer
            Get
                Return _value2
            End Get
            Set(value As Integer)
                _value2 = value
            End Set
        End Property

        Private _multiples1 As String
        Public Property Multiples1 As String
            Get
                Return _multiples1
            End Get
            Set(value As String)
                _multiples1 = value
            End Set
        End Property

        Private _multiples2 As String
        Public Property Multiples2 As String
            Get
                Return _multiples2
            End Get
            Set(value As String)
                _multiples2 = value
            End Set
        End Property

        Private _solution As String
        Public Property Solution As String
            Get
                Return _solution
            End Get
            Set(value As String)
                _solution = value
            End Set
        End Property

        Private _numberOfMultiples As Integer
        ''' <summary>
        ''' Caps how many multiples of each value are listed; left at zero, both multiples strings
        ''' come out empty.
        ''' </summary>
        Public Property NumberOfMultiples As Integer
            Get
                Return _numberOfMultiples
            End Get
            Set(value As Integer)
                _numberOfMultiples = value
            End Set
        End Property
#End Region

#Region "Methods"
        ''' <summary>
        ''' Computes the LCM first because it bounds both multiples lists: each list stops at the
        ''' last multiple not greater than the LCM.
        ''' </summary>
        Public Sub CalculateSolution()
            Dim lowestCommonMultiple As Integer = LCM(Me.Value1, Me.Value2)
            Me.Solution = NumberToCurrentCultureFormat(lowestCommonMultiple)

            Me.Multiples1 = AcquireMultiples(Me.Value1, Me.NumberOfMultiples, lowestCommonMultiple)
            Me.Multiples2 = AcquireMultiples(Me.Value2, Me.NumberOfMultiples, lowestCommonMultiple)
        End Sub

        ''' <summary>
        ''' For each multiple of value1 in ascending order, steps through multiples of value2 until
        ''' one passes it; the first exact match is the LCM. For 4 and 6: 4 against 6 stops, 8
        ''' against 6 and 12 stops, and 12 matches 12, so 12 is returned. Each search is bounded to
        ''' 10000 multiples, and 0 is returned if no match is found in that range.
        ''' </summary>
        Private Shared Function LCM(value1 As Integer, value2 As Integer) As Integer
            Dim x_ As Integer = value1
            Dim y_ As Integer = value2
            For iInf As Integer = 1 To 10000
                x_ = value1 * iInf
                For jInf As Integer = 1 To 10000
                    y_ = value2 * jInf
                    If (y_ > x_) Then Exit For
                    If (y_ = x_) Then Return y_
                Next
            Next
            Return 0
        End Function

        ''' <summary>
        ''' Lists value, 2×value and so on, up to numberOfMultiples terms, stopping before the first
        ''' one that exceeds the LCM. For value 4, LCM 12 and a cap of 10, the list holds 4, 8 and
        ''' 12, joined with commas.
        ''' </summary>
        Private Shared Function AcquireMultiples(value As Integer, numberOfMultiples As Integer,
                                                 lowestCommonMultiple As Integer) As String
            Dim currentMultiple As Integer
            Dim myStringBuilder As New StringBuilder

            For index As Integer = 1 To numberOfMultiples
                currentMultiple = value * index
                If currentMultiple > lowestCommonMultiple Then
                    Return myStringBuilder.ToString
                Else
                    If index = 1 Then
                        myStringBuilder.Append(NumberToCurrentCultureFormat(currentMultiple))
                    Else
                        myStringBuilder.Append(", " & NumberToCurrentCultureFormat(currentMultiple))
                    End If
                End If
            Next

            Return myStringBuilder.ToString
        End Function

        ''' <summary>
        ''' Writes only the two values, in invariant culture, as attributes of a valueSet element;
        ''' Solution and the multiples strings are not stored and come from CalculateSolution.
        ''' </summary>
        Public Function WriteXml(writer As XmlWriter) As XmlWriter
            If writer Is Nothing = False Then
                writer.WriteStartElement("valueSet")

                writer.WriteAttributeString("value1", Me.Value1.ToString(Globalization.CultureInfo.InvariantCulture))
                writer.WriteAttributeString("value2", Me.Value2.ToString(Globalization.CultureInfo.InvariantCulture))

                writer.WriteEndElement()
            End If

            Return writer
        End Function

        ''' <summary>
        ''' Reads attributes by position, so the first is taken as Value1 and the next as Value2,
        ''' matching the order WriteXml writes them. The derived strings are not updated here.
        ''' </summary>
        Public Sub ReadXml(iterator As XPathNodeIterator)
            If iterator Is Nothing = False Then
                iterator.Current.MoveToFirstAttribute()
                Me.Value1 = IntegerStringToInvariantInteger(iterator.Current.Value)

                iterator.Current.MoveToNextAttribute()
                Me.Value2 = IntegerStringToInvariantInteger(iterator.Current.Value)
            End If
        End Sub

        ''' <summary>
        ''' A memberwise copy is enough because every field is an Integer or a String.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim clonedObj As LowestCommonMultipleValueSet = DirectCast(MemberwiseClone(), LowestCommonMultipleValueSet)

            Return clonedObj
        End Function
#End Region
    End Class
End Namespace
