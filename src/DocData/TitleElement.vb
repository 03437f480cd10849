' Models a document title: a short block of styled text that the user edits in a
' SmartPropertyGrid. It lays itself out as wrapped rows in a display column and is written to and
' read from XML. The font lives both as a Font and as a "Name, Size, Style" string, and the MyFont
' and EditMyFont setters keep the two in step. The grid edits the string, while the font dialog
' works through MyFont. Border and Padding objects take part in every step, adding grid rows,
' layout spacing and XML beside the title's own properties.
Imports System.Drawing.Design
Imports System.Xml
Imports System.Xml.XPath

Namespace DocData
Public Class TitleElement
    Inherits DesignElement

    ''' <summary>
    ''' Initial title; the Text setter caps the title at 500 characters.
    ''' </summary>
    Private _text As String = "MY TITLE"
    Private _editMyFont As String = String.Empty
    Private _myFont As Font
    Private _myColor As Color = Color.Black
    Private _myBackgroundColor As Color = Color.White
    Private _textAlignment As Enumerations.AlignmentEnumeration = Enumerations.AlignmentEnumeration.Left

    <ComponentModel.Browsable(True)>
    Public Property Text() As String
        Get
            Return _text
        End Get
        Set(value As String)
            ' Null leaves the title unchanged; input over 500 characters keeps only its first 500.
            If value IsNot Nothing Then
                If value.Length > 500 Then
                    _text = value.Substring(0, 500)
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
            ' Skipping an unchanged string is what ends the round trip when MyFont assigns its own
            ' description here.
            If _editMyFont <> value Then
                ' A string that parses replaces the font. One that does not is discarded, and the
                ' displayed string falls back to a description of the font still in use, or to
                ' empty when there is none.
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
            ' Assigns the font, then pushes its description, such as "Times New Roman, 18, Bold",
            ' through EditMyFont. That setter replaces _myFont with the parsed result whenever
            ' parsing returns a font.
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
    ''' Appends a "Title Options" category whose rows are bound by property name to this element,
    ''' then lets Border and Padding add their rows under it. Every row is tagged Refresh.
    ''' </summary>
    Public Overrides Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If
        Dim category As VisualHint.SmartPropertyGrid.PropertyEnumerator = propGrid.AppendRootCategory(1, "Title Options")
        category.Property.Tag = Enumerations.PropertyTagEnumeration.Category
        Dim item As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        item = propGrid.AppendProperty(category, 1, "Title", Me, "Text", "")
        ' The title row uses the multiline edit feel and look at twice the normal row height.
        item.Property.Feel = propGrid.GetRegisteredFeel("multilineedit")
        item.Property.HeightMultiplier = 2
        item.Property.Look = New VisualHint.SmartPropertyGrid.PropertyMultilineEditLook()
        item.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        item.Property.Comment = "Set the text for the title. Maximum length is 1000 characters."
        ' The font row carries the ButtonEditFont id that EditItem matches, and it edits the
        ' EditMyFont string rather than the Font itself.
        item = propGrid.AppendProperty(category, Enumerations.PropertyIdEnumeration.ButtonEditFont, "Font", Me, "EditMyFont", "")
        item.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        item.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        item.Property.Comment = "The font used to display the card items. Press the ellipsis button to display the font selection dialog. Maximum font size is 144 points."
        item = propGrid.AppendProperty(category, 1, "Color", Me, "MyColor", "")
        item.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        item.Property.Comment = "The color used to display the title text. Press the ellipsis button to display the color selection dialog."
        item = propGrid.AppendProperty(category, 1, "Background Color", Me, "MyBackgroundColor", "")
        item.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        item.Property.Comment = "The color used to display the background. Press the ellipsis button to display the color selection dialog."
        item = propGrid.AppendProperty(category, 1, "Text Alignment", Me, "TextAlignment", "")
        item.Property.Value.ForeColor = Color.MidnightBlue
        item.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        item.Property.Comment = "Determines the alignment for the text."
        Border.GetProperties(propGrid, category, "Border")
        Padding.GetProperties(propGrid, category, "Padding")
    End Sub

    Public Sub New()
        ' Defaults come from the application-wide title font and color; titles get padding of 10
        ' on each side and a border line of width 1.
        MyFont = FontUtilities.GetFontClone(FormWorkspace.AppSettings.MyDocumentFonts.FontTitles)
        MyColor = FormWorkspace.AppSettings.MyDocumentColors.ColorTitles
        ElementName = "TitleElement"
        Name = "Title"
        Padding.Left = 10
        Padding.Right = 10
        Padding.Top = 10
        Padding.Bottom = 10
        Border.LineWidth = 1
    End Sub

    Public Overrides Sub AddToDisplayColumn(column As DisplayColumn)
        ' Blank titles are replaced with a resource label before layout, and that label stays in
        ' Text afterwards.
        If Text.Trim() = String.Empty Then
            Text = My.Resources.LabelSpace
        End If

        Dim paddedLeft As Integer = Padding.Left + Border.LineWidth
        Dim paddedRight As Integer = Padding.Right + Border.LineWidth
        ' With the default border of 1, the line width counts in both offsets and twice more in
        ' the width. A 300-wide column with padding 10 gives paddedLeft 11, paddedRight 11 and
        ' paddedWidth 300 - 11 - 11 - 2 = 276.
        Dim paddedWidth As Integer = column.Width - paddedLeft - paddedRight - (Border.LineWidth * 2)

        Dim displayElement As New DisplayElement
        displayElement.DataElementIndex = Me.Index
        displayElement.DataSectionIndex = column.SectionIndex
        displayElement.Width = column.Width
        displayElement.BackgroundColor = MyBackgroundColor
        displayElement.Padding = Padding
        displayElement.Border = Border

        ' Each wrapped line becomes a row with a single text item at the row's current position,
        ' and every row adds one font line height to the element.
        Dim textLines As ArrayList = Utilities.GetTextLines(Text, paddedWidth, MyFont)
        Dim textLineHeight As Integer = FontUtilities.GetFontHeight(MyFont)

        Dim displayRow As DisplayRow
        Dim textItem As Items.TextLineItem
        For lineIndex As Integer = 0 To textLines.Count - 1
            displayRow = New DisplayRow(paddedWidth, paddedLeft)
            textItem = New Items.TextLineItem(CStr(textLines(lineIndex)), MyFont, MyColor, paddedWidth, TextAlignment)
            textItem.ElementIndex = Me.Index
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
        ' By now the height also includes top and bottom padding plus two border widths. For
        ' example, 2 lines of height 24 with padding 10 and border 1 give 48 + 20 + 2 = 70, which
        ' the column adds to its total.
        column.Height += displayElement.Height
        column.Elements.Add(displayElement)
    End Sub

    ''' <summary>
    ''' Only changes aimed at titles apply, and a null font is ignored; going through MyFont keeps
    ''' the string form current.
    ''' </summary>
    Public Overrides Sub ApplyFontChange(applyChangeTo As Enumerations.FontChangeEnumeration, newFont As Font)
        If applyChangeTo = Enumerations.FontChangeEnumeration.DesignElements_Titles Then
            If newFont IsNot Nothing Then
                MyFont = newFont
            End If
        End If
    End Sub

    Public Overrides Sub ApplyColorChange(applyChangeTo As Enumerations.ColorChangeEnumeration, newColor As Color)
        If applyChangeTo = Enumerations.ColorChangeEnumeration.DesignElements_Titles Then
            ' Nothing here means the default Color, so an empty color leaves the title color
            ' unchanged.
            If newColor <> Nothing Then
                MyColor = newColor
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes one element named by ElementName containing the general properties, then border, then
    ''' padding, and hands back the same writer.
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
    ''' Writes the same content as WriteElement, with no enclosing element of its own.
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
    ''' Reads in the order WriteElement writes; a null iterator leaves the element untouched.
    ''' </summary>
    Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General", "MyTitleElementProperties")
            Border.ReadProperties(iterator)
            Padding.ReadProperties(iterator)
        End If
    End Sub

    Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General", "MyTitleElementProperties")
            Border.ReadProperties(iterator)
            Padding.ReadProperties(iterator)
        End If
    End Sub

    ''' <summary>
    ''' Only the font button opens a dialog, and True means the font was changed; every other id
    ''' returns False.
    ''' </summary>
    Public Overrides Function EditItem(propertyId As Enumerations.PropertyIdEnumeration) As Boolean
        Select Case propertyId
            Case Enumerations.PropertyIdEnumeration.ButtonEditFont
                Return EditFont()
        End Select
        Return False
    End Function

    Private Function EditFont() As Boolean
        Dim fontDialog As New FormFontDialog()
        fontDialog.MyFont = MyFont

        ' Cancelling leaves the font as it was. OK assigns through MyFont, so the string form is
        ' refreshed.
        If fontDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            MyFont = fontDialog.MyFont
            Return True
        End If

        Return False
    End Function

    Public Overrides Function Clone() As Object
        ' A memberwise copy shares font, border and padding with this title, so each is replaced
        ' with its own clone before the one-argument Clone overload finishes the copy.
        Dim copy As TitleElement = CType(MyBase.MemberwiseClone(), TitleElement)
        copy.MyFont = CType(MyFont.Clone(), Font)
        copy.Border = CType(Border.Clone(), Properties.Common.BorderProperties)
        copy.Padding = CType(Padding.Clone(), Properties.Common.PaddingProperties)
        copy = CType(Clone(copy), TitleElement)
        Return copy
    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ''' <summary>
    ''' The font is disposed at most once and only when disposing is True; the base Dispose runs
    ''' even if that throws.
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
