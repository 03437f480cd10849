' Represents one picture in a document column: it keeps the image and its sizing options, lists
' those options in a SmartPropertyGrid, lays the picture out as a single row in a DisplayColumn,
' and saves and loads its settings as XML. CurrentImage and FrameHeight are shared state. The
' constructor, each picture-editor method and the layout pass all rewrite FrameHeight from the
' image they end up with. Layout also refreshes the document grid, so the Size Adjustment row
' shows the height the item actually used.
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.Properties.Common
Imports ZallaLor.MathResourceStudio7.Properties.Editors
Imports ZallaLor.MathResourceStudio7.Properties.TypeConverters

Imports System.Xml
Imports System.Xml.XPath

Namespace DocData

    ''' <summary>
    ''' An element used to display an image 
    ''' </summary>
    Public Class ImageElement
        Inherits DesignElement

#Region " Element Properties - Browsable"

        ''' <summary>
        ''' May be Nothing; AddToDisplayColumn then draws the BadImage resource in its place, but
        ''' this field stays Nothing.
        ''' </summary>
        Private _currentImage As Image
        <Browsable(True)> _
        Public Property CurrentImage() As Image
            Get
                Return _currentImage
            End Get
            Set(ByVal value As Image)
                _currentImage = value
            End Set
        End Property

        ''' <summary>
        ''' The grid's Picture row is bound to this string, while the image that is drawn is held in
        ''' CurrentImage.
        ''' </summary>
        Private _myPicture As String = String.Empty
        <Browsable(True)> _
        Public Property MyPicture() As String
            Get
                Return _myPicture
            End Get
            Set(ByVal value As String)
                _myPicture = value
            End Set
        End Property

        ''' <summary>
        ''' Passed straight to each ImageItem built in AddToDisplayColumn.
        ''' </summary>
        Private _sizeMode As PictureSizeModeEnumeration = PictureSizeModeEnumeration.Normal
        <Browsable(True)> _
        Public Property SizeMode() As PictureSizeModeEnumeration
            Get
                Return _sizeMode
            End Get
            Set(ByVal value As PictureSizeModeEnumeration)
                _sizeMode = value
            End Set
        End Property


        ''' <summary>
        ''' The setter does not clamp. The 10 to 1400 range comes only from the grid validator
        ''' attribute, so code that assigns this property directly can store any value. The 200
        ''' default is replaced in the constructor.
        ''' </summary>
        Private _frameHeight As Int32 = 200
        <Browsable(True)> _
        <PropertyValidator(GetType(PropertyValidatorMinMax), 10, 1400)> _
        Public Property FrameHeight() As Int32
            Get
                Return _frameHeight
            End Get
            Set(ByVal value As Int32)
                _frameHeight = value
            End Set
        End Property

        ''' <summary>
        ''' Passed to ImageItem as the image's alignment within its frame.
        ''' </summary>
        Private _pictureAlign As AlignmentEnumeration = AlignmentEnumeration.Left
        <Browsable(True)> _
        Public Property PictureAlign() As AlignmentEnumeration
            Get
                Return _pictureAlign
            End Get
            Set(ByVal value As AlignmentEnumeration)
                _pictureAlign = value
            End Set
        End Property


        Private _editBorder As String = String.Empty
        <TypeConverter(GetType(ConverterGeneric))> _
        Public Property EditBorder() As String
            Get
                Return _editBorder
            End Get
            Set(ByVal value As String)
                _editBorder = value
            End Set
        End Property

#End Region

#Region " Properties Grid Description Methods "
        ''' <summary>
        ''' Builds a single Element Options category. It adds four image rows in a fixed order and
        ''' then the Border and Padding rows. Every row is tagged Refresh. A null grid throws
        ''' ArgumentNullException before anything is appended.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)

            If propGrid Is Nothing Then
                Throw New ArgumentNullException("propGrid")
            End If

            Dim category As PropertyEnumerator = propGrid.AppendRootCategory(1, "Element Options")
            category.Property.Tag = PropertyTagEnumeration.Category
            Dim pe As PropertyEnumerator = Nothing
            ' This is the only row here that uses ButtonEditElement1 as its id and the editbutton
            ' feel, which gives it an ellipsis button. The other rows use the plain ids 1 and 5.
            pe = propGrid.AppendProperty(category, PropertyIdEnumeration.ButtonEditElement1, "Picture", Me, "MyPicture", "")
            pe.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            pe.Property.Tag = PropertyTagEnumeration.Refresh
            pe.Property.Comment = "To select or modify a picture, click the ellipsis " & _
                                  "button to display the Picture Editor."

            pe = propGrid.AppendProperty(category, 1, "Size Mode", Me, "SizeMode", "")
            pe.Property.Tag = PropertyTagEnumeration.Refresh
            pe.Property.Comment = "Determines how the picture is sized. " & _
                                  "In Normal Mode, the picture's aspect ratio " & _
                                  "is maintained. In Stretch Mode, the width of " & _
                                  "the picture is stretched to fill the column and the " & _
                                  "height selected in Size Adjustment."

            ' The up/down feel steps the height in place. The validator on FrameHeight limits what
            ' the grid accepts.
            pe = propGrid.AppendProperty(category, 5, "Size Adjustment", Me, "FrameHeight", "")
            pe.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            pe.Property.Tag = PropertyTagEnumeration.Refresh
            pe.Property.Comment = "Adjusts the height of the picture in 100ths of an inch " & _
                                  "(25 = 1/4 inch, 40 = 1 cm). The picture width is " & _
                                  "automatically adjusted to maintain the picture's " & _
                                  "aspect ratio. Adjustment has no effect when " & _
                                  "Size Mode: Normal is selected and the picture " & _
                                  "fills the width of the column. " & _
                                  "Valid range is 10 to 1400."

            pe = propGrid.AppendProperty(category, 1, "Alignment", Me, "PictureAlign", "")
            pe.Property.Tag = PropertyTagEnumeration.Refresh
            pe.Property.Comment = "Determines the alignment for the image within the picture frame."

            ' Border and Padding append their own rows under the same category, so they appear
            ' below the image rows.
            Border.GetProperties(propGrid, category, "Border")
            Padding.GetProperties(propGrid, category, "Padding")
        End Sub
#End Region

#Region " Public Methods "

        ''' <summary>
        ''' Starts from the DefaultHeaderImage resource with zero padding and zero border width. The
        ''' element therefore spans the full column width, and its laid-out height equals the
        ''' picture's display height.
        ''' </summary>
        Public Sub New()
            ElementName = "ImageElement"
            Name = "Picture"
            CurrentImage = My.Resources.DefaultHeaderImage
            ' Replaces the 200 field default, so the first frame height matches the default image.
            FrameHeight = ImageUtilities.GetImageDisplayHeight(CurrentImage)
            Padding.Left = 0
            Padding.Right = 0
            Padding.Top = 0
            Padding.Bottom = 0
            Border.LineWidth = 0


        End Sub

        ''' <summary>
        ''' Appends one DisplayElement containing one row with one ImageItem, then grows the column
        ''' by the element's total height. Example: a display height of 150, top and bottom padding
        ''' of 5 each and a border width of 1 add 150 + 5 + 5 + 2 = 162 to column.Height.
        ''' </summary>
        Public Overrides Sub AddToDisplayColumn(ByVal column As DisplayColumn)
            '--- Calculate the available width to use for this element
            Dim myLeft As Integer = Padding.Left
            Dim myRight As Integer = Padding.Right

            ' Nothing clamps this value. Side padding larger than the column width gives a zero or
            ' negative width, which is passed unchanged to ImageItem.
            Dim availableWidth As Integer = column.Width - myLeft - myRight

            '--- Create a display element to hold the rows for this element
            Dim newDisplayElement As New DisplayElement()
            newDisplayElement.DataElementIndex = Index
            newDisplayElement.DataSectionIndex = column.SectionIndex
            newDisplayElement.Width = column.Width
            ' The display element carries this element's padding and border, so its frame is drawn
            ' with the same settings used in the height sum below.
            newDisplayElement.Padding = Padding
            newDisplayElement.Border = Border

            '--- Create the row for the display element
            Dim row As New DisplayRow(column.Width, myLeft)

            '--- Create the image item
            Dim newImageItem As ImageItem
            ' A missing image is replaced by the BadImage resource, sized with the same
            ' FrameHeight, SizeMode and alignment.
            If CurrentImage Is Nothing Then
                newImageItem = New ImageItem(My.Resources.BadImage, availableWidth, FrameHeight, SizeMode, PictureAlign, False)
            Else
                newImageItem = New ImageItem(CurrentImage, availableWidth, FrameHeight, SizeMode, PictureAlign, False)
            End If
            ' Writes back the height that ImageItem settled on. The grid and the next layout then
            ' use that value instead of the requested one.
            FrameHeight = newImageItem.Picture.DisplayHeight

            ' Runs on every layout pass so the Size Adjustment row shows the height just written
            ' back.
            FormWorkspace.RefreshDocumentPropertyGrid()

            ' The element and section indexes tie the drawn item back to this element and its
            ' section.
            newImageItem.ElementIndex = Index
            newImageItem.SectionIndex = column.SectionIndex

            '--- Add the item to the row
            newImageItem.SetLocationLeft(row.CurrentLeft, availableWidth)
            newImageItem.SetLocationTop(row.CurrentTop)

            '--- Set the display height of the row to height of the image item
            row.Height = newImageItem.Picture.DisplayHeight
            row.MyItems.Add(newImageItem)

            '--- Adjust the display element height to contain the row
            newDisplayElement.Height += row.Height

            '--- Add the row to the collection of rows in the display element
            newDisplayElement.Rows.Add(row)

            '--- Adjust the display element height to include the 
            '    padding and border
            newDisplayElement.Height += (Padding.Top + Padding.Bottom + (Border.LineWidth * 2))

            '--- Adjust column height to contain the element
            column.Height += newDisplayElement.Height

            '--- Add the display element to the display column
            column.Elements.Add(newDisplayElement)

        End Sub

        ''' <summary>
        ''' Neither font nor colour changes affect a picture, so both methods do nothing.
        ''' </summary>
        Public Overrides Sub ApplyFontChange(ByVal applyChangeTo As FontChangeEnumeration, ByVal newFont As Font)
            'NOP
        End Sub

        Public Overrides Sub ApplyColorChange(ByVal applyChangeTo As ColorChangeEnumeration, ByVal newColor As Color)
            'NOP
        End Sub

        ''' <summary>
        ''' Writes a wrapper element named by ElementName, then the General properties, Border and
        ''' Padding in that order, which is the order ReadElement reads them back. A null writer
        ''' throws.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            writer = Border.WriteProperties(writer)
            writer = Padding.WriteProperties(writer)

            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' Writes the same content as WriteElement but opens no wrapper element, so the caller must
        ''' already have an element open.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If
            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            writer = Border.WriteProperties(writer)
            writer = Padding.WriteProperties(writer)

            Return writer
        End Function


        ''' <summary>
        ''' Pull the properties of this element from an XML stream
        ''' </summary>
        ''' <param name="iterator">An XPathNodeIterator associated with the parent</param>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            ' A null iterator leaves every property unchanged and, unlike the writers, raises no
            ' exception.
            If iterator IsNot Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General", "MyImageElementProperties")
                Border.ReadProperties(iterator)
                Padding.ReadProperties(iterator)
            End If
        End Sub

        ''' <summary>
        ''' Pull the properties of this element from an XML stream
        ''' </summary>
        ''' <param name="iterator">An XPathNodeIterator associated with the parent</param>
        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            ' Reads exactly what ReadElement reads. Both read the General properties under the
            ' MyImageElementProperties key.
            If iterator IsNot Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General", "MyImageElementProperties")
                Border.ReadProperties(iterator)
                Padding.ReadProperties(iterator)
            End If
        End Sub

#Region " Default Edit Element Method "

        ''' <summary>
        ''' The editor receives CurrentImage passed through GetClonedImage. It returns True only
        ''' when the user presses OK and the editor still holds an image; that result is passed
        ''' through GetClonedImage again and FrameHeight is recomputed from it. Cancel or an empty
        ''' result returns False and leaves CurrentImage unchanged. propertyId is not read.
        ''' </summary>
        Public Overrides Function EditItem(propertyId As Enumerations.PropertyIdEnumeration) As Boolean
            Using formPicEdit As New DesignElements.FormPictureEditor
                formPicEdit.ModifiedOriginalImage = ImageUtilities.GetClonedImage(CurrentImage)
                If formPicEdit.ShowDialog() = DialogResult.OK Then
                    If formPicEdit.ModifiedOriginalImage IsNot Nothing Then
                        CurrentImage = ImageUtilities.GetClonedImage(formPicEdit.ModifiedOriginalImage)
                        FrameHeight = ImageUtilities.GetImageDisplayHeight(CurrentImage)
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            End Using
        End Function

        ''' <summary>
        ''' Behaves like the propertyId overload, except that a null item returns False without
        ''' opening the editor. The item is not otherwise used.
        ''' </summary>
        Public Overrides Function EditItem(item As Items.Item) As Boolean
            If item IsNot Nothing Then
                Using formPicEdit As New DesignElements.FormPictureEditor
                    formPicEdit.ModifiedOriginalImage = ImageUtilities.GetClonedImage(CurrentImage)
                    If formPicEdit.ShowDialog() = DialogResult.OK Then
                        If formPicEdit.ModifiedOriginalImage IsNot Nothing Then
                            CurrentImage = ImageUtilities.GetClonedImage(formPicEdit.ModifiedOriginalImage)
                            FrameHeight = ImageUtilities.GetImageDisplayHeight(CurrentImage)
                            Return True
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If
                End Using
            Else
                Return False
            End If
        End Function


        ''' <summary>
        ''' Unlike the two EditItem overloads, a cancelled dialog or an empty result falls through
        ''' to the base EditElement1 and returns its result instead of False.
        ''' </summary>
        Public Overrides Function EditElement1() As Boolean
            ' open the image editor...
            Using formPicEdit As New DesignElements.FormPictureEditor
                formPicEdit.ModifiedOriginalImage = ImageUtilities.GetClonedImage(CurrentImage)
                If formPicEdit.ShowDialog() = DialogResult.OK Then
                    If formPicEdit.ModifiedOriginalImage IsNot Nothing Then
                        CurrentImage = ImageUtilities.GetClonedImage(formPicEdit.ModifiedOriginalImage)
                        FrameHeight = ImageUtilities.GetImageDisplayHeight(CurrentImage)
                        Return True
                    End If
                End If
                ' The base call sits inside the Using block, so the dialog is disposed only after
                ' it returns.
                Return MyBase.EditElement1()
            End Using
        End Function

        ''' <summary>
        ''' MemberwiseClone shares reference fields such as CurrentImage. Border and Padding are
        ''' therefore replaced with their own clones so edits to the copy's frame settings do not
        ''' reach this element. The partial copy is then passed to the base Clone overload, and its
        ''' result is returned.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim clone1 As ImageElement = CType(MemberwiseClone(), ImageElement)
            clone1.Border = CType(Border.Clone(), BorderProperties)
            clone1.Padding = CType(Padding.Clone(), PaddingProperties)
            clone1 = CType(MyBase.Clone(clone1), ImageElement)
            Return clone1
        End Function
#End Region

#End Region

    End Class

End Namespace
