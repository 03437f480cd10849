' Provides a design element that shows one quoted text block with its own font, text color,
' background color, alignment, border and padding. GetProperties lists these in the property grid,
' and the Text and Font buttons reach EditItem, which opens a text selector or font dialog.
' AddToDisplayColumn wraps the text to the column's inner width and builds one display row per
' wrapped line. The element owns its font: MyFont stores a clone, EditMyFont keeps a text form of
' it in step, and a replaced font is disposed. Reading options, or reading an element that is a
' template or design group, replaces the text with a random entry from the custom epigraph file or
' a fixed default.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Xml.XPath

Imports VisualHint.SmartPropertyGrid

Imports ZallaLor.MathResourceStudio7.DesignElements
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.Properties.Common

Namespace DocData

    Public Class EpigraphElement

        Inherits DesignElement

#Region "Private Member Variables"

        Private m_newText As Boolean

#End Region

#Region "Public Properties"

        <Browsable(True)>
        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                ' Nothing is ignored and the previous text kept; a 1200-character value is cut to
                ' its first 1000 characters, the limit the grid's comment states.
                If value Is Nothing Then Return
                If value.Length > 1000 Then
                    _text = value.Substring(0, 1000)
                Else
                    _text = value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Default text, kept until a file read, dialog or random pick replaces it.
        ''' </summary>
        Private _text As String = "You have brains in your head. You have feet in your shoes. You can steer yourself any direction you choose. - Dr. Seuss, ""Oh, the Places You'll Go!"""

        ''' <summary>
        ''' Text form of MyFont shown in the grid's Font row. An unchanged value returns at once. If
        ''' FontUtilities parses the new text, that text is stored, the parsed font replaces _myFont
        ''' and the old font is disposed. If it does not parse, the text reverts to the current
        ''' font's "Name, Size, Style" form, or to empty when there is no font, so an invalid entry
        ''' in the grid snaps back.
        ''' </summary>
        Public Property EditMyFont As String
            Get
                Return _editMyFont
            End Get
            Set(value As String)
                If _editMyFont = value Then Return
                Dim newFont As Font = FontUtilities.GetFontFromPropertyString(value)
                If newFont IsNot Nothing Then
                    _editMyFont = value
                    Dim oldFont As Font = _myFont
                    _myFont = newFont
                    If oldFont IsNot Nothing Then oldFont.Dispose()
                Else
                    If _myFont IsNot Nothing Then
                        _editMyFont = _myFont.Name & ", " & _myFont.Size & ", " & _myFont.Style.ToString
                    Else
                        _editMyFont = String.Empty
                    End If
                End If
            End Set
        End Property
        Private _editMyFont As String = String.Empty

        <Browsable(True)>
        Public Property MyFont As Font
            Get
                Return _myFont
            End Get
            Set(value As Font)
                ' Setting the font also rebuilds EditMyFont. If that description differs from the
                ' stored one and parses, _myFont is replaced by the font parsed from it.
                ' The element keeps its own copy, so it can dispose it without touching a font the
                ' caller still uses or hands to other elements.
                Dim previousFont As Font = _myFont
                _myFont = If(value Is Nothing, Nothing, DirectCast(value.Clone(), Font))
                If _myFont IsNot Nothing Then
                    EditMyFont = _myFont.Name & ", " & _myFont.Size & ", " & _myFont.Style.ToString()
                Else
                    EditMyFont = String.Empty
                End If
                ' previousFont is the font held before this call; the IsNot value test keeps a
                ' caller's instance from being disposed when that same instance is set again.
                If previousFont IsNot Nothing AndAlso previousFont IsNot value Then previousFont.Dispose()
            End Set
        End Property
        Private _myFont As Font

        <Browsable(True)>
        <Editor(GetType(Properties.Editors.EditorColor), GetType(UITypeEditor))>
        <ForceEditorAttribute>
        Public Property MyColor As Color
            Get
                Return _myColor
            End Get
            Set(value As Color)
                _myColor = value
            End Set
        End Property
        ''' <summary>
        ''' Black on white is the default; the constructor then loads the text color from the
        ''' application settings.
        ''' </summary>
        Private _myColor As Color = Color.Black

        <Browsable(True)>
        <Editor(GetType(Properties.Editors.EditorColor), GetType(UITypeEditor))>
        <ForceEditorAttribute()>
        Public Property MyBackgroundColor As Color
            Get
                Return _myBackgroundColor
            End Get
            Set(value As Color)
                _myBackgroundColor = value
            End Set
        End Property
        Private _myBackgroundColor As Color = Color.White

        <Browsable(True)>
        Public Property TextAlignment As AlignmentEnumeration
            Get
                Return _textAlignment
            End Get
            Set(value As AlignmentEnumeration)
                _textAlignment = value
            End Set
        End Property
        Private _textAlignment As AlignmentEnumeration = AlignmentEnumeration.Left

#End Region

#Region "Overridden Methods and Properties"

        ''' <summary>
        ''' All rows go into one root category. Text and Font use the edit-button feel with the
        ''' ButtonEditElement1 and ButtonEditFont ids that EditItem dispatches on, while the color
        ''' and alignment rows share id 1. Border and Padding then append their own rows to the same
        ''' category.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))
            Dim category As PropertyEnumerator = propGrid.AppendRootCategory(1, "Element Options")
            category.Property.Tag = PropertyTagEnumeration.Category

            Dim pe As PropertyEnumerator = Nothing

            pe = propGrid.AppendProperty(category, PropertyIdEnumeration.ButtonEditElement1, "Text", Me, NameOf(Text), "")
            pe.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            pe.Property.Tag = PropertyTagEnumeration.Refresh
            pe.Property.ImageIndex = 0
            pe.Property.Comment = "Sets the epigraph text. Maximum length is 1000 characters. Press the ellipsis button to display the epigraph selector."

            ' Bound to the EditMyFont string rather than MyFont, so typed text goes through its
            ' parse-and-revert setter.
            pe = propGrid.AppendProperty(category, PropertyIdEnumeration.ButtonEditFont, "Font", Me, NameOf(EditMyFont), "")
            pe.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            pe.Property.Tag = PropertyTagEnumeration.Refresh
            pe.Property.Comment = "The font used to display the epigraph. Press the ellipsis button to display the font selection dialog. Maximum font size is 144 points."

            pe = propGrid.AppendProperty(category, 1, "Color", Me, NameOf(MyColor), "")
            pe.Property.Tag = PropertyTagEnumeration.Refresh
            pe.Property.Comment = "The color used to display the epigraph text. Press the ellipsis button to display the color selection dialog."

            pe = propGrid.AppendProperty(category, 1, "Background Color", Me, NameOf(MyBackgroundColor), "")
            pe.Property.Tag = PropertyTagEnumeration.Refresh
            pe.Property.Comment = "The color used to display the background. Press the ellipsis button to display the color selection dialog."

            pe = propGrid.AppendProperty(category, 1, "Text Alignment", Me, NameOf(TextAlignment), "")
            pe.Property.Tag = PropertyTagEnumeration.Refresh
            pe.Property.Comment = "Determines the alignment for the text."

            Border.GetProperties(propGrid, category, "Border")
            Padding.GetProperties(propGrid, category, "Padding")
        End Sub

#End Region

#Region "Constructor"

        Public Sub New()
            ' FontUtilities returns a copy of the settings font, and the MyFont setter clones
            ' again, so the element owns the font it will dispose.
            MyFont = FontUtilities.GetFontClone(My.Forms.FormWorkspace.AppSettings.MyDocumentFonts.FontEpigraphs)
            MyColor = My.Forms.FormWorkspace.AppSettings.MyDocumentColors.ColorEpigraphs
            ElementName = NameOf(EpigraphElement)
            Name = "Epigraph"
            ' Ten units of padding on each side and no border line by default.
            Padding.Left = 10
            Padding.Right = 10
            Padding.Top = 10
            Padding.Bottom = 10
            Border.LineWidth = 0
        End Sub

#End Region

#Region "Public Methods"

        Public Overrides Sub AddToDisplayColumn(ByVal column As DisplayColumn)
            ' Blank or whitespace text is replaced in the stored Text itself, not only for this
            ' layout pass.
            If Text.Trim = String.Empty Then Text = My.Resources.LabelSpace
            Dim leftIndent As Integer = Padding.Left + Border.LineWidth
            Dim rightIndent As Integer = Padding.Right + Border.LineWidth
            ' With a 300-wide column, padding 10/10 and border 0 the text width is 280; with
            ' border 2 it is 300 - 12 - 12 - 4 = 272.
            Dim widthCalc As Integer = column.Width - leftIndent - rightIndent - (Border.LineWidth * 2)

            Dim element As New DisplayElement
            element.DataElementIndex = Index
            element.DataSectionIndex = column.SectionIndex
            element.Width = column.Width
            element.BackgroundColor = MyBackgroundColor
            ' The display element shares these Padding and Border objects rather than copies.
            element.Padding = Padding
            element.Border = Border

            Dim lines As ArrayList = Utilities.GetTextLines(Text, widthCalc, MyFont)

            Dim fontHeight As Integer = FontUtilities.GetFontHeight(MyFont)

            ' Each wrapped line gets its own row holding one TextLineItem, and every row is one
            ' font height tall.
            For f As Integer = 0 To lines.Count - 1
                Dim row As New DisplayRow(widthCalc, leftIndent)
                Dim line As String = CStr(lines(f))
                Dim item As New TextLineItem(line, MyFont, MyColor, widthCalc, TextAlignment)
                item.ElementIndex = Index
                item.SectionIndex = column.SectionIndex
                item.SetLocationLeft(row.CurrentLeft, widthCalc)
                item.SetLocationTop(row.CurrentTop)
                item.Height = fontHeight
                row.Height = fontHeight
                row.MyItems.Add(item)
                element.Height += row.Height
                element.Rows.Add(row)
            Next

            ' Three lines at font height 20 with padding 10/10 and border 0 give 60 + 20 = 80,
            ' which is also added to the column's height.
            element.Height += Padding.Top + Padding.Bottom + (Border.LineWidth * 2)
            column.Height += element.Height
            column.Elements.Add(element)
        End Sub

        Public Overrides Sub ApplyFontChange(ByVal applyChangeTo As FontChangeEnumeration, ByVal newFont As Font)
            If applyChangeTo <> FontChangeEnumeration.DesignElements_Epigraphs Then Return
            ' Nothing is ignored; MyFont clones the given font, so the caller keeps ownership of
            ' newFont.
            If newFont IsNot Nothing Then MyFont = newFont
        End Sub

        Public Overrides Sub ApplyColorChange(ByVal applyChangeTo As ColorChangeEnumeration, ByVal newColor As Color)
            If applyChangeTo <> ColorChangeEnumeration.DesignElements_Epigraphs Then Return
            ' Comparing with Nothing tests against the default Color value, so an empty color
            ' leaves MyColor unchanged.
            If newColor <> Nothing Then MyColor = newColor
        End Sub

#End Region

#Region "Private Methods"

        ''' <summary>
        ''' A missing file or an unreadable collection falls back to the fixed default; a file with
        ''' no entries sets Text to empty, which AddToDisplayColumn later replaces with a space
        ''' label.
        ''' </summary>
        Public Sub GetRandomEpigraph()
            Dim customPath As String = FileUtilities.AcquireEpigraphsFilePath()
            If Not IO.File.Exists(customPath) Then GetDefaultEpigraph() : Return
            Dim epigraphs As ArrayList = XmlUtilities.GetCustomTextCollection(customPath)
            If epigraphs Is Nothing Then GetDefaultEpigraph() : Return
            Dim epigraphText As String = String.Empty
            If epigraphs.Count <> 0 Then
                Dim rn As Integer = Utilities.GetNewRandom(epigraphs.Count)
                epigraphText = CStr(epigraphs(rn))
            End If
            Me.Text = epigraphText
        End Sub

        Private Sub GetDefaultEpigraph()
            Text = "The reward of a thing well done is to have done it. - Ralph Waldo Emerson (1803-1938)"
        End Sub

#End Region

#Region "Xml Methods"

        ''' <summary>
        ''' Writes one wrapping element named by ElementName, with the General properties, then
        ''' Border, then Padding inside it; the base write is not called, so the property expansion
        ''' is not written.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As Xml.XmlWriter) As Xml.XmlWriter
            If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = Border.WriteProperties(writer)
            writer = Padding.WriteProperties(writer)
            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' Same content as WriteElement but without the wrapping element, so the caller supplies
        ''' the enclosing tag.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As Xml.XmlWriter) As Xml.XmlWriter
            If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = Border.WriteProperties(writer)
            writer = Padding.WriteProperties(writer)
            Return writer
        End Function

        ''' <summary>
        ''' Reading is skipped for a Nothing iterator, yet a template or design group still picks a
        ''' random epigraph, so each use of such a source gets a new quote.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            If iterator IsNot Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General", "MyQuoteElementProperties")
                Border.ReadProperties(iterator)
                Padding.ReadProperties(iterator)
            End If
            If IsDesignGroup OrElse IsTemplate Then GetRandomEpigraph()
        End Sub

        ''' <summary>
        ''' Unlike ReadElement, options reading always replaces the text with a random epigraph.
        ''' </summary>
        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            If iterator IsNot Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General", "MyQuoteElementProperties")
                Border.ReadProperties(iterator)
                Padding.ReadProperties(iterator)
            End If
            GetRandomEpigraph()
        End Sub

#End Region

#Region "Protected Methods"

        ''' <summary>
        ''' Returns True only when a dialog accepted a change; any other id returns False.
        ''' </summary>
        Public Overrides Function EditItem(ByVal propertyId As PropertyIdEnumeration) As Boolean
            Select Case propertyId
                Case PropertyIdEnumeration.ButtonEditFont
                    Return EditFont()
                Case PropertyIdEnumeration.ButtonEditElement1
                    Return EditText()
                Case Else
                    Return False
            End Select
        End Function

        Public Overrides Function EditElement1() As Boolean
            Return EditText()
        End Function

        ''' <summary>
        ''' The dialog starts with the current text; on OK the Text setter still applies the
        ''' 1000-character cut, and Cancel leaves Text as it was.
        ''' </summary>
        Private Function EditText() As Boolean
            Using dialog As New FormEpigraphs
                dialog.TextBoxSelection.Text = Text
                Dim result As DialogResult = dialog.ShowDialog()
                If result = DialogResult.OK Then
                    Text = dialog.TextBoxSelection.Text
                    Return True
                Else
                    Return False
                End If
            End Using
        End Function

        ''' <summary>
        ''' On OK the MyFont setter clones the dialog's font before the dialog is disposed, so the
        ''' element does not keep the dialog's instance.
        ''' </summary>
        Private Function EditFont() As Boolean
            Using fontDialog As New FormFontDialog
                fontDialog.MyFont = MyFont
                Dim response As DialogResult = fontDialog.ShowDialog()
                If response = DialogResult.OK Then
                    MyFont = fontDialog.MyFont
                    Return True
                Else
                    Return False
                End If
            End Using
        End Function

#End Region

#Region "Clone Methods"

        Public Overrides Function Clone() As Object
            ' MemberwiseClone shares _myFont with the original; clearing it first means the MyFont
            ' setter finds no previous font and cannot dispose the original's font.
            Dim clonedQ As EpigraphElement = DirectCast(MemberwiseClone(), EpigraphElement)
            clonedQ._myFont = Nothing
            clonedQ.MyFont = MyFont
            ' Border and Padding are cloned so edits to the copy do not reach the original;
            ' MyBase.Clone then copies items and property expansion.
            clonedQ.Border = DirectCast(Border.Clone(), BorderProperties)
            clonedQ.Padding = DirectCast(Padding.Clone(), PaddingProperties)

            clonedQ = DirectCast(MyBase.Clone(clonedQ), EpigraphElement)
            Return clonedQ
        End Function

#End Region

#Region "IDisposable Support"

        Private disposedValue As Boolean

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                If disposedValue Then Return
                If disposing Then
                    ' The element owns this font, so it is disposed here before the base chain
                    ' releases the items and property expansion.
                    _myFont.Dispose()
                End If
                disposedValue = True
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

#End Region

    End Class

End Namespace
