' Models a wrapped block of styled text in a document layout. The user edits it in a
' SmartPropertyGrid, it lays itself out as rows in a display column, and it is saved to and loaded
' from XML. The font is held twice, as a Font and as a "Name, Size, Style" string, and the MyFont
' and EditMyFont setters keep the two in step. The grid edits the string form, while the font
' dialog works through MyFont. Border and Padding are sub-objects that add their own grid rows,
' layout spacing and XML beside the element's own properties.
Imports System.Drawing.Design
Imports System.Xml
Imports System.Xml.XPath

Namespace DocData
Public Class TextElement
    Inherits DesignElement

    ''' <summary>
    ''' Shown until the user types; the Text setter keeps the text at most 1000 characters long.
    ''' </summary>
    Private _text As String = "This is my text block."
    ''' <summary>
    ''' String form of the font that the grid's Font row is bound to; the two font properties keep
    ''' it matched to _myFont.
    ''' </summary>
    Private _editMyFont As String = String.Empty
    Private _myFont As Font
    Private _myColor As Color = Color.Black
    Private _myBackgroundColor As Color = Color.White
    Private _textAlignment As Enumerations.AlignmentEnumeration = Enumerations.AlignmentEnumeration.Left

    <ComponentModel.Browsable(True)>
    <ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
    <ComponentModel.Editor(GetType(Properties.Editors.EditorMultiLineText), GetType(UITypeEditor))>
    Public Property Text() As String
        Get
            Return _text
        End Get
        Set(value As String)
            ' A null assignment is ignored, so the text keeps its previous value; longer input is
            ' cut to its first 1000 characters rather than rejected.
            If value IsNot Nothing Then
                If value.Length > 1000 Then
                    _text = value.Substring(0, 1000)
                Else
                    _text = value
                End If
            End If
        End Set
    End Property

    Public Property EditMyFont() As String
        Get
            Return _editMyFont
        End Get
        Set(value As String)
            ' Assigning the same string again does nothing, which also ends the round trip when
            ' the MyFont setter assigns its own description here.
            If _editMyFont <> value Then
                ' When the string parses to a font, that font replaces _myFont. When it does not,
                ' the bad input is dropped and the string is rebuilt from the current font, so the
                ' grid shows the font still in effect, or nothing when there is none.
                Dim newFont As Font = FontUtilities.GetFontFromPropertyString(value)
                If newFont IsNot Nothing Then
                    _editMyFont = value
                    _myFont = newFont
                Else
                    If _myFont IsNot Nothing Then
                        _editMyFont = _myFont.Name & ", " & _myFont.Size & ", " & _myFont.Style.ToString()
                    Else
                        _editMyFont = String.Empty
                    End If
                End If
            End If
        End Set
    End Property

    <ComponentModel.Browsable(True)>
    Public Property MyFont() As Font
        Get
            Return _myFont
        End Get
        Set(value As Font)
            ' The string built here, for example "Arial, 12, Bold", goes through the EditMyFont
            ' setter. That setter parses it and, when parsing returns a font, stores that font in
            ' _myFont in place of the value just assigned.
            _myFont = value
            If _myFont IsNot Nothing Then
                EditMyFont = _myFont.Name & ", " & _myFont.Size & ", " & _myFont.Style.ToString()
            Else
                EditMyFont = String.Empty
            End If
        End Set
    End Property

    <ComponentModel.Browsable(True)>
    <ComponentModel.Editor(GetType(Properties.Editors.EditorColor), GetType(UITypeEditor))>
    <VisualHint.SmartPropertyGrid.ForceEditor()>
    Public Property MyColor() As Color
        Get
            Return _myColor
        End Get
        Set(value As Color)
            _myColor = value
        End Set
    End Property

    <ComponentModel.Browsable(True)>
    <ComponentModel.Editor(GetType(Properties.Editors.EditorColor), GetType(UITypeEditor))>
    <VisualHint.SmartPropertyGrid.ForceEditor()>
    Public Property MyBackgroundColor() As Color
        Get
            Return _myBackgroundColor
        End Get
        Set(value As Color)
            _myBackgroundColor = value
        End Set
    End Property

    <ComponentModel.Browsable(True)>
    Public Property TextAlignment() As Enumerations.AlignmentEnumeration
        Get
            Return _textAlignment
        End Get
        Set(value As Enumerations.AlignmentEnumeration)
            _textAlignment = value
        End Set
    End Property

    ''' <summary>
    ''' Builds one root category of rows, each bound to a property of this element by name, then
    ''' lets Border and Padding append their own rows to the same category. Every row is tagged
    ''' Refresh, and the category itself carries the Category tag.
    ''' </summary>
    Public Overrides Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If
        Dim category As VisualHint.SmartPropertyGrid.PropertyEnumerator = propGrid.AppendRootCategory(1, "Element Options")
        category.Property.Tag = Enumerations.PropertyTagEnumeration.Category
        Dim item As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        item = propGrid.AppendProperty(category, 1, "Text", Me, "Text", "")
        item.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        item.Property.Comment = "Sets the text. Maximum length is 1000 characters."
        ' The Font row uses the ButtonEditFont id, which is the id EditItem answers by opening the
        ' font dialog; the row shows and edits the EditMyFont string rather than the Font itself.
        item = propGrid.AppendProperty(category, Enumerations.PropertyIdEnumeration.ButtonEditFont, "Font", Me, "EditMyFont", "")
        item.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        item.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        item.Property.Comment = "The font used to display the title. Press the ellipsis button to display the font selection dialog. Maximum font size is 144 points."
        item = propGrid.AppendProperty(category, 1, "Color", Me, "MyColor", "")
        item.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        item.Property.Comment = "The color used to display the title text. Press the ellipsis button to display the color selection dialog."
        item = propGrid.AppendProperty(category, 1, "Background Color", Me, "MyBackgroundColor", "")
        item.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        item.Property.Comment = "The color used to display the background. Press the ellipsis button to display the color selection dialog."
        item = propGrid.AppendProperty(category, 1, "Text Alignment", Me, "TextAlignment", "")
        item.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        item.Property.Comment = "Determines the alignment for the text."
        Border.GetProperties(propGrid, category, "Border")
        Padding.GetProperties(propGrid, category, "Padding")
    End Sub

    Public Sub New()
        ' Defaults come from the application-wide text-block font and color; text blocks get
        ' padding of 10 on every side and no border line.
        MyFont = FontUtilities.GetFontClone(FormWorkspace.AppSettings.MyDocumentFonts.FontTextBlocks)
        MyColor = FormWorkspace.AppSettings.MyDocumentColors.ColorTextBlocks
        ElementName = "TextBlockElement"
        Name = "Text Block"
        Padding.Left = 10
        Padding.Right = 10
        Padding.Top = 10
        Padding.Bottom = 10
        Border.LineWidth = 0
    End Sub

    Public Overrides Sub AddToDisplayColumn(column As DisplayColumn)
        ' Empty or whitespace-only text is replaced with a resource label before layout, and the
        ' replacement stays in Text after the call.
        If Text.Trim() = String.Empty Then
            Text = My.Resources.LabelSpace
        End If

        ' The border width counts in both offsets and twice more in the width. With a 300-wide
        ' column, padding 10 and border 0, this gives paddedLeft 10, paddedRight 10 and
        ' paddedWidth 280.
        Dim paddedLeft As Integer = Padding.Left + Border.LineWidth
        Dim paddedRight As Integer = Padding.Right + Border.LineWidth
        Dim paddedWidth As Integer = column.Width - paddedLeft - paddedRight - (Border.LineWidth * 2)

        Dim displayElement As New DisplayElement
        displayElement.DataElementIndex = Index
        displayElement.DataSectionIndex = column.SectionIndex
        displayElement.Width = column.Width
        displayElement.BackgroundColor = MyBackgroundColor
        displayElement.Padding = Padding
        displayElement.Border = Border

        ' Wrapping is done for the padded width. Each returned string becomes its own row holding
        ' one text item, and the element grows by one font line height per row.
        Dim textLines As ArrayList = Utilities.GetTextLines(Text, paddedWidth, MyFont)
        Dim textLineHeight As Integer = FontUtilities.GetFontHeight(MyFont)

        Dim displayRow As DisplayRow
        Dim textItem As Items.TextLineItem
        For lineIndex As Integer = 0 To textLines.Count - 1
            displayRow = New DisplayRow(paddedWidth, paddedLeft)
            textItem = New Items.TextLineItem(CStr(textLines(lineIndex)), MyFont, MyColor, paddedWidth, TextAlignment)
            textItem.ElementIndex = Index
            textItem.SectionIndex = column.SectionIndex
            textItem.SetLocationLeft(displayRow.CurrentLeft, paddedWidth)
            textItem.SetLocationTop(displayRow.CurrentTop)
            textItem.Height = textLineHeight
            displayRow.Height = textLineHeight
            displayRow.MyItems.Add(textItem)
            displayElement.Height += displayRow.Height
            displayElement.Rows.Add(displayRow)
        Next

        'Set height
        displayElement.Height += Padding.Top + Padding.Bottom + (Border.LineWidth * 2)
        ' The height already includes top and bottom padding plus two border widths: 3 lines of
        ' height 20 with padding 10 and border 0 give 60 + 20 + 0 = 80, which is added to the
        ' column's running height.
        column.Height += displayElement.Height
        column.Elements.Add(displayElement)
    End Sub
    ''' <summary>
    ''' Responds only to a change aimed at text blocks, and a null font leaves the current one. The
    ''' assignment goes through MyFont so the string form follows.
    ''' </summary>
    Public Overrides Sub ApplyFontChange(applyChangeTo As Enumerations.FontChangeEnumeration, newFont As Font)
        If applyChangeTo = Enumerations.FontChangeEnumeration.DesignElements_TextBlocks Then
            If newFont IsNot Nothing Then
                MyFont = newFont
            End If
        End If
    End Sub

    Public Overrides Sub ApplyColorChange(applyChangeTo As Enumerations.ColorChangeEnumeration, newColor As Color)
        If applyChangeTo = Enumerations.ColorChangeEnumeration.DesignElements_TextBlocks Then
            ' In VB, comparing a Color with Nothing compares it with the default Color value, so
            ' an empty color is ignored and only a real color replaces the current one.
            If newColor <> Nothing Then
                MyColor = newColor
            End If
        End If
    End Sub

    ''' <summary>
    ''' Wraps the general properties, then border, then padding in one element named by ElementName;
    ''' the same writer is returned so calls can be chained.
    ''' </summary>
    Public Overrides Function WriteElement(writer As XmlWriter) As XmlWriter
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
    ''' Writes the same content as WriteElement but without an enclosing element, so the caller
    ''' supplies the surrounding XML.
    ''' </summary>
    Public Overrides Function WriteOptions(writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = Border.WriteProperties(writer)
        writer = Padding.WriteProperties(writer)

        Return writer
    End Function

    ''' <summary>
    ''' A null iterator is skipped silently. Otherwise the general properties are read before Border
    ''' and Padding, the same order WriteElement writes them.
    ''' </summary>
    Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General", "MyTextElementProperties")
            Border.ReadProperties(iterator)
            Padding.ReadProperties(iterator)
        End If
    End Sub

    Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General", "MyTextElementProperties")
            Border.ReadProperties(iterator)
            Padding.ReadProperties(iterator)
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the font dialog was confirmed; any other property id, and a cancelled
    ''' dialog, return False.
    ''' </summary>
    Public Overrides Function EditItem(propertyId As Enumerations.PropertyIdEnumeration) As Boolean
        Select Case propertyId
            Case Enumerations.PropertyIdEnumeration.ButtonEditFont
                Return EditFont()
        End Select
        Return False
    End Function

    Private Function EditFont() As Boolean
        ' The dialog is seeded with the current font. On OK the result goes through MyFont, so
        ' EditMyFont is rebuilt too.
        Dim fontDialog As New FormFontDialog()
        fontDialog.MyFont = MyFont

        If fontDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            MyFont = fontDialog.MyFont
            Return True
        End If

        Return False
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone leaves the copy sharing this element's font, border and padding. Each is
        ' therefore replaced with its own clone before the copy is passed to the one-argument
        ' Clone overload, whose result is returned.
        Dim copy As TextElement = CType(MemberwiseClone(), TextElement)
        copy.MyFont = CType(MyFont.Clone(), Font)
        copy.Border = CType(Border.Clone(), Properties.Common.BorderProperties)
        copy.Padding = CType(Padding.Clone(), Properties.Common.PaddingProperties)
        copy = CType(Clone(copy), TextElement)
        Return copy
    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ''' <summary>
    ''' Disposes the font only on the first call with disposing True; the Finally makes sure the
    ''' base class is disposed even if that throws.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        Try
            If Not disposedValue Then
                If disposing Then
                    _myFont.Dispose()
                End If
            End If
            disposedValue = True
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#End Region

End Class
End Namespace
