' Lays out and draws one equivalent-fractions exercise as a row of fraction labels separated by
' equivalence symbols. CreateStructure builds one XFractionLabel per fraction in ValueSet and a
' symbol label between each neighbouring pair, so _labels(i) sits to the right of
' DisplayFractions(i). UpdateValues writes the numbers, RefreshStructureFormat applies fonts,
' colours and hidden flags, and CalculateDimensions measures the labels. The SetLocation and
' AdjustLocation methods then place and shift the labels, and Edit lets the user change the base
' fraction and rebuilds the row's values from it.
Option Explicit On
Option Infer Off
Option Strict On

Imports Telerik.WinControls.UI

Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.MyCollections

Imports ZallaLor.MathResourceStudio7.My.Resources
Imports System

Namespace Fractions
    Public Class EquivalentFractionsExercise
        Inherits Exercise

#Region "Members"

        Private _labels As New XLabelCollection
        ''' <summary>
        ''' Parallel to ValueSet.Fractions by index; UpdateValues and RefreshStructureFormat rely on
        ''' this.
        ''' </summary>
        Private DisplayFractions As New TCollection(Of XFractionLabel)
        Private _valueSet As New EquivalentFractionsValueSet

#End Region 'Members

#Region "Properties"

        Friend Property ValueSet() As EquivalentFractionsValueSet

            Get
                Return _valueSet
            End Get
            Set(value As EquivalentFractionsValueSet)
                _valueSet = value
            End Set
        End Property

#End Region 'Properties

#Region "Methods"

        Public Sub New(valueSet As EquivalentFractionsValueSet)
            ' Keeps the passed value set itself, replacing the empty one created by the field
            ' initializer.
            Me.ValueSet = valueSet
        End Sub

        Public Overrides Sub CreateStructure()
            Dim wholeNumberLabel As XFractionLabel
            Dim equivalentLabel As XLabel

            'clear out old collections, if any...
            _labels.Clear()
            DisplayFractions.Clear()

            'Create the objects, but do not assign the values until need refresh vis a vis Font Change or Update...
            For I As Integer = 0 To (ValueSet.Fractions.Count - 1)
                wholeNumberLabel = New XFractionLabel
                DisplayFractions.Add(wholeNumberLabel)

                ' determine if a "=" symbol should be added
                If I < ValueSet.Fractions.Count - 1 Then
                    ' Symbols go only between fractions, so n fractions get n - 1 symbols; for
                    ' example, 3 fractions get 2 symbols.
                    equivalentLabel = New XLabel
                    _labels.Add(equivalentLabel)
                End If
            Next

            ' set the values...
            UpdateValues(ValueSet)
        End Sub

        ''' <summary>
        ''' Requires DisplayFractions to hold at least as many labels as valueSet.Fractions, which
        ''' CreateStructure ensures for the same value set.
        ''' </summary>
        Public Sub UpdateValues(valueSet As EquivalentFractionsValueSet)

            Dim numerator As Long
            Dim denominator As Long
            Dim cardinalNumber As Long

            Dim tempFraction As Fraction
            For Index As Integer = 0 To valueSet.Fractions.Count - 1
                tempFraction = valueSet.Fractions(Index)
                numerator = tempFraction.Numerator
                denominator = tempFraction.Denominator
                cardinalNumber = tempFraction.CardinalNumber
                Me.DisplayFractions(Index).SetValues(numerator, denominator, cardinalNumber)
            Next

        End Sub

        Public Sub RefreshStructureFormat(font As Font, reducedFont As Font, color As Color, keyColor As Color)

            ' refresh formats...
            For Each fraction As XFractionLabel In DisplayFractions
                fraction.Update(font, reducedFont, color, keyColor)
            Next
            ' set the number to hide...
            For Index As Integer = 0 To ValueSet.Fractions.Count - 1
                ' Hidden flags are copied on every refresh, so flags recomputed by SetHiddenValues
                ' appear the next time the exercise is refreshed.
                Me.DisplayFractions(Index).HideDenominator = ValueSet.Fractions(Index).HiddenDenominator
                Me.DisplayFractions(Index).HideNumerator = ValueSet.Fractions(Index).HiddenNumerator
            Next

            ' equality symbol is stored in the label object array
            For Each equivalentLabel As XLabel In _labels
                ' Symbols use the full font, not the reduced one.
                equivalentLabel.Text = SymbolEquivalent
                equivalentLabel.Font = font
                equivalentLabel.Alignment = StringAlignment.Center
                equivalentLabel.Color = color
            Next

        End Sub

        Public Overrides Sub CalculateDimensions()

            For Each fraction As XFractionLabel In DisplayFractions
                fraction.CalculateDimensions()
            Next

            For Each equivalentLabel As XLabel In _labels
                equivalentLabel.CalculateDimensions()
            Next

            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End Sub

        Private Sub CalculateInnerWidthHorizontal()
            ' refresh with zero values...
            Dim tempWidth As Integer
            'First... Increase width for initial gap between left boundary and the first item
            tempWidth = tempWidth + 2

            ' Adds a leading 2, then 2 before each fraction and 2 before each symbol. Three
            ' fractions 20 wide with symbols 10 wide give 2 + 34 + 34 + 22 = 92.
            For Index As Integer = 0 To DisplayFractions.Count - 1
                tempWidth = tempWidth + 2
                tempWidth = tempWidth + DisplayFractions(Index).Width
                If Index < DisplayFractions.Count - 1 Then
                    tempWidth = tempWidth + 2
                    tempWidth = tempWidth + _labels(Index).Width
                End If
            Next

            InnerWidth = tempWidth
            ' OuterWidth adds the exercise numbering area to the inner width.
            OuterWidth = tempWidth + ExerciseNumberingAreaWidth
        End Sub

        Private Sub CalculateInnerHeightHorizontal()
            ' The height is taken from the first fraction alone, so at least one fraction must
            ' exist.
            InnerHeight = DisplayFractions(0).Height
        End Sub

        Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)

            Dim labelLeft As Integer = left
            ' Labels start after the numbering area plus a gap of 4, and each fraction is followed
            ' by a gap of 2 and then its symbol. A left of 10 with a numbering area 30 wide puts
            ' the first fraction at 44.
            labelLeft += ExerciseNumberingAreaWidth + 4

            For Index As Integer = 0 To DisplayFractions.Count - 1
                DisplayFractions(Index).SetHorizontalLeft(labelLeft)
                labelLeft = labelLeft + DisplayFractions(Index).Width + 2

                If Index < DisplayFractions.Count - 1 Then
                    _labels(Index).Left = labelLeft
                    labelLeft = labelLeft + _labels(Index).Width
                End If
            Next

        End Sub

        Public Overrides Sub SetLocationTop(top As Integer)
            MyBase.SetLocationTop(top)

            Dim labelTop As Integer
            For Index As Integer = 0 To DisplayFractions.Count - 1
                DisplayFractions(Index).SetLocationTop(top)

                If Index < DisplayFractions.Count - 1 Then
                    ' Centres the symbol on the fraction's height using integer halves: a fraction
                    ' 40 high and a symbol 16 high give top + 20 - 8 = top + 12.
                    labelTop = top + (DisplayFractions(Index).Height \ 2) - (_labels(Index).Height \ 2)
                    _labels(Index).Top = labelTop
                End If
            Next

        End Sub

        Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
            ' Shifts every label by the offset without recomputing the layout.
            MyBase.AdjustLocationLeft(leftAdjustment)

            For Each fraction As XFractionLabel In DisplayFractions
                fraction.AdjustLocationLeft(leftAdjustment)
            Next

            For Each equal As XLabel In _labels
                equal.Left += leftAdjustment
            Next

        End Sub

        Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)

            For Each fraction As XFractionLabel In DisplayFractions
                fraction.AdjustLocationTop(topAdjustment)
            Next

            For Each equal As XLabel In _labels
                equal.Top += topAdjustment
            Next

        End Sub

        Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
            ' Only fraction labels take the key colour; symbols keep the colour set in
            ' RefreshStructureFormat.
            For Each fraction As XFractionLabel In DisplayFractions
                fraction.KeyColor = keyColor
            Next
        End Sub

        Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
            'draw exercise number
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

            'draw fractions
            For Each fraction As XFractionLabel In DisplayFractions
                fraction.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next

            'draw equal signs
            For Each equal As XLabel In _labels
                equal.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next

        End Sub

        Public Overrides Function AcquireStringSolution() As String
            ' The answer string comes from the value set, and EditItem stores it in the answer
            ' bank after an edit.
            Return ValueSet.AcquireFormattedSolution()
        End Function

        Public Overrides Function Edit() As Boolean
            ' On OK the base fraction is replaced, the equivalents are regenerated, hidden flags
            ' are reapplied before the labels are rewritten, and the solution is recalculated.
            ' NumberOfEquivalents is unchanged, so the existing labels still line up, and Cancel
            ' leaves the value set as it was.
            Using editor As New EquivalentFractionsEditor
            editor.GroupBox1.Text = ExerciseNumber.Text

            editor.Setup(ValueSet.BaseFraction)
            Dim result As DialogResult = editor.ShowDialog()

            If result = DialogResult.OK Then
                ValueSet.BaseFraction = editor.AcquireEditedValues
                ValueSet.AddEquivalents()
                ValueSet.SetHiddenValues()
                UpdateValues(ValueSet)
                CalculateSolution()
                Return True
            Else
                Return False
            End If
            End Using
        End Function

        Public Overrides Function Clone() As Object
            ' MemberwiseClone would share the label collections and _valueSet, so they are
            ' replaced, and an edit to the clone leaves the original's value set as it was.
            Dim exercise As EquivalentFractionsExercise = CType(MyBase.MemberwiseClone, EquivalentFractionsExercise)

            Dim newFractions As New TCollection(Of XFractionLabel)
            For Each fraction As XFractionLabel In DisplayFractions
                newFractions.Add(CType(fraction.Clone, XFractionLabel))
            Next
            exercise.DisplayFractions = newFractions

            exercise._labels = CType((_labels.Clone), XLabelCollection)
            exercise.ExerciseNumber = CType((Me.ExerciseNumber.Clone), XLabel)
            exercise._valueSet = CType(_valueSet.Clone, EquivalentFractionsValueSet)

            Return exercise
        End Function

        Public Overrides Function WriteXml(writer As Xml.XmlWriter) As Xml.XmlWriter
            Return Nothing
        End Function

#End Region 'Methods

    End Class
End Namespace
