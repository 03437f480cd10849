' Builds, lays out and draws a boxed inequality exercise with three bands: a question row of
' labels at the top, a blank workspace in the middle, and an answer row below a ruled line that is
' drawn only when the key is shown. RefreshStructureFormat turns the value set's question and
' answer elements into fonted, measured labels. CalculateDimensions sums their widths and derives
' every height from the fraction font. SetLocationLeft and SetLocationTop then place each label,
' and the Adjust methods shift them afterwards. The calls must come in that order, because each
' one reads fields that the one before it sets. A fraction is stacked by giving its numerator
' label no horizontal advance and then centering the narrower of the numerator and denominator
' over the wider one.
Namespace Algebra
''' <summary>
''' the class for inequalities exercises.
''' </summary>
Public Class InequalitiesExercise
    Inherits Items.Exercise

#Region "variable declarations"
    ''' <summary>
    ''' Supplies the question elements, the answer elements and the solution string; Clone gives the
    ''' copy its own clone of it.
    ''' </summary>
    Private m_valueset As InequalitiesValueSet
    ''' <summary>
    ''' Labels are keyed by element type, and SetLocationLeft looks them up by key string, so the
    ''' fraction handling expects at most one numerator and denominator pair in a row.
    ''' </summary>
    Private m_inequalityLabels As New Components.XLabelCollection
    Private m_answerLabels As New Components.XLabelCollection

    Private m_borderPaddingHorizontal As Integer = 12
    Private m_borderPaddingVertical As Integer = 2
    ''' <summary>
    ''' These sizes are set by RefreshStructureFormat and CalculateDimensions and must be current
    ''' before any SetLocation call uses them.
    ''' </summary>
    Private m_inequalityHeight As Integer
    Private m_inequalityWidth As Integer
    Private m_answerWidth As Integer
    Private m_answerHeight As Integer
    Private m_workspaceHeight As Integer
    Private m_workspaceWidth As Integer
    ''' <summary>
    ''' Taken from a font 1.5 points smaller than the exercise font; every row height and the
    ''' vertical centering of each row are derived from it.
    ''' </summary>
    Private m_fractionFontHeight As Single

    ''' <summary>
    ''' The key color fills the answer labels and the answer fraction bar, while m_myColor is used
    ''' only for the question fraction bar.
    ''' </summary>
    Private m_keyColor As Color
    Private m_myColor As Color

#End Region

#Region "Constructor"
    ''' <summary>
    ''' constructor.
    ''' </summary>
    Sub New(ByVal valueset As InequalitiesValueSet)
        ' The value set is kept as passed in; labels are built from it later, in
        ' RefreshStructureFormat.
        m_valueset = valueset
    End Sub

#End Region

#Region "Public Subroutines and Functions"
    ''' <summary>
    ''' Calculates the question and answer strings to display
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal myFont As Font, ByVal myColor As Color, ByVal keyColor As Color)
        'set the width of the workspace
        m_workspaceWidth = CInt(myFont.Size * 8)
        'set fonts
        m_myColor = myColor
        ' For example, a 12-point font makes the workspace 96 units wide and the fraction font
        ' 10.5 points.
        m_keyColor = keyColor
        Dim fractionFont As New Font(myFont.FontFamily, CSng(myFont.Size - 1.5), myFont.Style)
        m_fractionFontHeight = fractionFont.Height
        Dim myItalicFont As Font
        Dim mySmallItalicFont As Font
        ' If the family has no italic face, variables keep the original style, so no Font is built
        ' with a style the family may lack.
        If FontUtilities.FontHasItalic(myFont.Name) Then
            myItalicFont = New Font(myFont.FontFamily, myFont.Size, FontStyle.Italic)
            mySmallItalicFont = New Font(myFont.FontFamily, CSng(myFont.Size - 1.5), FontStyle.Italic)
        Else
            myItalicFont = New Font(myFont.FontFamily, myFont.Size, myFont.Style)
            mySmallItalicFont = New Font(myFont.FontFamily, CSng(myFont.Size - 1.5), myFont.Style)
        End If

        'set fraction and value string sizes
        m_inequalityLabels.Clear()
        Dim myLabel As Components.XLabel
        ' Question fonts by element type: variable is italic, variableNumerator is small italic,
        ' valueDenominator uses the fraction font, and anything else uses the base font.
        For Each myElement As InequalityElement In m_valueset.QuestionElements
            myLabel = New Components.XLabel
            myLabel.Text = myElement.StringValue
            myLabel.Key = myElement.ElementType
            Select Case myElement.ElementType
                Case "variable"
                    myLabel.Font = myItalicFont
                Case "variableNumerator"
                    myLabel.Font = mySmallItalicFont
                Case "valueDenominator"
                    myLabel.Font = fractionFont
                Case Else
                    myLabel.Font = myFont
            End Select
            myLabel.Color = myColor
            myLabel.DrawInRectangle = True
            myLabel.Alignment = StringAlignment.Near
            ' Each label is measured in rectangle mode first; an element that needs an exact width
            ' is then switched out of rectangle mode and measured again tightly.
            myLabel.CalculateDimensions()
            If myElement.RequiresExactWidth Then
                myLabel.DrawInRectangle = False
                myLabel.CalculateExactWidth()
                myLabel.Width -= 2  'this is clugy.  As long as integer truncation rounds down, this ensures that Tapper doesn't see empty space.
            End If
            m_inequalityLabels.Add(myLabel)
        Next

        'set answer string sizes
        m_answerLabels.Clear()
        ' Answer labels always take the key color and are never drawn in a rectangle; both parts
        ' of an answer fraction use the plain fraction font.
        For Each myElement As InequalityElement In m_valueset.AnswerElements
            myLabel = New Components.XLabel
            myLabel.Key = myElement.ElementType
            myLabel.Text = myElement.StringValue
            Select Case myElement.ElementType
                Case "variable"
                    myLabel.Font = myItalicFont
                Case "valueNumerator", "valueDenominator"
                    myLabel.Font = fractionFont
                Case Else
                    myLabel.Font = myFont
            End Select
            myLabel.Color = keyColor
            myLabel.DrawInRectangle = False
            myLabel.Alignment = StringAlignment.Near
            myLabel.CalculateDimensions()
            m_answerLabels.Add(myLabel)
        Next

    End Sub

    ''' <summary>
    ''' Calculate the dimensions of the exercise. 
    ''' </summary>
    Public Overrides Sub CalculateDimensions()

        'find inequality width
        m_inequalityWidth = 0
        ' These totals are used only to center each row horizontally in SetLocationLeft.
        For Each myLabel As Components.XLabel In m_inequalityLabels
            m_inequalityWidth += myLabel.Width
        Next

        'find answer width
        m_answerWidth = 0
        For Each myLabel As Components.XLabel In m_answerLabels
            m_answerWidth += myLabel.Width
        Next

        ' With a fraction font height of 16, the question and answer rows are 32 each, the
        ' workspace is 64, and the inner height is 32 + 64 + 32 + 2 * 2 = 132.
        m_inequalityHeight = CInt(m_fractionFontHeight * 2)
        m_answerHeight = CInt(m_fractionFontHeight * 2)
        m_workspaceHeight = CInt(m_inequalityHeight * 2)

        ' The inner width depends only on the workspace width and the padding, not on how wide the
        ' label rows are.
        Me.InnerWidth = m_workspaceWidth + m_borderPaddingHorizontal * 2
        Me.OuterWidth = m_workspaceWidth + m_borderPaddingHorizontal * 2 + ExerciseNumberingAreaWidth
        Me.InnerHeight = m_inequalityHeight + m_workspaceHeight + m_answerHeight + m_borderPaddingVertical * 2
    End Sub

    ''' <summary>
    ''' Set the location of the left border of the exercise.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        Me.InnerLeft = left + ExerciseNumberingAreaWidth
        ' The row starts so that its total width is centered in the workspace: with InnerLeft 100,
        ' padding 12, workspace 96 and a row width of 40, xPos = 100 + 12 + 48 - 20 = 140.
        Dim xPos As Integer = Me.InnerLeft + m_borderPaddingHorizontal + m_workspaceWidth \ 2 - m_inequalityWidth \ 2
        Dim hasNumerator As Boolean
        ' A numerator takes the current x but does not advance it, so the next label, the
        ' denominator, starts at the same x and the two stack.
        For Each myLabel As Components.XLabel In m_inequalityLabels
            myLabel.Left = xPos
            If myLabel.Key = "variableNumerator" Then
                hasNumerator = True
            Else
                xPos += myLabel.Width
            End If
        Next
        If hasNumerator Then
            ' The narrower part is centered on the wider one: a denominator 30 wide at 140 and a
            ' numerator 10 wide give the numerator a left of 140 + 15 - 5 = 150.
            If m_inequalityLabels("valueDenominator").Width > m_inequalityLabels("variableNumerator").Width Then
                m_inequalityLabels("variableNumerator").Left = m_inequalityLabels("valueDenominator").Left + m_inequalityLabels("valueDenominator").Width \ 2 - m_inequalityLabels("variableNumerator").Width \ 2
            Else    'center denominator over numerator
                m_inequalityLabels("valueDenominator").Left = m_inequalityLabels("variableNumerator").Left + m_inequalityLabels("variableNumerator").Width \ 2 - m_inequalityLabels("valueDenominator").Width \ 2
            End If
        End If
        ' The answer row is centered and stacked the same way, using the valueNumerator key in
        ' place of variableNumerator.
        xPos = Me.InnerLeft + m_borderPaddingHorizontal + m_workspaceWidth \ 2 - m_answerWidth \ 2
        hasNumerator = False
        For Each myLabel As Components.XLabel In m_answerLabels
            myLabel.Left = xPos
            If myLabel.Key = "valueNumerator" Then
                hasNumerator = True
            Else
                xPos += myLabel.Width
            End If
        Next
        If hasNumerator Then
            If m_answerLabels("valueDenominator").Width > m_answerLabels("valueNumerator").Width Then
                m_answerLabels("valueNumerator").Left = m_answerLabels("valueDenominator").Left + m_answerLabels("valueDenominator").Width \ 2 - m_answerLabels("valueNumerator").Width \ 2
            Else    'center denominator over numerator
                m_answerLabels("valueDenominator").Left = m_answerLabels("valueNumerator").Left + m_answerLabels("valueNumerator").Width \ 2 - m_answerLabels("valueDenominator").Width \ 2
            End If
        End If
    End Sub

    ''' <summary>
    ''' Set the location of the top of the exercise.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        'add half of m_fractionFontHeight to top to "center" the line.
        Dim myTop As Integer = top + m_borderPaddingVertical + CInt(m_fractionFontHeight / 2)
        For Each myLabel As Components.XLabel In m_inequalityLabels
            If myLabel.Key = "variableNumerator" Then
                myLabel.Top = myTop - myLabel.Height \ 2 + 2
            ElseIf myLabel.Key = "valueDenominator" Then
                myLabel.Top = myTop + myLabel.Height \ 2 + 1
            Else
                myLabel.Top = myTop
            End If
        Next
        ' The answer row sits below the question row and the workspace, centered in its own band
        ' by the same half fraction-font offset.
        myTop = top + m_borderPaddingVertical + m_inequalityHeight + m_workspaceHeight + CInt(m_fractionFontHeight / 2)
        For Each myLabel As Components.XLabel In m_answerLabels
            If myLabel.Key = "valueNumerator" Then
                myLabel.Top = myTop - myLabel.Height \ 2 + 2
            ElseIf myLabel.Key = "valueDenominator" Then
                myLabel.Top = myTop + myLabel.Height \ 2 + 1
            Else
                myLabel.Top = myTop
            End If
        Next
    End Sub

    ''' <summary>
    ''' adjust the left position of the exercise (used by tapper to center the exercise)
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        ' InnerLeft and every label move together, so that the border and the text drawn from them
        ' stay aligned.
        Me.InnerLeft += leftAdjustment
        For Each myLabel As Components.XLabel In m_inequalityLabels
            myLabel.Left += leftAdjustment
        Next
        For Each myLabel As Components.XLabel In m_answerLabels
            myLabel.Left += leftAdjustment
        Next
    End Sub

    ''' <summary>
    ''' adjust the top position of the exercise (used by tapper to center and format the exercise)
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        ' Only the labels hold their own top here; the border is drawn from Me.Top, which the base
        ' call updates.
        MyBase.AdjustLocationTop(topAdjustment)
        For Each myLabel As Components.XLabel In m_inequalityLabels
            myLabel.Top += topAdjustment
        Next
        For Each myLabel As Components.XLabel In m_answerLabels
            myLabel.Top += topAdjustment
        Next
    End Sub

    ''' <summary>
    ''' The stored key color is also updated, because Draw uses it for the answer fraction bar.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        m_keyColor = keyColor
        For Each myLabel As Components.XLabel In m_answerLabels
            myLabel.Color = keyColor
        Next
    End Sub

    ''' <summary>
    ''' draws the exercise
    ''' </summary>
    ''' <param name="myGraphics">the graphics area of the drawing page</param>
    ''' <param name="offsetLeft">the amount to scroll horizontally</param>
    ''' <param name="offsetTop">the amount to scroll vertically</param>
    ''' <param name="zoom">the zoom ratio</param>
    ''' <param name="toPrinter">true = draw for output to a printer</param>
    Public Overrides Sub Draw(ByVal myGraphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        ' The exercise number is drawn first, so the border and labels are painted over it.
        MyBase.ExerciseNumber.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        Dim top As Integer = Me.Top
        Dim bottom As Integer = Me.Top + Me.InnerHeight
        Dim left As Integer = Me.InnerLeft
        Dim right As Integer = Me.InnerLeft + Me.InnerWidth
        Dim width As Integer = Me.InnerWidth
        Dim height As Integer = Me.InnerHeight
        Dim thickness As Integer = 1
        Dim color As Color = Color.Black
        Dim left_Renamed As Boolean = True
        Dim top_Renamed As Boolean = True
        Dim right_Renamed As Boolean = True
        Dim bottom_Renamed As Boolean = True

        ' All four side flags are True, so the rounded border is drawn on every side of the inner
        ' area.
        Utilities.DrawBorderRounded(myGraphics, left, right, top, bottom, height, zoom, offsetLeft, offsetTop, left_Renamed, top_Renamed, bottom_Renamed, right_Renamed, thickness, color)
        ' The divider lies at the top of the answer band: with the heights above, it is 2 + 32 +
        ' 64 = 98 below the exercise top.
        top += (m_borderPaddingVertical + m_inequalityHeight + m_workspaceHeight)
        Utilities.DrawHorizontalLine(myGraphics, left, right, top, zoom, offsetLeft, offsetTop, thickness, color)

        For Each myLabel As Components.XLabel In m_inequalityLabels
            myLabel.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            ' The fraction bar runs along the bottom of the numerator label, inset 2 at its right
            ' end and 2 from its bottom, in the question color.
            If myLabel.Key = "variableNumerator" Then
                Utilities.DrawHorizontalLine(myGraphics, myLabel.Left, myLabel.Left + myLabel.Width - 2, myLabel.Top + myLabel.Height - 2, zoom, offsetLeft, offsetTop, thickness, m_myColor)
            End If
        Next
        ' Answer labels and their fraction bar are drawn only for the key; the divider line is
        ' drawn either way.
        If drawKey Then
            For Each myLabel As Components.XLabel In m_answerLabels
                myLabel.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                If myLabel.Key = "valueNumerator" Then
                    Utilities.DrawHorizontalLine(myGraphics, myLabel.Left, myLabel.Left + myLabel.Width - 2, myLabel.Top + myLabel.Height - 2, zoom, offsetLeft, offsetTop, thickness, m_keyColor)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' creates the xml content of the exercise
    ''' </summary>
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        ' Only an empty Exercise element is written; a writer that is Nothing is returned without
        ' any write.
        If Not writer Is Nothing Then
            writer.WriteStartElement("Exercise")
            writer.WriteEndElement()
        End If
        Return writer

    End Function

    Public Overrides Function AcquireStringSolution() As String
        ' The solution text is passed through from the value set without change.
        Return m_valueset.AnswerBankSolution
    End Function

    ''' <summary>
    ''' calls something to show that editing isn't avalilable
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        ' Shows the no-editor message and always reports False, since there is no editor to open.
        Utilities.ShowNoEditorMessage()
        Return False
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares reference fields, so the number, the value set and both label
        ' collections are replaced with clones to keep the copy's layout independent of this one.
        Dim myClone As InequalitiesExercise = MemberwiseClone()
        myClone.ExerciseNumber = ExerciseNumber.Clone()
        myClone.m_valueset = m_valueset.Clone()
        myClone.m_inequalityLabels = m_inequalityLabels.Clone()
        myClone.m_answerLabels = m_answerLabels.Clone()
        Return myClone
    End Function

#End Region

End Class
End Namespace
