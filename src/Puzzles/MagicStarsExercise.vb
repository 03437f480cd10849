' Holds a magic star puzzle as one exercise: a star figure plus a label pair that shows the magic
' number, either openly or only in the answer key. MagicStarsValueSet owns the inner and outer
' ring numbers and the magic number, and MagicStarNumber is one ring entry with a hint flag. The
' exercise needs CreateStructure, then RefreshStructureFormat, then CalculateDimensions, then
' SetLocationLeft and SetLocationTop, because sizing reads label and star sizes that formatting
' sets. Drawing and the answer-block methods read the positions set by those placement calls.
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports System.ComponentModel
Imports System.Xml.XPath

Namespace Puzzles

    Public Class MagicStarsExercise
        Inherits Items.Exercise

        ''' <summary>
        ''' The star figure, built once in CreateStructure and restyled with the ring values on each
        ''' RefreshStructureFormat.
        ''' </summary>
        Private MyMagicStar As New MagicStar
        ''' <summary>
        ''' Caption drawn under the star; AnswerLabel sits directly to its right on the same
        ''' baseline.
        ''' </summary>
        Private MagicNumberLabel As New XLabel
        Private AnswerLabel As New XLabel
        ''' <summary>
        ''' Remembered from RefreshStructureFormat so that Draw and ApplyKeyColorChange know whether
        ''' the answer is always visible or belongs to the key.
        ''' </summary>
        Private m_showMagicNumber As Boolean
        ''' <summary>
        ''' Last column width passed to SetLocationLeft, reused when the exercise is re-placed
        ''' without its numbering area.
        ''' </summary>
        Private m_currentColumnWidth As Integer

        Friend Property ValueSet As MagicStarsValueSet

        Public Sub New(valueSet As MagicStarsValueSet)
            Me.ValueSet = valueSet
        End Sub

        Public Overrides Sub CreateStructure()
            MyMagicStar.Build()
        End Sub

        ''' <summary>
        ''' Pushes font, colours and ring values into the star and both labels, measuring each label
        ''' as it goes so that CalculateDimensions has current widths. A missing font falls back to
        ''' a 12-point sans-serif font. When the magic number is hidden, AnswerLabel takes the key
        ''' colour so that it matches the other key content.
        ''' </summary>
        Public Sub RefreshStructureFormat(ByVal myFont As Font, ByVal myColor As Color, ByVal keyColor As Color, ByVal starSize As Integer, ByVal magicNumberLabelText As String, showMagicNumber As Boolean)
            If myFont Is Nothing Then
                myFont = FontUtilities.GetFullStyleSansSerifFont(12)
            End If
            Me.Color = myColor
            m_showMagicNumber = showMagicNumber
            MyMagicStar.Refresh(myFont, myColor, keyColor, starSize, String.Empty, ValueSet.InnerRingValues, ValueSet.OuterRingValues)
            MagicNumberLabel.Text = magicNumberLabelText
            MagicNumberLabel.Font = myFont
            MagicNumberLabel.CalculateDimensions()
            MagicNumberLabel.Color = myColor
            MagicNumberLabel.Alignment = StringAlignment.Near
            AnswerLabel.Text = CStr(ValueSet.MagicNumber)
            AnswerLabel.Font = myFont
            AnswerLabel.CalculateDimensions()
            If m_showMagicNumber Then
                AnswerLabel.Color = myColor
            Else
                AnswerLabel.Color = keyColor
            End If
            AnswerLabel.Alignment = StringAlignment.Near
        End Sub

        ''' <summary>
        ''' Width is the larger of the two labels side by side and the star. For example, labels of
        ''' 60 and 20 beside a star 150 wide give an inner width of 150, and the outer width adds
        ''' the numbering area. Height stacks the star, an 8-unit gap and the caption;
        ''' SetLocationTop uses the same 8-unit gap.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            Dim myWidth As Integer = MagicNumberLabel.Width + AnswerLabel.Width
            If myWidth < MyMagicStar.Width Then
                myWidth = MyMagicStar.Width
            End If
            InnerWidth = myWidth
            OuterWidth = myWidth + ExerciseNumberingAreaWidth
            InnerHeight = MyMagicStar.Height + 8 + MagicNumberLabel.Height
        End Sub

        ''' <summary>
        ''' Shifts the star and labels right by the numbering area so the exercise number has room
        ''' at the left edge.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)
            m_currentColumnWidth = columnWidth
            MyMagicStar.SetLocationLeft(left + ExerciseNumberingAreaWidth)
            MagicNumberLabel.Left = left + ExerciseNumberingAreaWidth
            AnswerLabel.Left = left + ExerciseNumberingAreaWidth + MagicNumberLabel.Width
        End Sub

        ' If we're only drawing the answer block, then we return the exercise without the room for the left numbering area.
        Public Sub SetLocationLeftNoNumberingArea(ByVal left As Integer)
            MyBase.SetLocationLeft(left, m_currentColumnWidth)
            MyMagicStar.SetLocationLeft(left)
            MagicNumberLabel.Left = left
            AnswerLabel.Left = left + MagicNumberLabel.Width
        End Sub

        ''' <summary>
        ''' The labels are placed 8 units below the star's bottom edge, matching the gap counted in
        ''' CalculateDimensions.
        ''' </summary>
        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            MyBase.SetLocationTop(top)
            MyMagicStar.SetLocationTop(Me.Top)
            MagicNumberLabel.Top = top + MyMagicStar.Height + 8
            AnswerLabel.Top = top + MyMagicStar.Height + 8
        End Sub

        ''' <summary>
        ''' Only recolours AnswerLabel when it is hidden, because a visible answer keeps the normal
        ''' colour.
        ''' </summary>
        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
            MyMagicStar.RefreshKeyColor(keyColor)
            If Not m_showMagicNumber Then AnswerLabel.Color = keyColor
        End Sub

        Public Overrides Function Edit() As Boolean
            ShowNoEditorMessage()
            Return False
        End Function

        ''' <summary>
        ''' Returns Nothing, so no text answer is offered for this exercise.
        ''' </summary>
        Public Overrides Function AcquireStringSolution() As String
            Return Nothing
        End Function

        ''' <summary>
        ''' Moves every part by the same amount so their relative layout stays as placed.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)
            MyMagicStar.AdjustLocationLeft(leftAdjustment)
            MagicNumberLabel.Left += leftAdjustment
            AnswerLabel.Left += leftAdjustment
        End Sub

        Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)
            MyMagicStar.AdjustLocationTop(topAdjustment)
            MagicNumberLabel.Top += topAdjustment
            AnswerLabel.Top += topAdjustment
        End Sub

        ''' <summary>
        ''' Moves the exercise to the origin with no numbering area, so the answer image starts at
        ''' 0,0. This overwrites the on-page positions until SetLocationLeft and SetLocationTop run
        ''' again. Width adds 6 units of padding; height is the inner height unchanged.
        ''' </summary>
        Public Overrides Function AcquireImageSolutionSize() As CumulativeAnswerBlockSizingInfo
            SetLocationLeftNoNumberingArea(0)
            SetLocationTop(0)
            Dim myWidth As Integer = Me.InnerWidth + 6
            Dim myHeight As Integer = Me.InnerHeight
            Dim info As New CumulativeAnswerBlockSizingInfo(myWidth, myHeight, True, 0, False)
            Return info
        End Function

        ''' <summary>
        ''' Draws at zero offset and zoom 1, relying on AcquireImageSolutionSize having moved the
        ''' parts to the origin first.
        ''' </summary>
        Public Overrides Sub AcquireImageSolution(myGraphics As Graphics)
            Using stringFormat As New StringFormat()
            Dim drawKey As Boolean = True
            DrawForAnswerBlock(myGraphics, 0, 0, 1.0F, stringFormat, drawKey, False)
            End Using
        End Sub

        ''' <summary>
        ''' MemberwiseClone shares the reference fields, so each one is replaced with its own clone
        ''' to keep the copy's layout and values separate from the original.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim newMagicStarsExercise As MagicStarsExercise = CType(MemberwiseClone(), MagicStarsExercise)
            newMagicStarsExercise.ValueSet = CType(ValueSet.Clone, MagicStarsValueSet)
            newMagicStarsExercise.ExerciseNumber = CType(ExerciseNumber.Clone, XLabel)
            newMagicStarsExercise.MyMagicStar = CType(MyMagicStar.Clone, MagicStar)
            newMagicStarsExercise.MagicNumberLabel = CType(MagicNumberLabel.Clone, XLabel)
            newMagicStarsExercise.AnswerLabel = CType(AnswerLabel.Clone, XLabel)
            Return newMagicStarsExercise
        End Function

        ''' <summary>
        ''' The answer label is drawn when the magic number is shown openly, or when the key is
        ''' being drawn; the star decides for itself what it draws with drawKey.
        ''' </summary>
        Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            MyMagicStar.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            MagicNumberLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            If m_showMagicNumber Then
                AnswerLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Else
                If drawKey Then
                    AnswerLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Unlike Draw, skips the exercise number and always draws the answer, because the answer
        ''' block shows the solution.
        ''' </summary>
        Public Sub DrawForAnswerBlock(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
            MyMagicStar.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            MagicNumberLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            AnswerLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        End Sub

        ''' <summary>
        ''' Returns Nothing, so nothing is written for this exercise itself.
        ''' </summary>
        Public Overrides Function WriteXml(writer As Xml.XmlWriter) As Xml.XmlWriter
            'No implementation.
            Return Nothing
        End Function

    End Class

    ''' <summary>
    ''' One number on the star, flagged when it is given to the solver as a hint.
    ''' </summary>
    Public Class MagicStarNumber
        Implements ICloneable, IWriteRead

        <Browsable(True)> Public Property Value As Integer
        <Browsable(True)> Public Property IsHint As Boolean

        ''' <summary>
        ''' Writes the element only when a writer is given, and hands the same writer back for
        ''' chaining.
        ''' </summary>
        Public Function WriteXml(myWriter As Xml.XmlWriter) As Xml.XmlWriter Implements IWriteRead.WriteXml
            If myWriter IsNot Nothing Then
                myWriter.WriteStartElement("MagicStarNumber", "http://www.zallalor.com")
                myWriter = WriteProperties(myWriter, Me, "Properties")
                myWriter.WriteEndElement()
            End If
            Return myWriter
        End Function

        Public Sub ReadXml(myIterator As XPathNodeIterator) Implements IWriteRead.ReadXml
            If myIterator IsNot Nothing Then
                ReadProperties(myIterator, Me, "Properties", False)
            End If
        End Sub

        ''' <summary>
        ''' A shallow copy is enough here because both properties are value types.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Return MemberwiseClone()
        End Function

    End Class

    ''' <summary>
    ''' Ring numbers and the magic number for one star puzzle.
    ''' </summary>
    Public Class MagicStarsValueSet
        Implements ICloneable

        <Browsable(True)> Public Property StarSize As Integer = 200
        <Browsable(True)> Public Property MagicNumber As Integer
        Public Property InnerRingValues As New TCollection(Of MagicStarNumber)
        Public Property OuterRingValues As New TCollection(Of MagicStarNumber)

        ''' <summary>
        ''' Adds outer 0, inner 0, inner 1 and outer 2. For example, the values 1, 8, 6 and 2 give a
        ''' magic number of 17. Each ring needs enough entries for those indexes, or Item fails.
        ''' </summary>
        Public Sub CalculateSolution()
            MagicNumber = OuterRingValues.Item(0).Value + InnerRingValues.Item(0).Value + InnerRingValues.Item(1).Value + OuterRingValues.Item(2).Value
        End Sub

        ''' <summary>
        ''' Gathers the inner ring first and then the outer ring into one list, clears every hint
        ''' flag, then marks the entries at the first numberOfHints positions of a scrambled list of
        ''' 12 indexes. With 5 inner and 5 outer entries, index 7 is the third outer number. Every
        ''' scrambled index must exist in the combined list, and numberOfHints must not exceed 12.
        ''' </summary>
        Public Sub SetHints(ByVal numberOfHints As Integer)
            Dim starNumber As MagicStarNumber
            Dim magicStarsCollection As New TCollection(Of MagicStarNumber)
            Dim randomNumber As Integer
            Dim scrambledNumbers As TCollection(Of Integer)
            Dim loop1 As Integer
            For loop1 = 0 To InnerRingValues.Count - 1
                starNumber = InnerRingValues.Item(loop1)
                magicStarsCollection.Add(starNumber)
            Next
            For loop1 = 0 To OuterRingValues.Count - 1
                starNumber = OuterRingValues.Item(loop1)
                magicStarsCollection.Add(starNumber)
            Next
            ' Clears every flag first so that hints from an earlier call are removed.
            For loop1 = 0 To magicStarsCollection.Count - 1
                magicStarsCollection.Item(loop1).IsHint = False
            Next
            scrambledNumbers = New TCollection(Of Integer)
            scrambledNumbers = MyMath.Utilities.GetScrambledIntegers(12)
            For loop1 = 0 To numberOfHints - 1
                randomNumber = scrambledNumbers.Item(loop1)
                magicStarsCollection.Item(randomNumber).IsHint = True
            Next
        End Sub

        ''' <summary>
        ''' Compares values position by position, as many as the given collections hold, so the
        ''' stored rings need at least that many entries. Hint flags are ignored. Two empty
        ''' collections compare equal.
        ''' </summary>
        Public Function IsEqual(innerValues As TCollection(Of MagicStarNumber), outerValues As TCollection(Of MagicStarNumber)) As Boolean
            Dim loop1 As Integer
            For loop1 = 0 To innerValues.Count - 1
                If Not InnerRingValues.Item(loop1).Value = innerValues.Item(loop1).Value Then Return False
            Next
            For loop1 = 0 To outerValues.Count - 1
                If Not OuterRingValues.Item(loop1).Value = outerValues.Item(loop1).Value Then Return False
            Next
            Return True
        End Function

        ''' <summary>
        ''' Writes the general properties and then both rings under their own names; ReadXml expects
        ''' the same names.
        ''' </summary>
        Public Function WriteXml(myWriter As Xml.XmlWriter) As Xml.XmlWriter
            If myWriter IsNot Nothing Then
                myWriter.WriteStartElement("ValueSet")
                myWriter = WriteProperties(myWriter, Me, "General")
                myWriter = InnerRingValues.WriteXml(myWriter, "InnerRingValues")
                myWriter = OuterRingValues.WriteXml(myWriter, "OuterRingValues")
                myWriter.WriteEndElement()
            End If
            Return myWriter
        End Function

        ''' <summary>
        ''' Reads the rings by the same names WriteXml uses, creating each entry under the type name
        ''' Puzzles.MagicStarNumber.
        ''' </summary>
        Public Sub ReadXml(myIterator As XPathNodeIterator)
            If myIterator IsNot Nothing Then
                ReadProperties(myIterator, Me, "General", False)
                InnerRingValues.ReadXml(myIterator, "InnerRingValues", "Puzzles.MagicStarNumber")
                OuterRingValues.ReadXml(myIterator, "OuterRingValues", "Puzzles.MagicStarNumber")
            End If
        End Sub

        ''' <summary>
        ''' MemberwiseClone copies the collection references, so a clone shares its ring collections
        ''' and their MagicStarNumber entries with the original.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Return MemberwiseClone()
        End Function

    End Class

End Namespace
