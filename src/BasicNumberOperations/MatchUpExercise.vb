Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.Properties.Common


Namespace BasicNumberOperations
Public Class MatchUpExercise : Inherits ZallaLor.MathResourceStudio7.Items.Exercise

#Region "class variables/constants"
    Private m_valueSet As new MatchUpValueSet
    Private m_matchQuestions As new TCollection(Of MatchQuestion)
    Private m_matchAnswers As new TCollection(Of MatchAnswer)
    Private m_matchUpWidth As Integer
    Private m_matchingOptions As MatchingEnumeration
    Private m_border As System.Drawing.Rectangle
    Private m_padding As Integer = 4
    Private m_matchItemSpacing As Integer = 8
#End Region 

#Region "constructor"
    ''' <summary>
    ''' This constructor is called when an exercise properties
    ''' dialog is canceled with an exercise already added.
    ''' </summary>
    ''' <param name="valueSet"></param>
    ''' <remarks>April 10, 2011 -- Modified For MRS# 1.x</remarks>
    Public Sub New(ByVal valueSet As MatchUpValueSet)

        ' This keeps the caller's value set by reference and replaces the one created by the field
        ' initializer.
        m_valueSet = valueSet

    End Sub
#End Region

#Region "interfaces"
    ''' <summary>
    ''' Creates exercise's structure which can be drawn.
    ''' </summary>
    ''' <remarks>April 10, 2011 -- Modified For MRS# 1.x</remarks>
    Public Overrides Sub CreateStructure()

        'clear collections
        m_matchQuestions.Clear()

        'Create and add questions
        For Each operationValues As OperationValues In m_valueSet.OperationValuesCollection

            'create match question
            Dim matchQuestion As New MatchQuestion(operationValues)
            matchQuestion.CreateStructure()
            m_matchQuestions.Add(matchQuestion)

        Next

        'clear collections
        m_matchAnswers.Clear()

        'Create and add answers
        For Each operationValues As OperationValues In m_valueSet.OperationValuesCollection

            'create match answer
            Dim matchAnswer As New MatchAnswer(operationValues)
            matchAnswer.CreateStructure()
            m_matchAnswers.Add(matchAnswer)

        Next

    End Sub

    ''' <summary>
    ''' Refreshes exercise's structure font size
    ''' </summary>
    ''' <param name="font">The exercise font used.</param>
    ''' <param name="color">The exercise color used.</param>
    ''' <param name="keyColor">The key color used.</param>
    ''' <param name="matchUpWidth">Width of matchUp series.</param>
    ''' <param name="matchingOptions">Matching options.</param>
    ''' <param name="matchItemSpacing">Spaces between rows.</param>
    ''' <remarks>April 10, 2011 -- Modified For MRS# 1.x</remarks>
    Public Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color, ByVal matchUpWidth As Integer, ByVal matchingOptions As MatchingEnumeration, ByVal matchItemSpacing As Integer)

        ' This stores the width, spacing and matching options that CalculateDimensions and the
        ' SetLocation methods read later. It must run before them, or the layout uses stale or
        ' zero values.
        Me.KeyColor = keyColor
        m_matchUpWidth = matchUpWidth
        m_matchingOptions = matchingOptions
        m_matchItemSpacing = matchItemSpacing

        ' Only questions receive the key color here. Answers get the font and color only.
        For Each matchQuestion As MatchQuestion In m_matchQuestions
            matchQuestion.MatchingOptions = matchingOptions
            matchQuestion.RefreshStructureFormat(font, color, keyColor)
        Next

        For Each matchAnswer As MatchAnswer In m_matchAnswers
            matchAnswer.MatchingOptions = matchingOptions
            matchAnswer.RefreshStructureFormat(font, color)
        Next

    End Sub

    ''' <summary>
    ''' Calculates exercise's dimension.
    ''' </summary>
    ''' <remarks>April 10, 2011 -- Modified For MRS# 1.x</remarks>
    Public Overrides Sub CalculateDimensions()

        'calculate label's dimensions
        For Each matchQuestion As MatchQuestion In m_matchQuestions
            matchQuestion.CalculateDimensions()
        Next

        'calculate labels dimensions
        For Each matchAnswer As MatchAnswer In m_matchAnswers
            matchAnswer.CalculateDimensions()
        Next

        'calculate inner exercise dimensions
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()

    End Sub

    ''' <summary>
    ''' Calculates exercise's inner width.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()

        InnerWidth = m_matchUpWidth
        OuterWidth = m_matchUpWidth

        'set border width
        m_border.Width = m_matchUpWidth - (ExerciseNumberingAreaWidth + 4)

    End Sub

    ''' <summary>
    ''' Calculates exercise's inner height.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()

        'sum heights of questions
        Dim totalHeight As Integer
        For Each question As MatchQuestion In m_matchQuestions
            ' Spacing is added after every question, including the last. For example, 3 questions
            ' of height 20 with spacing 8 give 84.
            totalHeight += question.Height + m_matchItemSpacing
        Next

        'set border height
        m_border.Height = totalHeight + m_padding * 2
        ' InnerHeight leaves out the border padding that m_border.Height includes.
        InnerHeight = totalHeight

    End Sub

    ''' <summary>
    ''' Sets exercise's left location
    ''' </summary>
    ''' <param name="left">Exercise's left location.</param>
    ''' <remarks>April 10, 2011 -- Modified For MRS# 1.x</remarks>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

        'set exercise location left and width
        MyBase.SetLocationLeft(left, columnWidth)

        'set location left and top of border
        m_border.X = left + ExerciseNumberingAreaWidth + 4
        ' Questions start one padding inside the border's left edge.
        Dim currentLeft As Integer = left + ExerciseNumberingAreaWidth + 4 + m_padding

        'get maximum width of questions
        Dim maxWidth As Integer
        Dim index As Integer
        For Each question As MatchQuestion In m_matchQuestions
            ' maxWidth starts at 0, so an empty collection leaves it at 0.
            If question.Width > maxWidth Then maxWidth = question.Width
        Next

        ' This is the right edge of the widest question, shared by every question so the column
        ' ends evenly.
        index = currentLeft + maxWidth

        'set location left and width of question
        For Each question As MatchQuestion In m_matchQuestions
            question.SetLocationLeft(currentLeft, index)
        Next

        'get maximum width of answers
        maxWidth = 0
        For Each answer As MatchAnswer In m_matchAnswers
            If answer.Width > maxWidth Then maxWidth = answer.Width
        Next

        'set location left and width of answer
        currentLeft = left + m_matchUpWidth - maxWidth - m_padding
        index = left + m_matchUpWidth - m_padding
        For Each answer As MatchAnswer In m_matchAnswers
            answer.SetLocationLeft(currentLeft)
        Next

    End Sub

    ''' <summary>
    ''' Sets exercise's top location.
    ''' </summary>
    ''' <param name="top">Exercise's top location.</param>
    ''' <remarks>April 10, 2011 -- Modified For MRS# 1.x</remarks>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)

        ' The base class positions the exercise number before the rows are placed.
        MyBase.SetLocationTop(top)

        'set location left and top of border
        m_border.Y = top
        Dim currentTop As Integer = top + m_padding

        'set label's top location
        For Each question As MatchQuestion In m_matchQuestions
            question.SetLocationTop(currentTop)
            currentTop = currentTop + question.Height + m_matchItemSpacing
        Next

        'set label's top location
        currentTop = top + m_padding
        Dim intIndex As Integer
        ' This assumes m_matchAnswers and OperationValuesCollection have the same count and order.
        ' CreateStructure builds both from that collection, so it must run again after the value
        ' set changes.
        For i As Integer = 0 To m_matchAnswers.Count - 1
            ' Answer i is not placed in its own row. It takes the top of the question at position
            ' MatchIndex, so MatchIndex must lie in 0 to Count - 1. The question loop above must
            ' run first, because it sets the tops read here.
            intIndex = m_valueSet.OperationValuesCollection.Item(i).MatchIndex
            m_matchAnswers.Item(i).SetLocationTop(m_matchQuestions.Item(intIndex).Top)
        Next

    End Sub

    ''' <summary>
    ''' Refreshes exercise's key color
    ''' </summary>
    ''' <param name="keyColor">Key color used.</param>
    ''' <remarks>April 10, 2011 -- Modified For MRS# 1.x</remarks>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)

        'remember value
        Me.KeyColor = keyColor

        For Each matchQuestion As MatchQuestion In m_matchQuestions
            matchQuestion.RefreshKeyColor(keyColor)
        Next

        For Each matchAnswer As MatchAnswer In m_matchAnswers
            matchAnswer.RefreshKeyColor(keyColor)
        Next
    End Sub

    ''' <summary>
    ''' EditProperty exercise.
    ''' </summary>
    ''' <returns>True if ok, false if cancel.</returns>
    ''' <remarks>April 10, 2011 -- Modified For MRS# 1.x</remarks>
    Public Overrides Function Edit() As Boolean
        'Display no editor message.
        Utilities.ShowNoEditorMessage()
        ' There is no editor for this exercise, so callers always get the cancel result.
        Return False
    End Function

    ''' <summary>
    ''' Sets any answer lines pointer.
    ''' </summary>
    ''' <param name="answerLineOptions">Answer line options.</param>
    ''' <remarks>April 10, 2011 -- Modified For MRS# 1.x</remarks>
    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As AnswerLineProperties)

        'set if collection of label array
        For Each question As MatchQuestion In m_matchQuestions
            question.SetAnswerLineOptions(answerLineOptions)
        Next

    End Sub

    ''' <summary>
    ''' Adjusts locations left according to adjustment.
    ''' </summary>
    ''' <param name="leftAdjustment">Adjustment location left.</param>
    ''' <remarks>July 5, 2011 from MRS4</remarks>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

        'call base adjustment
        MyBase.AdjustLocationLeft(leftAdjustment)

        'adjust matchQuestion location
        For Each question As MatchQuestion In m_matchQuestions
            ' Every item and the border move by the same amount, so the box stays around its rows.
            question.AdjustLocationLeft(leftAdjustment)
        Next

        'adjust matchAnswer location
        For Each answer As MatchAnswer In m_matchAnswers
            answer.AdjustLocationLeft(leftAdjustment)
        Next

        'adjust border location
        m_border.X += leftAdjustment

    End Sub

    ''' <summary>
    ''' Adjusts locations top according to adjustment.
    ''' </summary>
    ''' <param name="topAdjustment">Adjustment location top.</param>
    ''' <remarks>July 5, 2011 from MRS4</remarks>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)

        'call base adjustment
        MyBase.AdjustLocationTop(topAdjustment)

        'adjust matchQuestion location
        For Each question As MatchQuestion In m_matchQuestions
            question.AdjustLocationTop(topAdjustment)
        Next

        'adjust matchAnswer location
        For Each answer As MatchAnswer In m_matchAnswers
            answer.AdjustLocationTop(topAdjustment)
        Next

        'adjust border location
        m_border.Y += topAdjustment

    End Sub


    ''' <summary>
    ''' Acquires string solutions.
    ''' </summary>
    ''' <returns>String solutions.</returns>
    ''' <remarks>July 5, 2011 from MRS4</remarks>
    Public Overrides Function AcquireStringSolution() As String

        ' Each question adds its index text, its answer text and two spaces, in question order. An
        ' empty collection yields an empty string.
        AcquireStringSolution = String.Empty
        'applies to match exercise
        For Each question As MatchQuestion In m_matchQuestions
            AcquireStringSolution += question.Labels("index").Text
            AcquireStringSolution += question.Labels("answer").Text
            AcquireStringSolution += "  "
        Next

    End Function

    ''' <summary>
    ''' Creates exact copy of the exercise and
    ''' sets its value.  This routine is called
    ''' when the hoop is set to apply the same
    ''' value to the next item.
    ''' </summary>
    ''' <remarks>July 8, 2011 MRS4</remarks>
    Public Overrides Function Clone() As Object
        'get clone
        Dim exc As MatchUpExercise = DirectCast(Me.MemberwiseClone, MatchUpExercise)

        'set exercise
        exc.m_valueSet = DirectCast(Me.m_valueSet.Clone, MatchUpValueSet)

        'set match questions
        Dim intMatchQuestion As New TCollection(Of MatchQuestion)
        For Each question As MatchQuestion In Me.m_matchQuestions
            intMatchQuestion.Add(DirectCast(question.Clone, MatchQuestion))
        Next
        ' The copy gets new collections of cloned questions, so moving its items does not move the
        ' original's.
        exc.m_matchQuestions = intMatchQuestion

        'set match answers
        Dim intMatchAnswer As New TCollection(Of MatchAnswer)
        For Each answer As MatchAnswer In Me.m_matchAnswers
            intMatchAnswer.Add(DirectCast(answer.Clone, MatchAnswer))
        Next
        exc.m_matchAnswers = intMatchAnswer

        'set exercise number
        exc.ExerciseNumber = DirectCast(ExerciseNumber.Clone, Components.XLabel)

        'return
        Return exc

    End Function

    ''' <summary>
    ''' Draws match up exercise on page.
    ''' </summary>
    ''' <param name="graphics">Graphics object used for
    ''' draw operations.</param>
    ''' <param name="offsetLeft">Offset page's location left</param>
    ''' <param name="offsetTop">Offset page's location top.</param>
    ''' <param name="zoom">Zoom factor used to draw.</param>
    ''' <param name="myStringFormat">String format object
    ''' used to format text.</param>
    ''' <param name="drawKey">If true, draws key</param>
    ''' <remarks>April 10, 2011 -- Modified For MRS# 1.x</remarks>
    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

        'draw exercise number
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        'draw matchQuestions
        For Each matchQuestion As MatchQuestion In m_matchQuestions
            matchQuestion.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Next

        'draw matchAnswers
        For Each matchAnswer As MatchAnswer In m_matchAnswers
            matchAnswer.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Next

        'draw key lines
        If drawKey And (m_matchingOptions <> 0) Then
            DrawLines(graphics, offsetLeft, offsetTop, zoom)
        End If

        'draw border
        DrawBorder(graphics, offsetLeft, offsetTop, zoom)

    End Sub

    ''' <summary>
    ''' Draws border around exercise.
    ''' </summary>
    ''' <param name="graphics">The Graphics toolbox.</param>
    ''' <param name="offsetLeft">The offset left amount.</param>
    ''' <param name="offsetTop">The offset top amount.</param>
    ''' <param name="zoom">The Zoom.</param>
    ''' <remarks>July 8, 2011 MRS4</remarks>
    Private Sub DrawBorder(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)

        'creates pen
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
        ' The pen width scales with zoom, so the border keeps a 1-unit width at every zoom.
        Dim pen As New System.Drawing.Pen(System.Drawing.Color.Black, 1 * zoom)

        'get rectangle components
        Dim left As Integer = CInt((m_border.X * zoom) - offsetLeft)
        Dim top As Integer = CInt((m_border.Y * zoom) - offsetTop)
        Dim width As Integer = CInt(m_border.Width * zoom)
        Dim height As Integer = CInt(m_border.Height * zoom)

        'draw rectangle
        graphics.DrawRectangle(pen, left, top, width, height)

        'release pen
        pen.Dispose()

    End Sub

    ''' <summary>
    ''' Draws answers.
    ''' </summary>
    ''' <param name="graphics">Graphics object used for
    ''' draw operations.</param>
    ''' <param name="offsetLeft">Offset page's location left</param>
    ''' <param name="offsetTop">Offset page's location top.</param>
    ''' <param name="zoom">Zoom factor used to draw.</param>
    ''' <remarks>July 8, 2011 MRS4</remarks>
    Private Sub DrawLines(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single)

        'creates pen
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
        ' Key lines use KeyColor, kept in step by RefreshStructureFormat and ApplyKeyColorChange.
        Dim pen As New System.Drawing.Pen(KeyColor, 1 * zoom)

        'draw answer lines
        Dim leftAnswer, topAnswer As Integer
        Dim leftQuestion, topQuestion As Integer
        ' Question i and answer i come from the same OperationValues, so each key line joins a
        ' question to its own answer. Because the answer was moved to row MatchIndex, the line
        ' runs across to a different row.
        For i As Integer = 0 To m_matchQuestions.Count - 1

            'get line components
            leftQuestion = CInt(m_matchQuestions(i).ConnectionPoint.X * zoom) - offsetLeft
            topQuestion = CInt(m_matchQuestions(i).ConnectionPoint.Y * zoom) - offsetTop

            leftAnswer = CInt(m_matchAnswers(i).ConnectionPoint.X * zoom) - offsetLeft
            topAnswer = CInt(m_matchAnswers(i).ConnectionPoint.Y * zoom) - offsetTop

            'draw answer line
            graphics.DrawLine(pen, leftQuestion, topQuestion, leftAnswer, topAnswer)

        Next

        'release pen
        pen.Dispose()

    End Sub

    ''' <summary>
    ''' Writes information about the exercise into a XML format.
    ''' </summary>
    ''' <param name="writer">XmlWriter used to write information.</param>
    ''' <remarks>July 8, 2011 MRS4</remarks>
    Public Overrides Function WriteXml(ByVal writer As XmlWriter) As XmlWriter

        Return Nothing

    End Function
#End Region

End Class

Public Class MatchUpValueSet : Inherits System.Object : Implements System.ICloneable

#Region "class variables/constants"
    Private _operationValuesCollection As New TCollection(Of OperationValues)
#End Region

#Region "properties"
    Public ReadOnly Property OperationValuesCollection() As TCollection(Of OperationValues)
        Get
            Return _operationValuesCollection
        End Get
    End Property
#End Region

#Region "methods/functions"
    ''' <summary>
    ''' Adds operation value set to operation value set collection.
    ''' </summary>
    ''' <param name="collection">Operation value set collection.</param>
    ''' <remarks>Aug 20th, 2006 from MRS3S.</remarks>
    Public Sub AddOperationValuesCollection(ByVal collection As TCollection(Of OperationValues))

        ' The caller's collection is adopted as is, so later changes made through either reference
        ' are seen by both.
        _operationValuesCollection = collection

    End Sub

    ''' <summary>
    ''' Sets matching indexes.
    ''' </summary>
    ''' <remarks>Aug 26th, 2006 from MRS3S.</remarks>
    Public Sub SetMatchingIndexes()

        'acquire randmly ordered groups of indexes (1st. for question labels and
        '2nd. for match columns).
        Dim randomEndLabelCollection As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(OperationValuesCollection.Count)
        Dim randomMatchCollection As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(OperationValuesCollection.Count)

        'set label and index to each operation value
        Dim index As Integer
        For Each ov As OperationValues In OperationValuesCollection

            'set label
            ov.MatchLetter = MyMath.Utilities.GetLetterForNumber(randomEndLabelCollection.Item(index) + 1).ToUpper(CultureInfo.CurrentCulture)

            'set index
            ov.MatchIndex = randomMatchCollection.Item(index)

            ' One counter indexes both shuffled lists, so each value takes the same position in
            ' each.
            index += 1

        Next

    End Sub

    ''' <summary>
    ''' Calculates solution for value set collection.
    ''' </summary>
    ''' <remarks>Mar 21st, 2007 from MRS3S.</remarks>
    Public Sub CalculateSolution()

        Dim index As Integer = 1
        For Each ov As OperationValues In OperationValuesCollection
            ov.CalculateSolution()
            ' Stores index for MatchUpExercise Creation
            ov.Index = index
            index += 1
        Next

    End Sub

    ''' <summary>
    ''' Writes information about the match up value set into an XML format.
    ''' </summary>
    ''' <param name="writer">XmlWriter used to write information.</param>
    ''' <remarks>Aug 22th, 2011 MRS4S</remarks>
    Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter

        ' With no writer, nothing is written and Nothing is returned.
        If writer IsNot Nothing Then

            'start element
            writer.WriteStartElement("valueSet")

            'item
            writer.WriteStartElement("operationValuesCollection")

            'for each operation value set in collection
            For Each valueSet As OperationValues In OperationValuesCollection
                ' Each value set returns the writer it used, and that writer is passed on to the
                ' next one.
                writer = valueSet.WriteXml(writer)
            Next

            'item
            writer.WriteEndElement()

            'close element
            writer.WriteEndElement()

        End If

        Return writer

    End Function

    ''' <summary>
    ''' Reads information about the match up value set from an XML file.
    ''' </summary>
    ''' <param name="iterator">The iterator pointing information about the 
    ''' match up value set in the XML file.</param>
    ''' <remarks>Aug 22th, 2011 MRS4S</remarks>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)

        ' The iterator must be on the valueSet element written by WriteXml. Its first child is
        ' operationValuesCollection, and each child of that is one OperationValues.
        If iterator IsNot Nothing Then

            'get info iterator
            iterator = iterator.Current.SelectChildren(XPathNodeType.Element)
            ' Only the first child element is read. Any later siblings are ignored.
            iterator.MoveNext()
            Dim counterIterator As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)

            'items
            If counterIterator.Count > 0 Then
                Dim valuesIterator As XPathNodeIterator
                Do While counterIterator.MoveNext
                    Dim newValues As New OperationValues
                    valuesIterator = counterIterator.Current.SelectChildren(XPathNodeType.Element)
                    newValues.ReadXml(valuesIterator)
                    ' Values are appended to the existing collection, so reading into a non-empty
                    ' set keeps the old entries.
                    OperationValuesCollection.Add(newValues)
                Loop
            End If

        End If

    End Sub

    ''' <summary>
    ''' Creates exact copy of the match up value set. This routine is called
    ''' when the hoop is set to apply the same value to the next item.
    ''' </summary>
    ''' <remarks>July 5, 2011 from MRS4S</remarks>
    Public Function Clone() As Object Implements System.ICloneable.Clone

        'get clone
        Clone = MyBase.MemberwiseClone()
        ' Clone already holds the result, and set_ refers to that same object. The change below
        ' therefore alters what is returned.
        Dim set_ As MatchUpValueSet = DirectCast(Clone, MatchUpValueSet)

        'reset operation value set
        set_._operationValuesCollection = DirectCast(Me._operationValuesCollection.Clone, TCollection(Of OperationValues))

    End Function
#End Region

End Class

End Namespace
