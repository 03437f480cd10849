' Three section variants and a block of exercise instructions. The variants are one column, two
' columns, and two columns with auto-flow. Each variant differs only in the type set by its
' constructor, the rows it adds to the property grid and the property-set key it reads with. Each
' one writes its XML as General properties, then Border, then Padding, and its read methods take
' them back in that same order. SetInstructions keeps a font and its editable "Name, Size, Style"
' string in step with each other. It lays its text out as wrapped lines in a DisplayRow, advancing
' the row's CurrentTop and Height as it goes.
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports VisualHint.SmartPropertyGrid
Imports System.Drawing.Design
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Properties.Editors
Imports ZallaLor.MathResourceStudio7.Items
Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio7.Properties.TypeConverters
Imports System.Xml.XPath
Imports System.Xml

Namespace DocData
    ''' <summary>
    ''' Single-column section; its reads use the property-set key "MySectionOneColumnProperties".
    ''' </summary>
    Public Class OneColumnSection
        Inherits Section

        ''' <summary>
        ''' Builds a single "Section Options" root category and appends the section's own rows to
        ''' it. Padding and Border then add their rows under the same category.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            ' The check comes before any call on the grid, so a Nothing grid leaves no half-built
            ' category behind.
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
            Dim envNode As PropertyEnumerator
            envNode = propGrid.AppendRootCategory(1, "Section Options")
            envNode.Property.Tag = PropertyTagEnumeration.Category
            Dim myProp As PropertyEnumerator = Nothing

            myProp = propGrid.AppendProperty(envNode, 1, "Background Color", Me, "BackgroundColor", "")
            myProp.Property.Tag = PropertyTagEnumeration.Refresh
            myProp.property.Comment = "The color used to display the section background. Press the ellipsis button to display the color selection dialog."

            myProp = propGrid.AppendProperty(envNode, 2, "Restart Numbering", Me, "RestartNumbering", "")
            myProp.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            myProp.Property.Value.Look = New PropertyCheckboxLook
            myProp.Property.Tag = PropertyTagEnumeration.Refresh
            myProp.Property.Comment = "Specifies whether document wide-numbering is restarted from this section."
            myProp = propGrid.AppendProperty(envNode, 2, "Begin On New Page", Me, "StartOnNewPage", "")
            myProp.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            myProp.Property.Value.Look = New PropertyCheckboxLook
            ' Unlike the two other section types, Begin On New Page is tagged ChangePage here
            ' instead of Refresh.
            myProp.Property.Tag = PropertyTagEnumeration.ChangePage
            myProp.Property.Comment = "Specifies whether section begins at top of new page."

            ' Passing envNode nests the padding and border rows inside Section Options, after the
            ' section's own rows.
            Padding.GetProperties(propGrid, envNode, "Padding")
            Border.GetProperties(propGrid, envNode, "Border")

        End Sub

#Region " Constructors "
        ''' <summary>
        ''' SectionType becomes the XML element name through SectionType.ToString() in WriteElement
        ''' and WriteOptions. ColumnType holds only the label shown for the section.
        ''' </summary>
        Public Sub New()
            Me.SectionType = SectionTypeEnumeration.OneColumn
            Me.ColumnType = "(One Column)"
        End Sub

#End Region

#Region " XML Methods "
        ''' <summary>
        ''' Writes the whole section: the settings first, then an Elements wrapper that holds each
        ''' data element's own XML. The two WriteEndElement calls close Elements and then the
        ''' section element, in that order.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter

            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer.WriteStartElement(Me.SectionType.ToString(), "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = Me.Border.WriteProperties(writer)
            writer = Me.Padding.WriteProperties(writer)
            writer.WriteStartElement("Elements", "http://www.zallalor.com")
            ' An empty DataElements list still writes an empty Elements element.
            For Each dataElement As Element In Me.DataElements
                writer = dataElement.WriteElement(writer)
                ' Pumps the message loop between elements so the UI keeps responding while a large
                ' section is written. Other UI events can therefore run partway through the write.
                Application.DoEvents()
            Next
            writer.WriteEndElement() 'ms7_Elements
            writer.WriteEndElement()

            Return writer

        End Function
        ''' <summary>
        ''' Writes the same settings as WriteElement but leaves out the Elements wrapper, so only
        ''' the section's options are stored.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter

            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer.WriteStartElement(Me.SectionType.ToString(), "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = Me.Border.WriteProperties(writer)
            writer = Me.Padding.WriteProperties(writer)
            writer.WriteEndElement()

            Return writer

        End Function

        ''' <summary>
        ''' Reads General, Border and Padding in the order WriteElement wrote them. It does not read
        ''' the Elements child.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            'this list must be identical to the list in WriteOptions
            If iterator Is Nothing Then Exit Sub

            XmlUtilities.ReadProperties(iterator, Me, "General", "MySectionOneColumnProperties")
            Me.Border.ReadProperties(iterator)
            Me.Padding.ReadProperties(iterator)

        End Sub
        ''' <summary>
        ''' Same reads as ReadElement. The difference is that RestartNumbering and StartOnNewPage
        ''' are forced to False after the General properties are read.
        ''' </summary>
        Public Overrides Sub ReadOptions(ByVal myIterator As XPathNodeIterator)
            'this list must be identical to the list in WriteOptions
            If myIterator Is Nothing Then Exit Sub

            XmlUtilities.ReadProperties(myIterator, Me, "General", "MySectionOneColumnProperties")
            ' Placed after ReadProperties so these two values override whatever the options XML
            ' contained.
            Me.RestartNumbering = False
            Me.StartOnNewPage = False
            Me.Border.ReadProperties(myIterator)
            Me.Padding.ReadProperties(myIterator)

        End Sub
#End Region

        ''' <summary>
        ''' Makes a shallow MemberwiseClone, then passes it to the base Clone(Section) overload and
        ''' returns that overload's result.
        ''' </summary>
        Public Overrides Function Clone() As Object

            Dim mySection As Section = DirectCast(Me.MemberwiseClone, Section)
            mySection = Me.Clone(mySection)
            Return mySection

        End Function

    End Class
    ''' <summary>
    ''' Two-column section; adds Column Spacing and Column Width Percent rows, and its reads use the
    ''' key "MySectionTwoColumnProperties".
    ''' </summary>
    Public Class TwoColumnSection
        Inherits Section

        ''' <summary>
        ''' Row order follows the order of the AppendProperty calls. Spacing and width come first
        ''' here, while Background Color comes after the checkboxes.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
            Dim envNode As PropertyEnumerator
            envNode = propGrid.AppendRootCategory(1, "Section Options")
            envNode.Property.Tag = PropertyTagEnumeration.Category
            Dim myProp As PropertyEnumerator = Nothing

            myProp = propGrid.AppendProperty(envNode, 5, "Column Spacing", Me, "ColumnSpacing", "")
            myProp.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            myProp.Property.Tag = PropertyTagEnumeration.Refresh
            myProp.property.Comment = "Sets the spacing between columns in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 0 to 100."

            myProp = propGrid.AppendProperty(envNode, 5, "Column Width Percent", Me, "ColumnWidth", "")
            myProp.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            myProp.Property.Tag = PropertyTagEnumeration.Refresh
            myProp.property.Comment = "Sets the width of the first column as a percentage of the page width less the column spacing. The second column is sized accordingly. Valid range is 20% to 80%."

            myProp = propGrid.AppendProperty(envNode, 2, "Restart Numbering", Me, "RestartNumbering", "")
            myProp.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            myProp.Property.Value.Look = New PropertyCheckboxLook
            myProp.Property.Tag = PropertyTagEnumeration.Refresh
            myProp.Property.Comment = "Specifies whether document-wide numbering is restarted from this section."
            ' Here Begin On New Page carries the Refresh tag rather than the ChangePage tag that
            ' OneColumnSection uses.
            myProp = propGrid.AppendProperty(envNode, 2, "Begin On New Page", Me, "StartOnNewPage", "")
            myProp.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            myProp.Property.Value.Look = New PropertyCheckboxLook
            myProp.Property.Tag = PropertyTagEnumeration.Refresh
            myProp.Property.Comment = "Specifies whether section begins at top of new page."

            myProp = propGrid.AppendProperty(envNode, 1, "Background Color", Me, "BackgroundColor", "")
            myProp.Property.Tag = PropertyTagEnumeration.Refresh
            myProp.property.Comment = "The color used to display the section background. Press the ellipsis button to display the color selection dialog."

            Padding.GetProperties(propGrid, envNode, "Padding")
            Border.GetProperties(propGrid, envNode, "Border")

        End Sub

#Region " Constructors "
        Public Sub New()
            ' TwoColumn becomes the XML element name written by both write methods.
            Me.SectionType = SectionTypeEnumeration.TwoColumn
            Me.ColumnType = "(Two Columns)"
        End Sub

#End Region

#Region " XML Methods "
        ''' <summary>
        ''' Same element layout as OneColumnSection.WriteElement: settings, then an Elements wrapper
        ''' with each data element inside.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter

            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer.WriteStartElement(Me.SectionType.ToString(), "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = Me.Border.WriteProperties(writer)
            writer = Me.Padding.WriteProperties(writer)
            writer.WriteStartElement("Elements", "http://www.zallalor.com")
            For Each dataElement As Element In Me.DataElements
                writer = dataElement.WriteElement(writer)
                ' Keeps the UI responsive between elements during a long write.
                Application.DoEvents()
            Next
            writer.WriteEndElement() 'ms7_Elements
            writer.WriteEndElement()

            Return writer

        End Function
        ''' <summary>
        ''' Section settings only; there is no Elements child.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter

            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer.WriteStartElement(Me.SectionType.ToString(), "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = Me.Border.WriteProperties(writer)
            writer = Me.Padding.WriteProperties(writer)
            writer.WriteEndElement()

            Return writer

        End Function

        ''' <summary>
        ''' The key "MySectionTwoColumnProperties" must match the one ReadOptions uses, so both
        ''' paths fill the same properties.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            'this list must be identical to the list in WriteOptions
            If iterator Is Nothing Then Exit Sub

            XmlUtilities.ReadProperties(iterator, Me, "General", "MySectionTwoColumnProperties")
            Me.Border.ReadProperties(iterator)
            Me.Padding.ReadProperties(iterator)

        End Sub
        ''' <summary>
        ''' As in ReadElement, but numbering restart and page break are cleared after the General
        ''' properties are read.
        ''' </summary>
        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            'this list must be identical to the list in WriteOptions
            If iterator Is Nothing Then Exit Sub

            XmlUtilities.ReadProperties(iterator, Me, "General", "MySectionTwoColumnProperties")
            Me.RestartNumbering = False
            Me.StartOnNewPage = False
            Me.Border.ReadProperties(iterator)
            Me.Padding.ReadProperties(iterator)

        End Sub
#End Region

        ''' <summary>
        ''' Shallow copy, finished by the base Clone(Section) overload.
        ''' </summary>
        Public Overrides Function Clone() As Object

            Dim newSection As Section = DirectCast(Me.MemberwiseClone, Section)
            newSection = Me.Clone(newSection)
            Return newSection

        End Function

    End Class
    ''' <summary>
    ''' Two-column auto-flow section; it has Column Spacing but no Column Width Percent row, and its
    ''' reads use the key "MySectionTwoColumnAutoProperties".
    ''' </summary>
    Public Class AutoColumnSection
        Inherits Section
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
            Dim envNode As PropertyEnumerator
            envNode = propGrid.AppendRootCategory(1, "Section Options")
            envNode.Property.Tag = PropertyTagEnumeration.Category
            Dim myProp As PropertyEnumerator = Nothing

            myProp = propGrid.AppendProperty(envNode, 5, "Column Spacing", Me, "ColumnSpacing", "")
            myProp.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            myProp.Property.Tag = PropertyTagEnumeration.Refresh
            myProp.property.Comment = "Sets the spacing between columns in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 0 to 100."

            myProp = propGrid.AppendProperty(envNode, 2, "Restart Numbering", Me, "RestartNumbering", "")
            myProp.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            myProp.Property.Value.Look = New PropertyCheckboxLook
            myProp.Property.Tag = PropertyTagEnumeration.Refresh
            myProp.Property.Comment = "Specifies whether document-wide numbering is restarted from this section."
            myProp = propGrid.AppendProperty(envNode, 2, "Begin On New Page", Me, "StartOnNewPage", "")
            myProp.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            myProp.Property.Value.Look = New PropertyCheckboxLook
            myProp.Property.Tag = PropertyTagEnumeration.Refresh
            myProp.Property.Comment = "Specifies whether section begins at top of new page."

            myProp = propGrid.AppendProperty(envNode, 1, "Background Color", Me, "BackgroundColor", "")
            myProp.Property.Tag = PropertyTagEnumeration.Refresh
            myProp.property.Comment = "The color used to display the section background. Press the ellipsis button to display the color selection dialog."

            Padding.GetProperties(propGrid, envNode, "Padding")
            Border.GetProperties(propGrid, envNode, "Border")

        End Sub

#Region " Constructors "
        Public Sub New()
            ' AutoColumn becomes the XML element name; ColumnType is only the display label.
            Me.SectionType = SectionTypeEnumeration.AutoColumn
            Me.ColumnType = "(Two Columns Auto-Flow)"
        End Sub

#End Region

#Region " XML Methods "
        ''' <summary>
        ''' Settings, then an Elements wrapper with each data element's XML, then the section's end
        ''' tag.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter

            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer.WriteStartElement(Me.SectionType.ToString(), "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = Me.Border.WriteProperties(writer)
            writer = Me.Padding.WriteProperties(writer)
            writer.WriteStartElement("Elements", "http://www.zallalor.com")
            For Each dataElement As Element In Me.DataElements
                writer = dataElement.WriteElement(writer)
                Application.DoEvents()
            Next
            writer.WriteEndElement() 'ms7_Elements
            writer.WriteEndElement()

            Return writer

        End Function
        ''' <summary>
        ''' Writes only the section's options, without any data elements.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter

            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer.WriteStartElement(Me.SectionType.ToString(), "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = Me.Border.WriteProperties(writer)
            writer = Me.Padding.WriteProperties(writer)
            writer.WriteEndElement()

            Return writer

        End Function

        ''' <summary>
        ''' Reads the settings back in write order: General, then Border, then Padding.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            'this list must be identical to the list in WriteOptions
            If iterator Is Nothing Then Exit Sub

            XmlUtilities.ReadProperties(iterator, Me, "General", "MySectionTwoColumnAutoProperties")
            Me.Border.ReadProperties(iterator)
            Me.Padding.ReadProperties(iterator)

        End Sub
        ''' <summary>
        ''' Resets RestartNumbering and StartOnNewPage to False after reading, whatever the XML
        ''' held.
        ''' </summary>
        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            'this list must be identical to the list in WriteOptions
            If iterator Is Nothing Then Exit Sub

            XmlUtilities.ReadProperties(iterator, Me, "General", "MySectionTwoColumnAutoProperties")
            Me.RestartNumbering = False
            Me.StartOnNewPage = False
            Me.Border.ReadProperties(iterator)
            Me.Padding.ReadProperties(iterator)

        End Sub

#End Region

        ''' <summary>
        ''' Shallow copy, finished by the base Clone(Section) overload.
        ''' </summary>
        Public Overrides Function Clone() As Object

            Dim newSection As Section = DirectCast(Me.MemberwiseClone, Section)
            newSection = Me.Clone(newSection)
            Return newSection

        End Function

    End Class

    ''' <summary>
    ''' Instruction text shown above an exercise set, together with its font, color, bottom padding
    ''' and an optional numbering letter.
    ''' </summary>
    Public Class SetInstructions
        Implements ICloneable

        ''' <summary>
        ''' Starts True. Setting Text to an empty string switches it off.
        ''' </summary>
        Private _visible As Boolean = True
        <Browsable(True), _
            PropertyValueDisplayedAs(New String() {"", ""})> _
            Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                _visible = value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to "Solve.". The setter caps the length and hides the block when the text is
        ''' empty.
        ''' </summary>
        Private _text As String = "Solve."
        <Browsable(True), _
            TypeConverter(GetType(ConverterGeneric)), _
            Editor(GetType(EditorMultiLineText), GetType(UITypeEditor))> _
            Public Property Text As String
            Get
                Return _text
            End Get
            Set(ByVal value As String)
                ' A Nothing value is ignored and the previous text is kept. A 1200-character value
                ' keeps only characters 0 to 999.
                If Not value Is Nothing Then
                    If value.Length > 1000 Then
                        _text = value.Substring(0, 1000)
                    Else
                        _text = value
                    End If
                End If
                ' Assigning non-empty text later does not turn Visible back on.
                If _text = String.Empty Then
                    Me.Visible = False
                End If
            End Set
        End Property

        ''' <summary>
        ''' Joined directly after Text in AddToDisplayRow, with no separator, and only when it is
        ''' not blank after trimming.
        ''' </summary>
        Private _appendText As String = String.Empty
        <Browsable(True)> _
        Public Property AppendText As String
            Get
                Return _appendText
            End Get
            Set(ByVal value As String)
                _appendText = value
            End Set
        End Property


        ''' <summary>
        ''' The grid edits the font as this string, and the setter parses it into _myFont. An
        ''' unchanged value does nothing.
        ''' </summary>
        Private _editMyFont As String = String.Empty
        Public Property EditMyFont As String
            Get
                Return _editMyFont
            End Get
            Set(ByVal value As String)
                If _editMyFont <> value Then
                    ' A string that parses replaces both fields. A string that doesn't parse is
                    ' discarded, and the field is rewritten from the current font, or emptied if
                    ' there is none.
                    Dim newFont As System.Drawing.Font = FontUtilities.GetFontFromPropertyString(value)
                    If Not newFont Is Nothing Then
                        _editMyFont = value
                        ' Writes the field, not MyFont, so the MyFont setter is not re-entered and
                        ' the two setters cannot recurse.
                        _myFont = newFont
                    Else
                        If Not _myFont Is Nothing Then
                            ' Rebuilds the "Name, Size, Style" form, for example "Arial, 12,
                            ' Bold", so the grid shows the font actually in use.
                            _editMyFont = _myFont.Name & ", " & _myFont.Size & ", " & _myFont.Style.ToString
                        Else
                            _editMyFont = String.Empty
                        End If
                    End If
                End If
            End Set
        End Property

#Region " MyFont "
        Private _myFont As System.Drawing.Font
        <Browsable(True)> _
            Public Property MyFont As System.Drawing.Font
            Get
                Return _myFont
            End Get
            Set(ByVal value As System.Drawing.Font)
                ' Refreshes EditMyFont from the new font. When that string differs and parses, the
                ' EditMyFont setter stores the parsed font in _myFont. The field can therefore end
                ' up holding a Font rebuilt from name, size and style rather than value itself.
                _myFont = value
                If Not _myFont Is Nothing Then
                    Me.EditMyFont = _myFont.Name & ", " & _myFont.Size & ", " & _myFont.Style.ToString
                Else
                    Me.EditMyFont = String.Empty
                End If
            End Set
        End Property
#End Region

#Region " MyColor "
        ''' <summary>
        ''' Black is overwritten by the constructor with the document's instructions color.
        ''' </summary>
        Private _myColor As Color = Color.Black
        <Browsable(True), _
            Editor(GetType(EditorColor), GetType(UITypeEditor)), ForceEditor()> _
            Public Property MyColor As Color
            Get
                Return _myColor
            End Get
            Set(ByVal value As Color)
                _myColor = value
            End Set
        End Property
#End Region

        ''' <summary>
        ''' Measured in hundredths of an inch. The 0 to 100 limit comes from the PropertyValidator
        ''' attribute used by the grid; the setter stores any value it is given.
        ''' </summary>
        Private _spacing As Integer = 10
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {0, 100})> _
        Public Property Spacing As Integer
            Get
                Return _spacing
            End Get
            Set(ByVal value As Integer)
                _spacing = value
            End Set
        End Property

        ''' <summary>
        ''' Adds an "Instructions" root category with rows for visibility, text, font, color and
        ''' bottom padding.
        ''' </summary>
        Public Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
            Dim instEnum As PropertyEnumerator
            instEnum = propGrid.AppendRootCategory(1, "Instructions")
            instEnum.Property.Tag = PropertyTagEnumeration.Category

            Dim myProp As PropertyEnumerator = Nothing
            myProp = propGrid.AppendProperty(instEnum, 2, "Show Instructions", Me, "Visible", "")
            myProp.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            myProp.Property.Value.Look = New PropertyCheckboxLook
            myProp.Property.Tag = PropertyTagEnumeration.Refresh
            myProp.Property.Comment = "Determines whether instructions are displayed above the exercise set."

            myProp = propGrid.AppendProperty(instEnum, 1, "Instructions Text", Me, "Text", "")
            myProp.Property.Tag = PropertyTagEnumeration.Refresh
            myProp.Property.Comment = "Specifies the text for the instructions. Maximum length is 1000 characters."

            ' Uses the named id ButtonEditInstructionsFont instead of a plain number, and binds to
            ' the EditMyFont string rather than the Font object.
            myProp = propGrid.AppendProperty(instEnum, PropertyIdEnumeration.ButtonEditInstructionsFont, "Font", Me, "EditMyFont", "")
            myProp.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            myProp.Property.Tag = PropertyTagEnumeration.Refresh
            myProp.Property.Comment = "The font used to display the instructions. Press the ellipsis button to display the font selection dialog. Maximum font size is 144 points."

            myProp = propGrid.AppendProperty(instEnum, 1, "Color", Me, "MyColor", "")
            myProp.Property.Tag = PropertyTagEnumeration.Refresh
            myProp.Property.Comment = "The color used to display the instructions. Press the ellipsis button to display the color selection dialog."

            myProp = propGrid.AppendProperty(instEnum, 5, "Bottom Padding", Me, "Spacing", "")
            myProp.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            myProp.Property.Tag = PropertyTagEnumeration.Refresh
            myProp.Property.Comment = "Specifies the padding between the instructions and the first exercises in the set in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range: 0 to 100."

        End Sub

        ''' <summary>
        ''' Every instance starts with its own XLabel, and Clone replaces it with a copy.
        ''' </summary>
        Private _label As New XLabel
        Public Property Label As XLabel
            Get
                Return _label
            End Get
            Set(ByVal value As XLabel)
                _label = value
            End Set
        End Property

        ''' <summary>
        ''' An empty letter means AddToDisplayRow adds no numbering item and no numbering width.
        ''' </summary>
        Private _numberingLetter As String = String.Empty
        Public Property NumberingLetter As String
            Get
                Return _numberingLetter
            End Get
            Set(ByVal value As String)
                _numberingLetter = value
            End Set
        End Property
        Public Property ElementIndex As Integer
        Public Property Height As Integer
        Public Property PageStart As Integer

        ''' <summary>
        ''' Reads the defaults from the workspace form's AppSettings. The font comes through
        ''' FontUtilities.GetFontClone, and the MyFont setter also fills EditMyFont.
        ''' </summary>
        Public Sub New()
            Me.MyFont = FontUtilities.GetFontClone(My.Forms.FormWorkspace.AppSettings.MyDocumentFonts.FontInstructions)
            Me.MyColor = My.Forms.FormWorkspace.AppSettings.MyDocumentColors.ColorInstructions
        End Sub
        ''' <summary>
        ''' Appends an optional numbering letter and then the wrapped instruction lines to
        ''' displayRow. Each line moves CurrentTop and Height down by one font height, and Spacing
        ''' is added once at the end.
        ''' </summary>
        Public Sub AddToDisplayRow(ByVal displayRow As DisplayRow, _
                                   ByVal elementIndex As Integer, _
                                   ByVal numberingFont As System.Drawing.Font, _
                                   ByVal numberingColor As System.Drawing.Color, _
                                   ByVal showNumbering As Boolean)

            ' A Nothing row returns before any state changes.
            If displayRow Is Nothing Then Exit Sub

            'numbering column; needed for subindexes
            Dim iNumberingWidth As Integer
            Dim oNumberingFont As Font
            ' The letter uses the instructions font, unless the instructions are hidden. In that
            ' case it uses the caller's numbering font, so it matches the exercise numbering.
            If showNumbering = True Then
                oNumberingFont = Me.MyFont
                If Visible = False AndAlso Not Me.NumberingLetter = String.Empty Then
                    oNumberingFont = CType(numberingFont.Clone(), Font)
                End If
                If Not Me.NumberingLetter = String.Empty Then
                    Dim numbering As New TextItem(NumberingLetter, oNumberingFont, numberingColor)
                    numbering.ElementIndex = elementIndex
                    numbering.SectionIndex = displayRow.SectionIndex
                    numbering.SetLocationLeft(displayRow.CurrentLeft, 0)
                    numbering.SetLocationTop(displayRow.CurrentTop)
                    ' Adds a 5-unit gap after the letter; a letter 12 wide gives 17, which moves
                    ' the text right by 17. The width stays 0 when numbering is off or the letter
                    ' is empty.
                    iNumberingWidth = numbering.Width + 5
                    displayRow.MyItems.Add(numbering)
                End If
            End If

            'get height of font
            Dim fontHeight As Integer = FontUtilities.GetFontHeight(Me.MyFont)

            'check if instructions are displayed
            If Visible() = True Then
                ' Text followed directly by AppendText, for example "Solve." and " Show work."
                ' give "Solve. Show work.".
                Dim sInstructionText As String = Text
                If Me.AppendText.Trim <> String.Empty Then
                    sInstructionText = sInstructionText & Me.AppendText
                End If

                ' Wraps to 94% of the width left after the numbering. For a row 600 wide with
                ' numbering 17: (600 - 17) * 0.94 = 548.02, which is used for wrapping; CInt gives
                ' 548 for each line item's width.
                Dim tLines As ArrayList = Utilities.GetTextLines(sInstructionText, CDec((displayRow.Width - iNumberingWidth) * 0.94), MyFont)
                Dim iIndex As Integer
                For iIndex = 0 To tLines.Count - 1
                    Dim myLine As New TextLineItem(CStr(tLines(iIndex)), MyFont, MyColor, CInt((displayRow.Width - iNumberingWidth) * 0.94), AlignmentEnumeration.Left)
                    myLine.ItemType = ItemTypeEnumeration.Instructions
                    myLine.ElementIndex = elementIndex
                    myLine.SectionIndex = displayRow.SectionIndex
                    myLine.SetLocationLeft(displayRow.CurrentLeft + iNumberingWidth, 0)
                    myLine.SetLocationTop(displayRow.CurrentTop)
                    ' Forcing every line to the font height keeps the line pitch even. Three lines
                    ' with a font height of 20 add 60 to both CurrentTop and Height.
                    myLine.Height = fontHeight
                    displayRow.MyItems.Add(myLine)
                    displayRow.CurrentTop += fontHeight
                    displayRow.Height += fontHeight

                Next


            Else

                'if there is no visible instruction element for this row,
                'but there is a numbering column
                'add line for height of font
                If showNumbering Then
                    ' With no visible text, one font height is still reserved so the numbering
                    ' letter has room in the row.
                    displayRow.CurrentTop += fontHeight
                    displayRow.Height += fontHeight
                End If

            End If

            ' Spacing is added in every case, even when nothing was drawn above it.
            displayRow.CurrentTop += Me.Spacing
            displayRow.Height += Me.Spacing
        End Sub

#Region " XML Methods "
        ''' <summary>
        ''' A Nothing writer skips the write and returns Nothing. Otherwise the properties go under
        ''' the "Instructions" group, and the writer that was passed in is returned.
        ''' </summary>
        Public Function WriteProperties(ByVal writer As XmlWriter) As XmlWriter

            If Not writer Is Nothing Then
                XmlUtilities.WriteProperties(writer, Me, "Instructions")
            End If
            Return writer

        End Function
        ''' <summary>
        ''' Reads the same "Instructions" group using the key "InstructionsProperties". A Nothing
        ''' iterator leaves the values unchanged.
        ''' </summary>
        Public Sub ReadProperties(ByVal iterator As XPathNodeIterator)

            If Not iterator Is Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "Instructions", "InstructionsProperties")
            End If

        End Sub
#End Region

        ''' <summary>
        ''' Starts from a shallow copy, then gives the copy its own Font and XLabel so the original
        ''' and the copy share neither object. MyFont and Label must be set, or the Clone calls on
        ''' them fail.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone

            Dim myNewInstructions As SetInstructions = DirectCast(MemberwiseClone(), SetInstructions)

            Dim newFont As System.Drawing.Font = DirectCast(Me.MyFont.Clone(), System.Drawing.Font)
            ' The copied _editMyFont already equals the font's string, so the EditMyFont setter
            ' skips the parse and _myFont stays newFont.
            myNewInstructions.MyFont = newFont

            Dim myLabel As XLabel = CType(Me.Label.Clone(), XLabel)
            myNewInstructions.Label = myLabel

            Return myNewInstructions

        End Function

    End Class

End Namespace
