' Lays out one exercise made of a question label, an answer label, a question picture and an
' answer picture, either stacked or with each picture to the right of its text. CreateStructure
' must run first so the labels keyed "question" and "answer" exist. RefreshStructureFormat then
' loads text, formatting and pictures from the value set, and ReCalculateDimensions fits pictures
' and wraps text to a width. SetLocationLeft and SetLocationTop place the items, and Draw renders
' them. The alignment stored by RefreshStructureFormat and the text width stored by
' ReCalculateDimensions drive the later height and placement steps.
Imports System.Xml
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.Properties
Imports ZallaLor.MathResourceStudio7.Properties.Common

Namespace CustomQuestions

    Public Class Custom1Exercise
        Inherits Exercise

        ''' <summary>
        ''' Holds exactly two labels, indexed by the keys "question" and "answer" that
        ''' CreateStructure adds; any method that indexes them before CreateStructure has run has no
        ''' label to find.
        ''' </summary>
        Private m_labels As XRichLabelCollection = New XRichLabelCollection
        ''' <summary>
        ''' The initialized pictures keep both fields non-null until RefreshStructureFormat replaces
        ''' them with the value set's pictures.
        ''' </summary>
        Private m_questionPicture As HqPicture = New HqPicture
        Private m_answerPicture As HqPicture = New HqPicture
        ''' <summary>
        ''' The constructor overwrites this initialized instance with the value set it is given.
        ''' </summary>
        Private m_valueSet As Custom1ValueSet = New Custom1ValueSet

        Private m_answerAlignment As Integer
        ''' <summary>
        ''' Compared against Custom1EnumLib.PictureAlignment: Below and Inline stack the items, and
        ''' Right puts each picture beside its text.
        ''' </summary>
        Private m_pictureAlignment As Integer
        ''' <summary>
        ''' Gap added between stacked items and between the two rows in Right alignment, in the same
        ''' units as the widths and heights.
        ''' </summary>
        Private m_verticalItemSpacing As Integer = 10
        ''' <summary>
        ''' Gap between the text column and the picture column in Right alignment.
        ''' </summary>
        Private m_horizontalItemSpacing As Integer = 50
        ''' <summary>
        ''' Width given to both labels; only ReCalculateDimensions sets it, so it is zero before
        ''' that call, and SetLocationLeft uses it to offset right-hand pictures.
        ''' </summary>
        Private m_textWidth As Integer

        '  CONSTRUCTOR
        Public Sub New(ByVal valueSet As Custom1ValueSet)
            m_valueSet = valueSet
        End Sub


        '  CREATE EXERCISE STRUCTURE
        Public Overrides Sub CreateStructure()
            ' XRichLabels
            Dim newLabel As XRichLabel
            ' Near alignment anchors the text at the label's start edge.
            newLabel = New XRichLabel : newLabel.Alignment = StringAlignment.Near
            m_labels.Add(newLabel, "question")
            newLabel = New XRichLabel : newLabel.Alignment = StringAlignment.Near
            m_labels.Add(newLabel, "answer")
        End Sub

        '  REFRESH exercise structure based on format options
        ''' <summary>
        ''' Refreshes the format of the labels based on myFont, myColor and keyColor.
        ''' </summary>
        ''' <param name="myFont">The font to use for the labels. If Nothing, a 12 point sans serif font is used.</param>
        ''' <param name="myColor">The color of the text items.</param>
        ''' <param name="keyColor">The color of the key text items.</param>
        ''' <param name="answerAlignment">Determines whether the answer should be put into a different area such as the main text block or below or right of the text block.</param>
        Public Sub RefreshStructureFormat(ByVal myFont As Font, ByVal myColor As Color, ByVal keyColor As Color, ByVal answerAlignment As Integer, ByVal pictureAlignment As Integer)
            ' A missing font falls back to a 12 point sans serif font.
            If myFont Is Nothing Then myFont = FontUtilities.GetFullStyleSansSerifFont(12.0!)
            m_pictureAlignment = pictureAlignment
            m_answerAlignment = answerAlignment
            Color = myColor

            ' QUESTION
            m_labels("question").Text = m_valueSet.QuestionText
            m_labels("question").Rtf = m_valueSet.QuestionRtf
            m_labels("question").Color = myColor
            ' Each label gets its own new Font built from the name, size and style, so neither
            ' label holds the caller's font object.
            m_labels("question").Font = New Font(myFont.Name, myFont.Size, myFont.Style)
            ' Runs only after text, RTF, colour and font are assigned, so the measurement sees the
            ' final content.
            m_labels("question").CalculateInitialDimensions()
            ' ANSWER
            m_labels("answer").Text = m_valueSet.AnswerText
            m_labels("answer").Rtf = m_valueSet.AnswerRtf
            ' The answer uses the key colour, unlike the question, which uses the main text
            ' colour.
            m_labels("answer").Color = keyColor
            m_labels("answer").Font = New Font(myFont.Name, myFont.Size, myFont.Style)
            m_labels("answer").CalculateInitialDimensions()
            ' An answer that is empty or only whitespace hides the answer label.
            If m_valueSet.AnswerText.Trim = String.Empty Then
                m_labels("answer").Visible = False
            End If
            ' PICTURES
            m_questionPicture = m_valueSet.QuestionPicture
            m_answerPicture = m_valueSet.AnswerPicture

        End Sub

        ''' <summary>
        ''' This Overrides must stay.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            ' This must stay. Don't change behavior with alignment.
            ' Recalculate width and height
            CalculateInnerWidthHorizontal()
            ' Recomputes width and height from the current label sizes without rewrapping text;
            ' ReCalculateDimensions is the method that rewraps.
            CalculateInnerHeightHorizontal()
        End Sub

        ''' <summary>
        ''' Re-Calculates dimensions according to the newWidth provided
        ''' </summary>
        Public Sub ReCalculateDimensions(ByVal newWidth As Integer, ByVal maxPictureWidth As Integer)
            ' Content width excludes the numbering column; for example newWidth 600 with a 40 wide
            ' numbering area gives 560.
            Dim calculatedContentWidth = newWidth - ExerciseNumberingAreaWidth
            Dim maxWidth As Integer
            If m_pictureAlignment = Custom1EnumLib.PictureAlignment.Right Then
                ' In Right alignment a picture may use at most half the content less the gap; with
                ' 560 that limit is 280 - 50 = 230, so a 300 wide picture is capped at 230 and the
                ' text gets 280.
                If maxPictureWidth > (calculatedContentWidth \ 2) - m_horizontalItemSpacing Then
                    maxWidth = (calculatedContentWidth \ 2) - m_horizontalItemSpacing
                    m_textWidth = calculatedContentWidth \ 2
                Else
                    maxWidth = maxPictureWidth
                    ' A narrower picture leaves the rest to text; with 560 and a 200 picture
                    ' limit, the text gets 560 - 50 - 200 = 310.
                    m_textWidth = calculatedContentWidth - m_horizontalItemSpacing - maxPictureWidth
                End If
            Else
                ' Below and Inline give text and pictures the full content width.
                maxWidth = calculatedContentWidth
                m_textWidth = calculatedContentWidth
            End If
            ' Pictures are only ever shrunk to the limit here, never enlarged.
            If m_questionPicture.DisplayWidth > maxWidth Then m_questionPicture.SetDisplayDimensionsForWidth(maxWidth)
            If m_answerPicture.DisplayWidth > maxWidth Then m_answerPicture.SetDisplayDimensionsForWidth(maxWidth)

            ' LABELS
            m_labels("question").Width = m_textWidth
            m_labels("answer").Width = m_textWidth
            m_labels("question").CreateRichTextLines(m_textWidth, False, False, False, 0)
            ' The answer label is wrapped with its second and third flags set True, unlike the
            ' question label.
            m_labels("answer").CreateRichTextLines(m_textWidth, True, True, False, 0)

            ' Runs after the label widths are set, so the inner width reflects the new text width.
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End Sub

        '  CALCULATE INNER EXERCISE WIDTH
        Private Sub CalculateInnerWidthHorizontal()
            Dim calculatedWidth As Integer

            '  INNER WIDTH
            calculatedWidth = m_labels("question").Width
            ' The inner width is the question label's width alone; right-hand pictures add nothing
            ' to it.
            InnerWidth = calculatedWidth
            OuterWidth = calculatedWidth + ExerciseNumberingAreaWidth

        End Sub

        '  CALCULATE INNER EXERCISE HEIGHT
        Private Sub CalculateInnerHeightHorizontal()
            Dim calculatedHeight As Integer
            Dim questionHeight As Integer
            Dim questionPictureHeight As Integer
            Dim answerHeight As Integer
            Dim answerPictureHeight As Integer
            Dim textBlockHeight As Integer
            Dim pictureBlockHeight As Integer

            ' Below and Inline add up the heights of the items present, then always add three
            ' gaps, even when fewer items are shown; question 40, picture 100 and answer 20 with
            ' no answer picture give 160 + 30 = 190.
            Select Case m_pictureAlignment
                Case Custom1EnumLib.PictureAlignment.Below, Custom1EnumLib.PictureAlignment.Inline
                    If m_labels("question").Text.Trim <> String.Empty Then calculatedHeight += m_labels("question").Height
                    If Not m_questionPicture.Image Is Nothing Then calculatedHeight += m_questionPicture.DisplayHeight
                    If m_labels("answer").Text.Trim <> String.Empty Then calculatedHeight += m_labels("answer").Height
                    If Not m_answerPicture.Image Is Nothing Then calculatedHeight += m_answerPicture.DisplayHeight
                    calculatedHeight += (m_verticalItemSpacing * 3)
                ' Right alignment builds two rows, each as tall as its taller item: question text
                ' beside question picture, then answer text beside answer picture, with one gap
                ' between; question 60, picture 120 and answer 20 give 120 + 10 + 20 = 150.
                Case Custom1EnumLib.PictureAlignment.Right
                    If m_labels("question").Text.Trim <> String.Empty Then questionHeight = m_labels("question").Height
                    If Not m_questionPicture.Image Is Nothing Then questionPictureHeight = m_questionPicture.DisplayHeight
                    If m_labels("answer").Text.Trim <> String.Empty Then answerHeight = m_labels("answer").Height
                    If Not m_answerPicture.Image Is Nothing Then answerPictureHeight = m_answerPicture.DisplayHeight
                    If questionHeight > questionPictureHeight Then
                        textBlockHeight = questionHeight
                    Else
                        textBlockHeight = questionPictureHeight
                    End If
                    If answerHeight > answerPictureHeight Then
                        pictureBlockHeight = answerHeight
                    Else
                        pictureBlockHeight = answerPictureHeight
                    End If
                    calculatedHeight = textBlockHeight + m_verticalItemSpacing + pictureBlockHeight
            End Select
            ' An alignment value matching no case leaves the height at zero.
            InnerHeight = calculatedHeight

        End Sub


        Public Overrides Function AcquireAnswerLabelWidth() As Integer
            Return m_labels("answer").Width
        End Function

        '   SET EXERCISE OBJECTS HORIZONTAL LOCATIONS
        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)
            ' Content starts after the numbering area.
            left += ExerciseNumberingAreaWidth
            '
            Select Case m_pictureAlignment
                Case Custom1EnumLib.PictureAlignment.Below, Custom1EnumLib.PictureAlignment.Inline
                    For Each myLabel As XRichLabel In m_labels
                        myLabel.SetLocationLeft(left)
                    Next
                    m_questionPicture.Left = left
                    m_answerPicture.Left = left
                Case Custom1EnumLib.PictureAlignment.Right
                    For Each myLabel As XRichLabel In m_labels
                        myLabel.SetLocationLeft(left)
                    Next
                    ' A picture sits beside its text only when that label has text; otherwise it
                    ' starts at the content's left edge. With left 100 and text width 310, a
                    ' right-hand picture starts at 100 + 310 + 50 = 460.
                    If m_labels("question").Text.Trim = String.Empty Then
                        m_questionPicture.Left = left
                    Else
                        m_questionPicture.Left = left + m_textWidth + m_horizontalItemSpacing
                    End If
                    If m_labels("answer").Text.Trim = String.Empty Then
                        m_answerPicture.Left = left
                    Else
                        m_answerPicture.Left = left + m_textWidth + m_horizontalItemSpacing
                    End If
            End Select

        End Sub

        '   SET EXERCISE OBJECTS VERTICAL LOCATIONS
        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            MyBase.SetLocationTop(top)
            ' Running cursor that moves down past each placed item.
            Dim workingTop As Integer = top
            Select Case m_pictureAlignment
                ' Below places question text, question picture, answer text and answer picture in
                ' that order; absent items take no space, and the last item does not advance the
                ' cursor.
                Case Custom1EnumLib.PictureAlignment.Below
                    If m_labels("question").Text.Trim <> String.Empty Then
                        m_labels("question").SetLocationTop(workingTop)
                        workingTop += m_labels("question").Height + m_verticalItemSpacing
                    End If
                    If Not m_questionPicture.Image Is Nothing Then
                        m_questionPicture.Top = workingTop
                        workingTop += m_questionPicture.DisplayHeight + m_verticalItemSpacing
                    End If
                    If m_labels("answer").Text.Trim <> String.Empty Then
                        m_labels("answer").SetLocationTop(workingTop)
                        workingTop += m_labels("answer").Height + m_verticalItemSpacing
                    End If
                    If Not m_answerPicture.Image Is Nothing Then
                        m_answerPicture.Top = workingTop
                    End If
                Case Custom1EnumLib.PictureAlignment.Right
                    Dim textBlockHeight As Integer
                    ' The first row is as tall as the taller of the question label and question
                    ' picture; the answer row starts one gap below it.
                    If m_labels("question").Height > m_questionPicture.DisplayHeight Then
                        textBlockHeight = m_labels("question").Height
                    Else
                        textBlockHeight = m_questionPicture.DisplayHeight
                    End If
                    If m_labels("question").Text.Trim <> String.Empty Then
                        m_labels("question").SetLocationTop(workingTop)
                    End If
                    If Not m_questionPicture.Image Is Nothing Then
                        m_questionPicture.Top = workingTop
                    End If
                    workingTop += (textBlockHeight + m_verticalItemSpacing)
                    If m_labels("answer").Text.Trim <> String.Empty Then
                        m_labels("answer").SetLocationTop(workingTop)
                    End If
                    If Not m_answerPicture.Image Is Nothing Then
                        m_answerPicture.Top = workingTop
                    End If
                ' Inline puts each picture above its own text: question picture, question text,
                ' answer picture, answer text.
                Case Custom1EnumLib.PictureAlignment.Inline
                    If Not m_questionPicture.Image Is Nothing Then
                        m_questionPicture.Top = workingTop
                        workingTop += m_questionPicture.DisplayHeight + m_verticalItemSpacing
                    End If
                    If m_labels("question").Text.Trim <> String.Empty Then
                        m_labels("question").SetLocationTop(workingTop)
                        workingTop += m_labels("question").Height + m_verticalItemSpacing
                    End If
                    If Not m_answerPicture.Image Is Nothing Then
                        m_answerPicture.Top = workingTop
                        workingTop += m_answerPicture.DisplayHeight + m_verticalItemSpacing
                    End If
                    If m_labels("answer").Text.Trim <> String.Empty Then
                        m_labels("answer").SetLocationTop(workingTop)
                    End If
            End Select
        End Sub

        '   ADJUST EXERCISE OBJECTS HORIZONTAL LOCATIONS
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            ' Every item moves by the same amount, so the layout stays intact when the whole
            ' exercise is shifted.
            MyBase.AdjustLocationLeft(leftAdjustment)

            For Each myLabel As XRichLabel In m_labels
                myLabel.AdjustLocationLeft(leftAdjustment)
            Next

            m_questionPicture.Left += leftAdjustment
            m_answerPicture.Left += leftAdjustment
        End Sub

        '   ADJUST EXERCISE OBJECTS VERTICAL LOCATIONS
        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)

            For Each myLabel As XRichLabel In m_labels
                myLabel.AdjustLocationTop(topAdjustment)
            Next

            m_questionPicture.Top += topAdjustment
            m_answerPicture.Top += topAdjustment
        End Sub

        Public Overrides Function AcquireImageSolutionSize() As CumulativeAnswerBlockSizingInfo
            ' The size reported for the solution image is the answer picture's current display
            ' size.
            Dim calculatedSize As New CumulativeAnswerBlockSizingInfo(m_answerPicture.DisplayWidth, m_answerPicture.DisplayHeight, False, 100, True)
            Return calculatedSize
        End Function

        Public Overrides Sub AcquireImageSolution(ByVal myGraphics As Graphics)
            ' Draws the answer picture at the origin of the given graphics at zoom 1.
            m_answerPicture.Draw(myGraphics, 1.0!, 0, 0)
        End Sub

        Public Overrides Function AcquireOriginalImageSolution() As Image
            Return m_answerPicture.Image
        End Function

        Public Overrides Function AcquireStringSolution() As String
            Return m_valueSet.AnswerText
        End Function

        ''' <summary>
        ''' There is no editor for this exercise, so it shows a message and reports False.
        ''' </summary>
        Public Overrides Function Edit() As Boolean
            Utilities.ShowNoEditorMessage()
            Return False
        End Function

        Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As AnswerLineProperties)
            m_labels("answer").SetAnswerLineOptions(answerLineOptions)
        End Sub

        ''' <summary>
        ''' Left empty; the answer label's key colour is set only in RefreshStructureFormat.
        ''' </summary>
        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        End Sub

        Public Overrides Function Clone() As Object
            ' MemberwiseClone copies only field references, so the value set, labels, pictures and
            ' number label are each cloned below to keep the copy from sharing them with this
            ' exercise.
            Dim copy As Custom1Exercise = CType(MemberwiseClone(), Custom1Exercise)
            copy.m_valueSet = CType(m_valueSet.Clone(), Custom1ValueSet)
            copy.m_labels = CType(m_labels.Clone(), XRichLabelCollection)
            copy.m_questionPicture = CType(m_questionPicture.Clone(), HqPicture)
            copy.m_answerPicture = CType(m_answerPicture.Clone(), HqPicture)
            copy.ExerciseNumber = CType(ExerciseNumber.Clone, XLabel)
            Return copy
        End Function

        Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            ' Draws the number, then the labels, then the question picture; the answer picture
            ' appears only when the key is drawn.
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            For Each myLabel As XRichLabel In m_labels
                myLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next
            m_questionPicture.Draw(graphics, zoom, offsetLeft, offsetTop)
            If drawKey Then Call m_answerPicture.Draw(graphics, zoom, offsetLeft, offsetTop)
        End Sub

        Public Overrides Function WriteXml(ByVal writer As XmlWriter) As Xml.XmlWriter
            Return Nothing
        End Function
    End Class

End Namespace
