' Builds one entry of a cumulative answers list from an exercise: a number label followed by
' either the answer text or, when the exercise gives no text, a picture of the exercise's
' solution. The constructor gathers the content. RefreshFormat then sets fonts and recalculates
' label sizes, which SetWidth, GetAnswerWidth, CalculateHeight and SetLocationLeft read, so
' formatting comes before layout. The location methods move the labels and picture in step with
' the item, and Draw paints whatever was filled. Clone copies the parts, and Dispose releases
' them.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Xml
Imports System.Xml.XPath

Namespace Items
''' <summary>
''' Represents an answer-block component which is used within a Cumulative Answers item.
''' </summary>
''' <remarks>
''' <para>Represents SummaNumberValue, SummaAnswerValue and AnswersSeparatorSymbol </para>
''' </remarks>
Public Class CumulativeAnswerBlockItem
    Inherits Item

#Region " Instance Attributes "

    <CategoryAttribute("Test Item"),
    DescriptionAttribute("Numbering Label Object"),
     PropertyOrderAttribute(11),
     EditorBrowsable(EditorBrowsableState.Never),
     Browsable(False)>
    Public Property NumberLabel() As New Components.XLabel

    <CategoryAttribute("Test Item"),
     DescriptionAttribute("Value Label Object"),
      PropertyOrderAttribute(12),
      EditorBrowsable(EditorBrowsableState.Never),
     Browsable(False)>
    Public Property ValueLabel() As New Components.XLabel

    ''' <summary>
    ''' Starts as an empty picture with no image; the constructor replaces it when there is no
    ''' answer text, and it can then become Nothing, so every method here checks it for Nothing.
    ''' </summary>
    <Category("Test Item"),
     Description("Image Value Picture"),
      PropertyOrder(13)>
    Public Property ImageValue() As New Components.XPicture

    ''' <summary>
    ''' True only when an image was actually built; it chooses between the picture and the value
    ''' label in Draw and SetLocationLeft.
    ''' </summary>
    <Category("Test Item"),
     Description("Image Answer Value"),
     PropertyOrder(14),
     Browsable(False)>
    Public Property IsImageValue() As Boolean

    <Category("Test Item"),
     Description("Formatted String Value"),
     PropertyOrder(15),
     Browsable(False)>
    Public Property FormattedValue() As String = String.Empty

    <Category("Test Item"),
     Description("Numbering Mode"),
     DefaultValue(3),
     PropertyOrder(15),
     Browsable(False)>
    Public Property Numbering() As Integer = 3

    <Category("Test Item"),
     Description("Item Number"),
     PropertyOrder(16),
     Browsable(False)>
    Public Property ItemNumber As Integer

    <Category("Test Item"),
    Description("Exercise Index"),
     PropertyOrder(17),
     Browsable(False)>
    Public Property ExerciseIndex As Integer

#End Region

    ' Public Methods

    Public Sub New()
        Me.ItemType = Enumerations.ItemTypeEnumeration.AnswerBlock
    End Sub

    Public Sub New(exercise As Exercise, itemNumber As Integer)

        If exercise Is Nothing Then
            Throw New ArgumentNullException("exercise")
        End If

        Me.Visible = True
        Me.ItemType = Enumerations.ItemTypeEnumeration.AnswerBlock
        Me.ExerciseIndex = exercise.ElementIndex
        Me.ItemNumber = itemNumber

        ' Get the Formatted Solution String
        Me.FormattedValue = exercise.AcquireStringSolution()
        Dim numberValueSet As Boolean

        ' Text wins: a non-blank solution string fills the value label and the image path is
        ' skipped, while a blank or Nothing string falls through to the image.
        If Me.FormattedValue IsNot Nothing Then
            If Not Me.FormattedValue.Trim() = String.Empty Then
                ' Set the ValueLabel (answers label) value from the formatted string solution
                Me.ValueLabel.Text = Me.FormattedValue
                numberValueSet = True
            End If
        End If


        Dim imageValueSet As Boolean
        If Not numberValueSet Then
            ' Get the Graphic Object to be displayed here
            Me.ImageValue = Me.AcquireImageFormat(exercise, imageValueSet)
            ' The result is Nothing, or a picture without an image, when the exercise reports no
            ' size or a zero dimension; IsImageValue is then left False.
            If Me.ImageValue IsNot Nothing Then
                If Me.ImageValue.Image IsNot Nothing Then
                    Me.IsImageValue = True
                End If
            End If
        End If

        ' Set the numbering according to user settings
        Dim numberText As String = String.Empty
        ' An exercise number of -1 falls back to the item's position plus one, so ItemNumber 0
        ' shows "1.  "; any other value is shown as given.
        If exercise.ExerciseNumberValue = -1 Then
            numberText = (Me.ItemNumber + 1) & ".  "
        Else
            ' Set the number label according to exercise's number
            numberText = exercise.ExerciseNumberValue & ".  "
        End If

        ' Set the number label value
        Me.NumberLabel.Text = numberText

    End Sub

    ' Create the XPicture object which will contain the PNG image of the text of the ValueLabel
    Private Function AcquireImageFormat(exercise As Exercise, isTextImage As Boolean) As Components.XPicture

        ' Retrieve the XPicture dimensions
        Dim myImageSizingInfo As CumulativeAnswerBlockSizingInfo = exercise.AcquireImageSolutionSize()
        ' Check if has zero dimension(blank image)
        If myImageSizingInfo Is Nothing Then
            ' Missing sizing info, or a zero width or height below, yields Nothing, and the block
            ' then shows no image.
            Return Nothing
        End If
        Dim originalWidth As Integer = myImageSizingInfo.OriginalWidth
        Dim originalHeight As Integer = myImageSizingInfo.OriginalHeight
        If originalWidth = 0 OrElse originalHeight = 0 Then
            ' Does not need to acquire size
            Return Nothing
        End If

        Dim myOriginalPicture As Components.XPicture = New Components.XPicture
        Dim myOriginalImage As Image
        Dim myImageGraphics As Drawing.Graphics
        Dim intImageWidth As Integer
        Dim intImageHeight As Integer
        Dim intReducedWidth As Integer
        Dim intReducedHeight As Integer

        ' Check if image is original and no need to get drawing
        If myImageSizingInfo.IsOriginalImage Then
            ' An image supplied by the exercise is used as is; its displayed width is its own
            ' width capped at ReducedWidth, with no 150 limit.
            myOriginalImage = exercise.AcquireOriginalImageSolution()
            intImageWidth = myOriginalImage.Width
            intImageHeight = myOriginalImage.Height
            If intImageWidth < myImageSizingInfo.ReducedWidth Then
                intReducedWidth = intImageWidth
            Else
                intReducedWidth = myImageSizingInfo.ReducedWidth
            End If
            ' Height keeps the aspect ratio. The division is floating point and the result is
            ' rounded to an Integer, halves to even: a 400 by 100 image with ReducedWidth 150
            ' gives 150 / 400 * 100 = 37.5, stored as 38.
            intReducedHeight = (intReducedWidth / intImageWidth) * intImageHeight
        Else
            ' Create the image object of the drawing
            myOriginalImage = New Bitmap(originalWidth, originalHeight)
            ' Otherwise a bitmap of the reported size is cleared to white, and the exercise draws
            ' its solution onto it with antialiased text and high-quality smoothing; the Graphics
            ' is disposed before the size is read.
            myImageGraphics = Graphics.FromImage(myOriginalImage)

            myImageGraphics.Clear(Color.White)
            myImageGraphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
            myImageGraphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

            ' Draw to the image object
            exercise.AcquireImageSolution(myImageGraphics)
            myImageGraphics.Dispose()

            intImageWidth = myOriginalImage.Width
            intImageHeight = myOriginalImage.Height

            ' A text image keeps its full drawn width and jumps straight to the height
            ' calculation.
            If isTextImage Then
                intReducedWidth = intImageWidth
                GoTo ProcReduceHeight
            End If

            ' The default rule shows 80 percent of the width, capped at 150: 400 wide gives
            ' CInt(320) > 150, so 150, while 100 wide gives 80. Otherwise the width is capped at
            ' ReducedWidth.
            If myImageSizingInfo.IsDefaultReducedWidth Then
                If CInt(intImageWidth * 0.8) > 150 Then
                    intReducedWidth = 150
                Else
                    intReducedWidth = CInt(intImageWidth * 0.8)
                End If
            Else
                If intImageWidth < myImageSizingInfo.ReducedWidth Then
                    intReducedWidth = intImageWidth
                Else
                    intReducedWidth = myImageSizingInfo.ReducedWidth
                End If
            End If

ProcReduceHeight:
            intReducedHeight = (intReducedWidth / intImageWidth) * intImageHeight
        End If

        ' The picture always gets its own clone; only the locally drawn bitmap is disposed here,
        ' while the image obtained from the exercise is left undisposed.
        myOriginalPicture.Image = CType(myOriginalImage.Clone(), Drawing.Image)
        If Not myImageSizingInfo.IsOriginalImage Then
            myOriginalImage.Dispose()
        End If
        ' Width and Height become the display size, into which XPicture.Draw stretches the full
        ' image.
        myOriginalPicture.Width = intReducedWidth
        myOriginalPicture.Height = intReducedHeight
        Return myOriginalPicture

    End Function

    ''' <summary>
    ''' Each label gets its font and colour before its dimensions are recalculated, so the sizes
    ''' reflect the new font.
    ''' </summary>
    Public Sub RefreshFormat(answersFont As Font, answersColor As Color, numberingFont As Font, numberingColor As Color)

        Me.NumberLabel.RefreshFormat(numberingFont, numberingColor)
        Me.NumberLabel.CalculateDimensions()

        Me.ValueLabel.RefreshFormat(answersFont, answersColor)
        Me.ValueLabel.CalculateDimensions()

    End Sub

    Public Sub ApplyFontColorChange(newColor As Color)
        Me.NumberLabel.Color = newColor
        Me.ValueLabel.Color = newColor
    End Sub

    Public Overrides Sub SetWidth(columnWidth As Integer)

        Me.Width = columnWidth

        ' Only the value label shrinks to fit the column; the number label keeps its width. A 100
        ' column with a 30 number label and a 90 value label leaves the value label 70.
        If (Me.ValueLabel.Width + Me.NumberLabel.Width) > Me.Width Then
            Me.ValueLabel.Width = Me.Width - Me.NumberLabel.Width
        End If

    End Sub

    Public Overrides Function CalculateHeight() As Integer

        Dim numberHeight As Integer = Me.NumberLabel.CalculateHeight()
        Dim valueHeight As Integer = Me.ValueLabel.CalculateHeight()

        Dim imageHeight As Integer
        Dim maxHeight As Integer
        If numberHeight > valueHeight Then
            maxHeight = numberHeight
        Else
            maxHeight = valueHeight
        End If

        If Me.ImageValue IsNot Nothing Then
            If Me.ImageValue.Image IsNot Nothing Then
                imageHeight = Me.ImageValue.Height
            End If
        End If

        ' The image adds 5 units of padding only when it is taller than both labels: labels of 20
        ' and 18 with a 38 image give 43, and with a 15 image give 20.
        If imageHeight > maxHeight Then
            Me.Height = imageHeight + 5
        Else
            Me.Height = maxHeight
        End If

        Return Me.Height

    End Function

#Region " CalculateColumnWidth() Implementation "

    Public Overrides Function GetAnswerWidth() As Integer

        Dim numberWidth As Integer = Me.NumberLabel.CalculateWidth()
        Dim valueWidth As Integer

        ' The picture's width counts only when it holds an image; otherwise the text label's
        ' measured width is used.
        If Me.ImageValue IsNot Nothing Then
            If Me.ImageValue.Image IsNot Nothing Then
                valueWidth = Me.ImageValue.Width
            Else
                valueWidth = Me.ValueLabel.CalculateWidth()
            End If
        Else
            valueWidth = Me.ValueLabel.CalculateWidth()
        End If

        Return (numberWidth + valueWidth)

    End Function

#End Region

    Public Overrides Function Edit() As Boolean

        ' Editing is not offered for this item; the result is always False.
        Return False

    End Function

    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)

        Me.Left = left
        Me.NumberLabel.Left = left
        If Me.IsImageValue Then
            ' The image sits 4 units right of the number label, and the value label is
            ' repositioned only in the text case.
            If Me.ImageValue IsNot Nothing Then
                ' Set X coordinate correction
                Me.ImageValue.Left = left + Me.NumberLabel.Width + 4
            End If
        Else
            Me.ValueLabel.Left = left + Me.NumberLabel.Width
        End If

    End Sub

    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)

        Me.Left += leftAdjustment
        Me.NumberLabel.Left += leftAdjustment

        ' Unlike SetLocationLeft, relative moves shift the value label and picture together
        ' whatever IsImageValue says, keeping their existing spacing.
        Me.ValueLabel.Left += leftAdjustment

        If Me.ImageValue IsNot Nothing Then
            Me.ImageValue.Left += leftAdjustment
        End If

    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)

        Me.Top = top
        Me.NumberLabel.Top = top
        Me.ValueLabel.Top = top
        If Me.ImageValue IsNot Nothing Then
            Me.ImageValue.Top = top
        End If
    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)

        Me.Top += topAdjustment
        Me.NumberLabel.Top += topAdjustment

        Me.ValueLabel.Top += topAdjustment

        If Me.ImageValue IsNot Nothing Then
            Me.ImageValue.Top += topAdjustment
        End If

    End Sub

    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, _
        ByVal offsetTop As Integer, ByVal zoom As Single, _
        myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)

        ' Draw Numbering Label
        If Me.NumberLabel IsNot Nothing Then
            Me.NumberLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        End If

        ' Draw to the screen
        If Me.ValueLabel IsNot Nothing Then
            Me.ValueLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        End If

        ' Draw the ImageValue Object
        If Me.IsImageValue Then
            ' The picture is drawn only when IsImageValue is True; the value label is drawn in
            ' either case.
            If Me.ImageValue IsNot Nothing Then
                Me.ImageValue.Draw(graphics, zoom, offsetLeft, offsetTop)
            End If
        End If

    End Sub

    Public Overrides Function WriteXml(writer As XmlWriter) As XmlWriter

        Return writer

    End Function

    Public Overrides Sub ReadXml(iterator As XPathNodeIterator)

    End Sub


#Region " ICloneable Implementation "

    Public Overrides Function Clone() As Object

        ' After the shallow copy, the labels and picture holder are replaced with their own clones
        ' so layout changes on the copy do not move the original; the picture's Image object
        ' itself is still shared.
        Dim cumulativeBlock As CumulativeAnswerBlockItem = CType(Me.MemberwiseClone(), CumulativeAnswerBlockItem)
        cumulativeBlock.NumberLabel = CType(Me.NumberLabel.Clone(), Components.XLabel)
        cumulativeBlock.ValueLabel = CType(Me.ValueLabel.Clone(), Components.XLabel)
        If Me.ImageValue IsNot Nothing Then
            cumulativeBlock.ImageValue = CType(Me.ImageValue.Clone(), Components.XPicture)
        End If
        Return cumulativeBlock

    End Function

#End Region

#Region "IDisposable Support"
    ' To detect redundant calls
    Private disposedValue As Boolean

    ' IDisposable
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' dispose managed state (managed objects).
                If Me.NumberLabel IsNot Nothing Then
                    Me.NumberLabel.Dispose()
                    ' Each part is set to Nothing after disposal; Draw checks for Nothing, so
                    ' drawing a disposed block paints nothing.
                    Me.NumberLabel = Nothing
                End If
                If Me.ValueLabel IsNot Nothing Then
                    Me.ValueLabel.Dispose()
                    Me.ValueLabel = Nothing
                End If
                If Me.ImageValue IsNot Nothing Then
                    Me.ImageValue.Dispose()
                    Me.ImageValue = Nothing
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub
#End Region

End Class
End Namespace
