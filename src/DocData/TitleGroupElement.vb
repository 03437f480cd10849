' Builds the display layout for a title block and manages the settings behind it.
' AddToDisplayColumn can place a picture beside a text stack. The stack holds up to three pairs of
' side-by-side fields, a title with an optional rule, an epigraph and instructions. Each part is
' built by its own Add method as an ItemCollection, placed using a running top offset, then cloned
' into one DisplayRow whose height is the taller of the picture and the text. Every read, write,
' edit, font and color method works on the one TitleGroupProperties object. Reading options, or
' reading an element that is a design group or template, replaces the epigraph with a random one
' loaded from a file.
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.DesignElements

Namespace DocData

Public Class TitleGroupElement
   Inherits DesignElement

   ''' <summary>
   ''' Created with the element, so MyProperties is not Nothing unless a caller later assigns
   ''' Nothing through the setter.
   ''' </summary>
   Private _myProperties As New TitleGroupProperties
   ''' <summary>
   ''' Stays Nothing until it is assigned, read or edited. AddPicture and EditElement1 each put a
   ''' default resource image here when it is still Nothing, but they use different resources.
   ''' </summary>
   Private _currentImage As Image

   Public Property MyProperties As TitleGroupProperties
      Get
         Return _myProperties
      End Get
      Set(ByVal value As TitleGroupProperties)
         _myProperties = value
      End Set
   End Property

   ''' <summary>
   ''' Marked browsable so the image appears in property-browsing controls, alongside the settings
   ''' that GetProperties exposes.
   ''' </summary>
   <Browsable(True)>
   Public Property CurrentImage As Image
      Get
         Return _currentImage
      End Get
      Set(ByVal value As Image)
         _currentImage = value
      End Set
   End Property

#Region "  GetProperties Method  "

   ''' <summary>
   ''' Hands the grid to the properties object, so the grid shows and edits the same
   ''' TitleGroupProperties instance that the layout and serialization methods read.
   ''' </summary>
   Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
      If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
      MyProperties.GetProperties(propGrid)
   End Sub

#End Region

#Region "  New Methods  "

   ''' <summary>
   ''' Stores the serial number, version number and file path and name that AddFields later
   ''' substitutes for tags in field text.
   ''' </summary>
   Sub New(ByVal mySerialNumber As String,
                    ByVal myVersionNumber As String,
                    ByVal myFilePath As String,
                    ByVal myFileName As String)
      SerialNumber = mySerialNumber
      VersionNumber = myVersionNumber
      FileName = myFileName
      FilePath = myFilePath
      ElementName = "TitleGroupElement"
      Name = "Title Group"
      ' Zero padding and zero border width mean the layout in AddToDisplayColumn starts at the
      ' column's left edge and uses its full width, unless these values are changed later.
      Padding.Left = 0
      Padding.Right = 0
      Padding.Top = 0
      Padding.Bottom = 0
      Me.Border.LineWidth = 0
   End Sub

#End Region

#Region "  AddToDisplayColumn Method  "

   ''' <summary>
   ''' Lays out the whole title group as one DisplayRow and appends it to the column, adding the row
   ''' height to the column height. Text parts are stacked top to bottom in the order fields, title,
   ''' epigraph, instructions, and fieldsHeight serves as the next free top offset relative to the
   ''' row.
   ''' </summary>
   Public Overrides Sub AddToDisplayColumn(ByVal column As DisplayColumn)

      ' Gap between the picture and the text. It is also taken once off the text width.
      Const horizontalSpacer As Integer = 10
      Dim pictureItem As Item
      Dim fieldsItems As ItemCollection = Nothing
      Dim titleItems As ItemCollection = Nothing
      Dim epigraphItems As ItemCollection = Nothing
      Dim instructionsItems As ItemCollection = Nothing
      Dim pictureHeight As Integer
      Dim fieldsHeight As Integer
      Dim titleHeight As Integer
      Dim itemsHeight As Integer
      Dim currentLeft As Integer
      Dim currentRight As Integer
      Dim currentWidth As Integer
      Dim i As Integer
      Dim textLeft As Integer
      Dim textWidth As Integer
      Dim pictureWidth As Integer

      Dim displayElement As DisplayElement = Nothing
      Dim displayRow As DisplayRow = Nothing

      Try

         displayElement = New DisplayElement()
         displayElement.DataElementIndex = Index
         displayElement.DataSectionIndex = column.SectionIndex
         displayElement.Width = column.Width

         ' get current left and width
         currentLeft = Padding.Left + Border.LineWidth
         ' The border width is counted in both currentLeft and currentRight and then subtracted
         ' twice more. For example, with padding 10 and border 5 on a 9600-wide column,
         ' currentLeft is 15 and currentWidth is 9600 - 15 - 15 - 10 = 9560.
         currentRight = Padding.Right + Border.LineWidth
         currentWidth = column.Width - currentLeft - _
                        currentRight - _
                        (Border.LineWidth * 2)

         ' A single row holds every item of the group. Each item's position is absolute within the
         ' row.
         displayRow = New DisplayRow(currentWidth, currentLeft)
         displayRow.SectionIndex = column.SectionIndex
         textWidth = currentWidth
         textLeft = currentLeft

         ' With a picture 1500 wide on a 9600-wide content area at left 0, left alignment gives
         ' textLeft 1510. Right alignment keeps textLeft at 0. In both cases textWidth ends at
         ' 9600 - 1500 - 10 = 8090 after the spacer is subtracted.
         If MyProperties.Picture.PictureVisible Then

            If MyProperties.Picture.PictureAlign = PictureAlignmentEnumeration.Left Then
               ' The top is passed as Nothing, which an Integer parameter receives as 0, so the
               ' picture sits at the top of the row.
               pictureItem = AddPicture(0, currentLeft, Nothing, currentWidth)
               textLeft = currentLeft + horizontalSpacer + pictureItem.Width
            Else
               pictureItem = AddPicture(1, currentLeft, Nothing, currentWidth)
               textLeft = currentLeft
            End If

            pictureItem.SectionIndex = column.SectionIndex
            pictureItem.ElementIndex = Index
            textWidth = currentWidth - pictureItem.Width

            pictureHeight = pictureItem.Height

            ' The row receives a clone, not the item built by AddPicture.
            displayRow.MyItems.Add(DirectCast(pictureItem.Clone, Item))
         End If

         ' confirm that text width is no less than 200 twips
         If textWidth < 200 Then
            ' Sets a floor so the text column can still be wrapped when a wide picture leaves
            ' little room. The width can then run past the content area.
            textWidth = 200
         End If

         ' Caps the text start so at least 190 twips remain once the spacer is taken off. For
         ' example, with a 9000-twip content width starting at 0, textLeft can be at most 9000 + 10
         ' - 200 = 8810.
         If textLeft > (currentWidth + currentLeft + horizontalSpacer) - 200 Then
            textLeft = (currentWidth + currentLeft + horizontalSpacer) - 200
         End If

         ' subtract width of the horizontal spacer
         textWidth -= horizontalSpacer

         ' The serial and version flags are reset once per layout. AddFields sets them to True
         ' when any field pair contains the matching tag. AddFields resets HasFileTag itself on
         ' each call, so after layout that flag reflects only the last pair processed.
         HasSerialNumberTag = False
         HasVersionNumberTag = False

         ' A pair is laid out only when at least one of its two fields is non-blank after
         ' trimming. Skipped pairs take no vertical space, and the next pair moves up.
         If MyProperties.Fields.Field1.Trim <> String.Empty _
            OrElse MyProperties.Fields.Field2.Trim <> String.Empty Then
            fieldsItems = AddFields(MyProperties.Fields.Field1, _
                                    MyProperties.Fields.Field2, _
                                    textLeft, _
                                    fieldsHeight, _
                                    textWidth)
            ' fieldsHeight moves the next part down, and itemsHeight builds the total text height.
            ' Both grow by the same amount for every part except instructions.
            fieldsHeight += fieldsItems.Height
            itemsHeight += fieldsItems.Height
            For i = 0 To fieldsItems.Count - 1
               displayRow.MyItems.Add(DirectCast(fieldsItems(i).Clone, Item))
            Next

         End If

         If MyProperties.Fields.Field3.Trim <> String.Empty _
            OrElse MyProperties.Fields.Field4.Trim <> String.Empty Then
            fieldsItems = AddFields(MyProperties.Fields.Field3, _
                                    MyProperties.Fields.Field4, _
                                    textLeft, _
                                    fieldsHeight, _
                                    textWidth)
            fieldsHeight += fieldsItems.Height
            itemsHeight += fieldsItems.Height
            For i = 0 To fieldsItems.Count - 1
               displayRow.MyItems.Add(DirectCast(fieldsItems(i).Clone, Item))
            Next
         End If

         If MyProperties.Fields.Field5.Trim <> String.Empty _
            OrElse MyProperties.Fields.Field6.Trim <> String.Empty Then
            fieldsItems = AddFields(MyProperties.Fields.Field5, _
                                    MyProperties.Fields.Field6, _
                                    textLeft, _
                                    fieldsHeight, _
                                    textWidth)
            fieldsHeight += fieldsItems.Height
            itemsHeight += fieldsItems.Height
            For i = 0 To fieldsItems.Count - 1
               displayRow.MyItems.Add(DirectCast(fieldsItems(i).Clone, Item))
            Next
         End If

         ' AddTitle returns Nothing when the title text is empty. The title then takes no space,
         ' and the epigraph starts directly under the fields.
         titleItems = AddTitle(textLeft, fieldsHeight, textWidth)
         If titleItems IsNot Nothing Then
            fieldsHeight += titleItems.Height
            itemsHeight += titleItems.Height
            For i = 0 To titleItems.Count - 1
               displayRow.MyItems.Add(DirectCast(titleItems.Item(i).Clone, Item))
            Next
         End If

         ' AddEpigraph and AddInstructions never return Nothing. They substitute a single space
         ' for blank text, so a visible section is still laid out.
         If MyProperties.Epigraph.Visible Then

            epigraphItems = AddEpigraph(textLeft, _
                                        fieldsHeight, _
                                        textWidth)

            fieldsHeight += epigraphItems.Height
            itemsHeight += epigraphItems.Height
            For i = 0 To epigraphItems.Count - 1
               displayRow.MyItems.Add(DirectCast(epigraphItems(i).Clone, Item))
            Next

         End If

         If MyProperties.Instructions.Visible Then

            instructionsItems = AddInstructions(textLeft, _
                                                fieldsHeight, _
                                                textWidth)

            ' Instructions are the last part, so only the total height grows and fieldsHeight is
            ' not advanced.
            itemsHeight += instructionsItems.Height
            For i = 0 To instructionsItems.Count - 1
               displayRow.MyItems.Add(DirectCast(instructionsItems(i).Clone, Item))
            Next

         End If

         ' The row is as tall as the taller of the picture and the text stack, plus the group's
         ' bottom padding. For example, a picture 2000 high with 1400 of text gives 2000 +
         ' BottomPadding.
         If pictureHeight >= itemsHeight Then
            displayRow.Height = pictureHeight
         Else
            displayRow.Height = itemsHeight
         End If
         displayRow.Height += MyProperties.BottomPadding

         displayElement.Height = displayRow.Height
         displayElement.Rows.Add(displayRow)

         ' The column grows by this element's height, so elements added after it are placed below
         ' it.
         column.Height += displayElement.Height
         column.Elements.Add(displayElement)

      Finally

         If displayElement IsNot Nothing Then
            displayElement.Dispose()
         End If

         If displayRow IsNot Nothing Then
            displayRow.Dispose()
         End If

         If fieldsItems IsNot Nothing Then
            fieldsItems.Dispose()
         End If

      End Try

   End Sub

#End Region

#Region "  AddTitle Method  "

   ''' <summary>
   ''' Builds the wrapped title lines, followed by an optional horizontal rule. Height = TopPadding
   ''' + lines × fontHeight + rule height (if visible) + BottomPadding. For example, 50 + 2 × 300 +
   ''' 15 + 100 = 765.
   ''' </summary>
   Private Overloads Function AddTitle(ByVal textLeft As Integer, _
                                       ByVal textTop As Integer, _
                                       ByVal textWidth As Integer) As ItemCollection

      ' The check is for an exact empty string, not a trimmed one, so a title made only of spaces
      ' is still laid out.
      If MyProperties.Title.MyText = String.Empty Then Return Nothing

      Dim myTextLines As ArrayList
      Dim textItem As TextLineItem
      Dim lineItem As LineItem
      Dim fontHeight As Integer
      Dim titleText As String
      Dim myFont As Font = Nothing
      Dim myItems As New ItemCollection

      Dim currentTop = textTop

      Try

         ' get font needed to derive line height and draw text
         myFont = New Font(MyProperties.Title.MyFont.Name, _
                           MyProperties.Title.MyFont.Size, _
                           MyProperties.Title.MyFont.Style)

         ' ------------------- Title -----------------------

         ' derive different lines of text
         myTextLines = StringUtilities.GetTextLines(MyProperties.Title.MyText, _
                                                    textWidth, _
                                                    myFont)

         ' derive font height here
         fontHeight = FontUtilities.GetFontHeight(myFont)

         ' Top padding pushes the first line down and is counted in the returned height, so the
         ' caller's running offset includes it.
         myItems.Height += MyProperties.Title.TopPadding
         currentTop += MyProperties.Title.TopPadding

         ' loop through text lines
         For i = 0 To myTextLines.Count - 1

            titleText = CStr(myTextLines.Item(i))

            ' Each item gets its own clone of the font, because myFont is disposed in the Finally
            ' block once the lines are built.
            textItem = New TextLineItem(titleText, _
                                        DirectCast(myFont.Clone, Font), _
                                        MyProperties.Title.TitleColor, _
                                        textWidth, _
                                        MyProperties.Title.TextAlignment)

            ' set element's index and section index hooks
            textItem.ElementIndex = Index
            textItem.SectionIndex = SectionIndex

            ' set location
            textItem.SetLocationLeft(textLeft, Nothing)
            textItem.SetLocationTop(currentTop)

            ' assign height
            textItem.Height = fontHeight

            ' update height properties
            myItems.Height += fontHeight

            ' add text line to display items collection
            myItems.Add(textItem)

            ' increment currentTop by fontHeight
            currentTop += fontHeight

         Next

         ' -------------------- Line --------------------------

         If MyProperties.Lines.LineVisible Then

            ' The rule spans the full text width and sits directly below the last title line,
            ' before the bottom padding.
            lineItem = New LineItem(MyProperties.Lines.LineColor, textWidth, MyProperties.Lines.LineWidth)
            lineItem.SetLocationLeft(textLeft, textWidth)
            lineItem.ElementIndex = Index
            lineItem.SectionIndex = SectionIndex
            lineItem.SetLocationTop(currentTop)

            myItems.Height += lineItem.Height
            myItems.Add(lineItem)

         End If

         myItems.Height += MyProperties.Title.BottomPadding
         currentTop += MyProperties.Title.BottomPadding

         Return myItems

      Finally
         If myFont IsNot Nothing Then
            myFont.Dispose()
         End If
      End Try

   End Function

#End Region

#Region "  AddEpigraph Method  "

   ''' <summary>
   ''' Builds the wrapped epigraph as left-aligned lines at textTop. Height = lines × fontHeight +
   ''' BottomPadding. Unlike the title, there is no top padding and no rule.
   ''' </summary>
   Private Overloads Function AddEpigraph(ByVal textLeft As Integer, _
                                          ByVal textTop As Integer, _
                                          ByVal textWidth As Integer) As ItemCollection
      Dim myTextLines As ArrayList
      Dim textItem As TextLineItem
      Dim fontHeight As Integer
      Dim epigraphText As String
      Dim myFont As Font = Nothing
      Dim myItems As New ItemCollection

      Dim currentTop As Integer = textTop

      ' Blank text is replaced with one space, so GetTextLines never receives blank text. The
      ' change is written back into the properties and stays after layout.
      If MyProperties.Epigraph.MyText.Trim = String.Empty Then MyProperties.Epigraph.MyText = " "

      Try

         ' get font needed to derive line height and draw text
         myFont = New Font(MyProperties.Epigraph.MyFont.Name, _
                           MyProperties.Epigraph.MyFont.Size, _
                           MyProperties.Epigraph.MyFont.Style)

         ' derive different lines of text
         myTextLines = StringUtilities.GetTextLines(MyProperties.Epigraph.MyText, _
                                                    textWidth, _
                                                    myFont)

         ' derive font height here
         fontHeight = FontUtilities.GetFontHeight(myFont)

         ' loop through text lines
         For i = 0 To myTextLines.Count - 1

            epigraphText = CStr(myTextLines.Item(i))

            ' The epigraph is always left-aligned, whatever alignment the title uses.
            textItem = New TextLineItem(epigraphText, _
                                        DirectCast(myFont.Clone(), Font), _
                                        MyProperties.Epigraph.MyColor, _
                                        textWidth, _
                                        AlignmentEnumeration.Left)

            ' set element's index and section index hooks
            textItem.ElementIndex = Index
            textItem.SectionIndex = SectionIndex

            ' set location
            textItem.SetLocationLeft(textLeft, Nothing)
            textItem.SetLocationTop(currentTop)

            ' assign height
            textItem.Height = fontHeight

            ' update height property
            myItems.Height += fontHeight

            ' add text line to display items collection
            myItems.Add(textItem)

            ' increment currentTop by fontHeight
            currentTop += fontHeight

         Next

         myItems.Height += MyProperties.Epigraph.BottomPadding
         currentTop += MyProperties.Epigraph.BottomPadding

         Return myItems

      Finally
         If myFont IsNot Nothing Then
            myFont.Dispose()
         End If
      End Try

   End Function

#End Region

#Region "  AddInstructions Method  "

   ''' <summary>
   ''' Works like AddEpigraph but adds no bottom padding, so the returned height is only lines ×
   ''' fontHeight.
   ''' </summary>
   Private Overloads Function AddInstructions(ByVal textLeft As Integer, _
                                              ByVal textTop As Integer, _
                                              ByVal textWidth As Integer) As ItemCollection
      Dim myTextLines As ArrayList
      Dim textItem As TextLineItem
      Dim fontHeight As Integer
      Dim instructionsText As String
      Dim myFont As Font = Nothing
      Dim myItems As New ItemCollection
      Dim currentTop As Integer = textTop

      ' As with the epigraph, blank instructions become a single space, and that value is stored
      ' back in the properties.
      If MyProperties.Instructions.MyText.Trim = String.Empty Then MyProperties.Instructions.MyText = " "

      Try

         ' get font needed to derive line height and draw text
         myFont = New Font(MyProperties.Instructions.MyFont.Name, _
                           MyProperties.Instructions.MyFont.Size, _
                           MyProperties.Instructions.MyFont.Style)

         ' derive different lines of text
         myTextLines = StringUtilities.GetTextLines(MyProperties.Instructions.MyText, _
                                                    textWidth, _
                                                    myFont)

         ' derive font height here
         fontHeight = FontUtilities.GetFontHeight(myFont)

         ' loop through text lines
         For i = 0 To myTextLines.Count - 1

            instructionsText = CStr(myTextLines.Item(i))

            textItem = New TextLineItem(instructionsText, _
                                        DirectCast(myFont.Clone(), Font), _
                                        MyProperties.Instructions.MyColor, _
                                        textWidth, _
                                        AlignmentEnumeration.Left)

            ' set element's index and section index hooks
            textItem.ElementIndex = Index
            textItem.SectionIndex = SectionIndex

            ' set location
            textItem.SetLocationLeft(textLeft, Nothing)
            textItem.SetLocationTop(currentTop)

            ' assign height
            textItem.Height = fontHeight

            ' update height property
            myItems.Height += fontHeight

            ' add text line to display items collection
            myItems.Add(textItem)

            ' increment currentTop by fontHeight
            currentTop += fontHeight

         Next

         Return myItems

      Finally
         If myFont IsNot Nothing Then
            myFont.Dispose()
         End If
      End Try

   End Function

#End Region

#Region "  AddFields Method  "

   ''' <summary>
   ''' Lays out two fields side by side in two columns, each half the text width, after tag values
   ''' are substituted. Height = rows × fontHeight + rule height (if visible) +
   ''' Fields.BottomPadding. The row count is set by the longer column.
   ''' </summary>
   Private Overloads Function AddFields(ByVal fieldText1 As String, _
                                        ByVal fieldText2 As String, _
                                        ByVal textLeft As Integer, _
                                        ByVal textTop As Integer, _
                                        ByVal textWidth As Integer) As ItemCollection

      Dim myFirstElementTextLines As ArrayList
      Dim mySecondElementTextLines As ArrayList
      Dim textItem As TextLineItem = Nothing
      Dim fontHeight As Integer
      ' Integer division drops any remainder. For example, a text width of 8091 gives two columns
      ' of 4045, and the last unit is unused.
      Dim elementOneWidth As Integer = textWidth \ 2
      Dim myFont As Font = Nothing
      Dim myItems As New ItemCollection

      Dim currentTop As Integer = textTop

      Try

         ' get font needed to derive line height and draw text
         myFont = New Font(MyProperties.Fields.MyFont.Name, _
                           MyProperties.Fields.MyFont.Size, _
                           MyProperties.Fields.MyFont.Style)

         ' Dates are inserted before the serial, version and file tags are replaced.
         fieldText1 = StringUtilities.InsertDate(fieldText1)
         fieldText2 = StringUtilities.InsertDate(fieldText2)

         ' ensure that serial number is displayed - yes I am paranoid
         If StringUtilities.HasSerialNumberTag(fieldText1) Then
            ' Each tag value is inserted only into the field that contains the tag. Any hit in
            ' either field sets the flag.
            fieldText1 = StringUtilities.InsertTagValue("<sn>", SerialNumber, fieldText1)
            HasSerialNumberTag = True
         End If

         If StringUtilities.HasSerialNumberTag(fieldText2) Then
            fieldText2 = StringUtilities.InsertTagValue("<sn>", SerialNumber, fieldText2)
            HasSerialNumberTag = True
         End If

         ' ensure that version number is displayed - yes I am paranoid
         If StringUtilities.HasVersionNumberTag(fieldText1) Then
            fieldText1 = StringUtilities.InsertTagValue("<v>", VersionNumber, fieldText1)
            HasVersionNumberTag = True
         End If

         If StringUtilities.HasVersionNumberTag(fieldText2) Then
            fieldText2 = StringUtilities.InsertTagValue("<v>", VersionNumber, fieldText2)
            HasVersionNumberTag = True
         End If

         ' ensure that path name is displayed - yes I am paranoid
         HasFileTag = False

         If StringUtilities.HasFileTag(fieldText1) Then
            fieldText1 = StringUtilities.InsertFileName(FilePath, FileName, fieldText1)
            HasFileTag = True
         End If

         If StringUtilities.HasFileTag(fieldText2) Then
            fieldText2 = StringUtilities.InsertFileName(FilePath, FileName, fieldText2)
            HasFileTag = True
         End If

         ' derive different lines of text
         ' Reduce field width by 25 twips to ensure that there is room enough to print '] symbol
         Const widthReduction As Integer = 25
         ' Only the first column wraps at the reduced width. For example, with columns of 4045 the
         ' first wraps at 4020, while its items are still given a width of 4045.
         myFirstElementTextLines = StringUtilities.GetTextLines(fieldText1, _
                                                                elementOneWidth - widthReduction, _
                                                                myFont)

         mySecondElementTextLines = StringUtilities.GetTextLines(fieldText2, _
                                                                 elementOneWidth, _
                                                                 myFont)

         ' derive font height here
         fontHeight = FontUtilities.GetFontHeight(myFont)

         ' derive number of rows
         Dim rowCount As Integer

         ' rowCount takes the larger line count. For example, 3 lines against 1 gives 3 rows, and
         ' the shorter column is left empty on rows 2 and 3.
         If myFirstElementTextLines.Count < mySecondElementTextLines.Count Then
            rowCount = mySecondElementTextLines.Count
         Else
            rowCount = myFirstElementTextLines.Count
         End If

         For i As Integer = 0 To rowCount - 1

            If i < myFirstElementTextLines.Count Then

               textItem = New TextLineItem(CStr(myFirstElementTextLines.Item(i)), _
                                           DirectCast(myFont.Clone, Font), _
                                           MyProperties.Fields.FieldsColor, _
                                           elementOneWidth, _
                                           AlignmentEnumeration.Left)

               textItem.SetLocationLeft(textLeft, Nothing)

               textItem.ElementIndex = Index
               textItem.SectionIndex = SectionIndex
               textItem.SetLocationTop(currentTop)
               textItem.Height = fontHeight

               myItems.Add(textItem)

            End If

            If i < mySecondElementTextLines.Count Then

               ' align second element's left border on element one's right border
               textItem = New TextLineItem(CStr(mySecondElementTextLines.Item(i)), _
                                           DirectCast(myFont.Clone, Font), _
                                           MyProperties.Fields.FieldsColor, _
                                           elementOneWidth, _
                                           AlignmentEnumeration.Left)

               ' The second column starts where the first column's full width ends, not where its
               ' reduced wrap width ends.
               textItem.SetLocationLeft(textLeft + elementOneWidth, Nothing)
               textItem.ElementIndex = Index
               textItem.SectionIndex = SectionIndex

               textItem.SetLocationTop(currentTop)

               textItem.Height = fontHeight
               myItems.Add(textItem)

            End If

            ' increment currentTop by fontHeight
            currentTop += fontHeight

            ' increment items height
            myItems.Height += fontHeight

         Next

         ' The same rule settings draw a line under every field pair as well as under the title.
         If MyProperties.Lines.LineVisible Then

            Dim lineItem As LineItem
            lineItem = New LineItem(MyProperties.Lines.LineColor, textWidth, MyProperties.Lines.LineWidth)
            lineItem.SetLocationLeft(textLeft, textWidth)
            lineItem.ElementIndex = Index
            lineItem.SectionIndex = SectionIndex
            lineItem.SetLocationTop(currentTop)

            myItems.Height += lineItem.Height
            myItems.Add(lineItem)

         End If

         myItems.Height += MyProperties.Fields.BottomPadding
         currentTop += MyProperties.Fields.BottomPadding

         Return myItems

      Finally

         If myFont IsNot Nothing Then
            myFont.Dispose()
         End If

      End Try

   End Function

#End Region

#Region "  AddPicture Method  "

   ''' <summary>
   ''' Returns an image item whose width is the image's own width and whose height is the configured
   ''' frame height. A pictureAlignment of 0 places it at left. Any other value right-aligns it
   ''' within width.
   ''' </summary>
   Private Function AddPicture(ByVal pictureAlignment As Integer, _
                               ByVal left As Integer, _
                               ByVal top As Integer, _
                               ByVal width As Integer) As Item

      ' With no image yet, a clone of the default resource is stored, along with a placeholder
      ' file name, so later layouts and edits reuse it.
      If CurrentImage Is Nothing Then
         CurrentImage = DirectCast(My.Resources.DefaultPicture.Clone, Image)
         MyProperties.Picture.ImageFileName = "Default Picture"
      End If

      Dim imageItem As New ImageItem(CurrentImage, _
                                     CurrentImage.Width, _
                                     MyProperties.Picture.FrameHeight, _
                                     PictureSizeModeEnumeration.Normal, _
                                     AlignmentEnumeration.Left, _
                                     True)

      imageItem.SetLocationTop(top)

      If pictureAlignment = 0 Then
         imageItem.SetLocationLeft(left, 0)
      Else
         imageItem.ImageAlignment = AlignmentEnumeration.Right
         ' Right alignment subtracts the displayed width from the right edge. For example, 0 +
         ' 9600 - 1500 = 8100.
         imageItem.SetLocationLeft(left + width - imageItem.Picture.DisplayWidth, 0)
      End If

      Return imageItem

   End Function

#End Region

#Region "  Helper Methods  "

   ''' <summary>
   ''' Returns the fixed default quotation when the epigraph file does not exist or cannot be loaded
   ''' as a collection. An empty collection returns an empty string, not the default.
   ''' </summary>
   Private Shared Function GetRandomEpigraph() As String

      Dim epigraphsFilePath As String = FileUtilities.AcquireEpigraphsFilePath

      If Not File.Exists(epigraphsFilePath) Then Return GetDefaultEpigraph()

      Dim epigraphs As ArrayList = XmlUtilities.GetCustomTextCollection(epigraphsFilePath)

      If epigraphs Is Nothing Then Return GetDefaultEpigraph()

      Dim myEpigraph As String = String.Empty

      If epigraphs.Count <> 0 Then

         ' The value returned for the collection's count is used directly as an index into the
         ' list.
         Dim myRandom As Integer = Utilities.GetNewRandom(epigraphs.Count)
         myEpigraph = CStr(epigraphs.Item(myRandom))

      End If

      Return myEpigraph

   End Function

   Private Shared Function GetDefaultEpigraph() As String

      Return "The reward of a thing well done is to have done it. - Ralph Waldo Emerson (1803-1938)"

   End Function

   ''' <summary>
   ''' Inserts the current date, with the time stripped and formatted by the current culture,
   ''' wherever dateTag matches. Because Regex.Replace is used, dateTag is read as a regular
   ''' expression, not literal text.
   ''' </summary>
   Private Overloads Shared Function InsertDate(ByVal dateFormat As String, _
                                                ByVal dateTag As String, _
                                                ByVal fieldText As String) As String

      Dim textToInsert As String
      Dim dateNow As Date
      Dim formatProvider As IFormatProvider

      dateNow = Now
      dateNow = dateNow.Date

      ' format date using current culture
      formatProvider = CultureInfo.CurrentCulture
      textToInsert = dateNow.ToString(dateFormat, formatProvider)

      Return Regex.Replace(fieldText, dateTag, textToInsert)

   End Function

#End Region

#Region "  Read/Write Methods  "

   ''' <summary>
   ''' Writes one element named by ElementName, holding the general properties followed by the
   ''' title-group properties. ReadElement reads them in the same order.
   ''' </summary>
   Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
      If writer Is Nothing Then Throw New ArgumentNullException("writer")
      writer.WriteStartElement(ElementName, "http://www.zallalor.com")
      writer = XmlUtilities.WriteProperties(writer, Me, "General")
      writer = MyProperties.WriteProperties(writer)
      writer.WriteEndElement()
      Return writer
   End Function

   ''' <summary>
   ''' Unlike WriteElement, this adds no wrapping element and adds the base class options after this
   ''' element's own properties. ReadOptions mirrors that order.
   ''' </summary>
   Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter
      If writer Is Nothing Then Throw New ArgumentNullException("writer")
      writer = XmlUtilities.WriteProperties(writer, Me, "General")
      writer = MyProperties.WriteProperties(writer)
      writer = MyBase.WriteOptions(writer)
      Return writer
   End Function

   ''' <summary>
   ''' When the iterator is Nothing, no properties are read, but a design group or template still
   ''' gets a new random epigraph.
   ''' </summary>
   Public Overrides Sub ReadElement(ByVal myIterator As XPathNodeIterator)
      If myIterator IsNot Nothing Then
         XmlUtilities.ReadProperties(myIterator, Me, "General", False)
         MyProperties.ReadProperties(myIterator)
      End If

      ' derive epigraph if this is a design group or a template
      If (IsDesignGroup OrElse IsTemplate) Then
         ' This replaces any epigraph that was just read. It may be set to the default quotation
         ' or an empty string, depending on the epigraphs file.
         MyProperties.Epigraph.MyText = GetRandomEpigraph()
      End If

   End Sub

   Public Overrides Sub ReadOptions(ByVal myIterator As XPathNodeIterator)
      If myIterator IsNot Nothing Then
         XmlUtilities.ReadProperties(myIterator, Me, "General", False)
         MyProperties.ReadProperties(myIterator)
         MyBase.ReadOptions(myIterator)
      End If
      ' derive epigraph
      MyProperties.Epigraph.MyText = GetRandomEpigraph()
   End Sub

#End Region

#Region "  Edit Methods  "

   ''' <summary>
   ''' Dispatches a property-grid button to its editor. The result is True only when an editor
   ''' reports that a value changed. Every other id returns False.
   ''' </summary>
   Public Overrides Function EditItem(ByVal propertyId As PropertyIdEnumeration) As Boolean

      Select Case propertyId

         Case PropertyIdEnumeration.ButtonEditTitleGroupTitleFont : Return EditTitleFont()
         Case PropertyIdEnumeration.ButtonEditTitleGroupFieldsFont : Return EditFieldsFont()
         Case PropertyIdEnumeration.ButtonEditTitleGroupEpigraphFont : Return EditEpigraphFont()
         Case PropertyIdEnumeration.ButtonEditInstructionsFont : Return EditInstructionsFont()
         Case PropertyIdEnumeration.ButtonEditElement1 : Return EditElement1()
         Case PropertyIdEnumeration.ButtonEditElement2 : Return EditElement2()
         Case PropertyIdEnumeration.ButtonEditElement3
         Case PropertyIdEnumeration.ButtonEditElement4
         Case PropertyIdEnumeration.ButtonEditElement5
         Case PropertyIdEnumeration.ButtonEditFont

      End Select

      Return False

   End Function

   ''' <summary>
   ''' Opens the picture editor on a clone of the current image, falling back to the default header
   ''' image. The image and file name are replaced only on OK with a non-null result. Otherwise the
   ''' element is unchanged and the method returns False.
   ''' </summary>
   Public Overrides Function EditElement1() As Boolean

      Using editor As New FormPictureEditor

         If CurrentImage Is Nothing Then
            CurrentImage = My.Resources.DefaultHeaderImage
         End If

         editor.ModifiedOriginalImage = ImageUtilities.GetClonedImage(CurrentImage)
         editor.ImageFileName = MyProperties.Picture.ImageFileName

         If editor.ShowDialog = DialogResult.OK Then
            If editor.ModifiedOriginalImage IsNot Nothing Then
               MyProperties.Picture.ImageFileName = editor.ImageFileName
               ' Stores a clone, so the element's image does not share an instance with the editor
               ' that is about to be disposed.
               CurrentImage = ImageUtilities.GetClonedImage(editor.ModifiedOriginalImage)
               Return True
            End If
         End If

         Return False

      End Using

   End Function

   ''' <summary>
   ''' Opens the epigraph dialog with the current text. OK replaces the text, even with blank text,
   ''' which AddEpigraph later turns into a space.
   ''' </summary>
   Public Overrides Function EditElement2() As Boolean

      Using editor As New FormEpigraphs

         editor.TextBoxSelection.Text = MyProperties.Epigraph.MyText

         Dim result As DialogResult = editor.ShowDialog

         If result = DialogResult.OK Then
            MyProperties.Epigraph.MyText = editor.TextBoxSelection.Text
            Return True
         End If

         Return False

      End Using

   End Function

   ''' <summary>
   ''' The four font editors share one pattern. They load the current font, store the dialog's font
   ''' only on OK, and return whether it changed.
   ''' </summary>
   Private Function EditTitleFont() As Boolean

      Using fontEditor As New FormFontDialog
         fontEditor.MyFont = MyProperties.Title.MyFont
         If fontEditor.ShowDialog = DialogResult.OK Then
            MyProperties.Title.MyFont = fontEditor.MyFont
            Return True
         Else
            Return False
         End If
      End Using

   End Function

   Private Function EditEpigraphFont() As Boolean

      Using fontEditor As New FormFontDialog
         fontEditor.MyFont = MyProperties.Epigraph.MyFont
         If fontEditor.ShowDialog = DialogResult.OK Then
            MyProperties.Epigraph.MyFont = fontEditor.MyFont
            Return True
         Else
            Return False
         End If
      End Using

   End Function

   Private Function EditInstructionsFont() As Boolean

      Using fontEditor As New FormFontDialog
         fontEditor.MyFont = MyProperties.Instructions.MyFont
         If fontEditor.ShowDialog = DialogResult.OK Then
            MyProperties.Instructions.MyFont = fontEditor.MyFont
            Return True
         Else
            Return False
         End If
      End Using

   End Function

   Private Function EditFieldsFont() As Boolean

      Using fontEditor As New FormFontDialog
         fontEditor.MyFont = MyProperties.Fields.MyFont
         If fontEditor.ShowDialog = DialogResult.OK Then
            MyProperties.Fields.MyFont = fontEditor.MyFont
            Return True
         Else
            Return False
         End If
      End Using

   End Function

#End Region

#Region "  Clone Method  "

   ''' <summary>
   ''' MemberwiseClone copies every field by reference. The image and the properties object are then
   ''' replaced with their own Clone results, so the copy does not hold the original's instances of
   ''' either.
   ''' </summary>
   Public Overrides Function Clone() As Object
      Dim myTemplate As TitleGroupElement

      myTemplate = DirectCast(MemberwiseClone(), TitleGroupElement)

      If CurrentImage IsNot Nothing Then
         myTemplate.CurrentImage = DirectCast(CurrentImage.Clone, Image)
      End If

      myTemplate.MyProperties = DirectCast(MyProperties.Clone, TitleGroupProperties)

      Return myTemplate
   End Function

#End Region

#Region "  ApplyFontChange Method  "

   ''' <summary>
   ''' A Nothing font is ignored. Enum values outside the four title-group targets leave every font
   ''' unchanged.
   ''' </summary>
   Public Overrides Sub ApplyFontChange(ByVal applyChangeTo As FontChangeEnumeration, _
                                        ByVal newFont As Font)

      If newFont Is Nothing Then Exit Sub

      Select Case applyChangeTo
         Case FontChangeEnumeration.DesignElements_TitleGroupFields
            MyProperties.Fields.MyFont = newFont
         Case FontChangeEnumeration.DesignElements_TitleGroupTitle
            MyProperties.Title.MyFont = newFont
         Case FontChangeEnumeration.DesignElements_TitleGroupEpigraph
            MyProperties.Epigraph.MyFont = newFont
         Case FontChangeEnumeration.DesignElements_TitleGroupInstructions
            MyProperties.Instructions.MyFont = newFont
      End Select

   End Sub

#End Region

#Region "  ApplyColorChange Method  "

   ''' <summary>
   ''' Works like ApplyFontChange for colors. There is no null check, because Color is a structure.
   ''' Targets outside the four listed cases are ignored.
   ''' </summary>
   Public Overrides Sub ApplyColorChange(ByVal applyChangeTo As ColorChangeEnumeration, _
                                         ByVal newColor As System.Drawing.Color)

      Select Case applyChangeTo
         Case ColorChangeEnumeration.DesignElements_TitleGroupFields
            MyProperties.Fields.FieldsColor = newColor
         Case ColorChangeEnumeration.DesignElements_TitleGroupTitle
            MyProperties.Title.TitleColor = newColor
         Case ColorChangeEnumeration.DesignElements_TitleGroupEpigraph
            MyProperties.Epigraph.MyColor = newColor
         Case ColorChangeEnumeration.DesignElements_TitleGroupInstructions
            MyProperties.Instructions.MyColor = newColor
      End Select

   End Sub

#End Region

End Class

End Namespace
