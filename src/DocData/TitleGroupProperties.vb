' Holds the settings for a document's title group: six field captions, a title, rules under them,
' a picture, an epigraph and instructions. TitleGroupProperties owns one object per section and
' fans each operation out to them. GetProperties builds a SmartPropertyGrid category that each
' section fills with its own subcategory, and the rows bind back to properties by name.
' WriteProperties and ReadProperties pass each section to XmlUtilities under a dotted key, and
' Clone copies each section. Constructing any of these reads defaults from
' FormWorkspace.AppSettings, so those settings must exist first.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Properties.Editors
Imports System.ComponentModel
Imports System.Drawing.Design
Imports VisualHint.SmartPropertyGrid
Imports VisualHint.SmartPropertyGrid.PropertyLook
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO

Namespace DocData

    ''' <summary>
    ''' Top-level container for the title group; its only scalar setting is BottomPadding,
    ''' everything else lives in the six section objects.
    ''' </summary>
    Public Class TitleGroupProperties
        Implements ICloneable

#Region " Fields "

        ''' <summary>
        ''' Default of 5 hundredths of an inch, which is 0.05 inch.
        ''' </summary>
        Private _bottomPadding As Integer = 5
        ''' <summary>
        ''' Field initializers run each section's constructor, and those read
        ''' FormWorkspace.AppSettings and My.Resources, so creating a TitleGroupProperties fails if
        ''' those are not ready.
        ''' </summary>
        Private _fields As TitleGroupFields = New TitleGroupFields()
        Private _title As TitleGroupTitle = New TitleGroupTitle()
        Private _lines As TitleGroupLines = New TitleGroupLines()
        Private _picture As TitleGroupPicture = New TitleGroupPicture()
        Private _epigraph As TitleGroupEpigraph = New TitleGroupEpigraph()
        Private _instructions As TitleGroupInstructions = New TitleGroupInstructions()

#End Region

#Region " Properties "


        ''' <summary>
        ''' The validator bounds grid input to 0 through 400; the setter itself stores any integer,
        ''' so code that assigns it directly is not limited.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 400)>
        Public Property BottomPadding() As Integer
            Get
                Return Me._bottomPadding
            End Get
            Set(ByVal value As Integer)
                Me._bottomPadding = value
            End Set
        End Property

        ''' <summary>
        ''' Section setters accept Nothing, but GetProperties and Clone call methods on every
        ''' section, so a Nothing section makes them throw NullReferenceException.
        ''' </summary>
        Public Property Fields() As TitleGroupFields
            Get
                Return Me._fields
            End Get
            Set(ByVal value As TitleGroupFields)
                Me._fields = value
            End Set
        End Property

        Public Property Title() As TitleGroupTitle
            Get
                Return Me._title
            End Get
            Set(ByVal value As TitleGroupTitle)
                Me._title = value
            End Set
        End Property

        Public Property Lines() As TitleGroupLines
            Get
                Return Me._lines
            End Get
            Set(ByVal value As TitleGroupLines)
                Me._lines = value
            End Set
        End Property

        Public Property Picture() As TitleGroupPicture
            Get
                Return Me._picture
            End Get
            Set(ByVal value As TitleGroupPicture)
                Me._picture = value
            End Set
        End Property

        Public Property Epigraph() As TitleGroupEpigraph
            Get
                Return Me._epigraph
            End Get
            Set(ByVal value As TitleGroupEpigraph)
                Me._epigraph = value
            End Set
        End Property

        Public Property Instructions() As TitleGroupInstructions
            Get
                Return Me._instructions
            End Get
            Set(ByVal value As TitleGroupInstructions)
                Me._instructions = value
            End Set
        End Property

#End Region

#Region " GetProperties "

        ''' <summary>
        ''' Adds a root category with id 1 and the BottomPadding row, then hands the same root
        ''' enumerator to each section, which appends its own subcategory. Subcategories therefore
        ''' appear in call order: Picture, Title, Fields, Lines, Epigraph, Instructions.
        ''' </summary>
        Public Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))

            Dim prop As PropertyEnumerator = Nothing
            Dim rootCategory As PropertyEnumerator = Nothing
            rootCategory = propGrid.AppendRootCategory(1, "Title Group Options")
            ' The header row is tagged Category while editable rows are tagged Refresh, so code
            ' reading the grid can tell the two kinds of rows apart.
            rootCategory.Property.Tag = PropertyTagEnumeration.Category
            ' Bottom Padding
            prop = propGrid.AppendProperty(rootCategory, 5, "Bottom Padding", Me, "BottomPadding", "")
            ' AppendProperty binds the row to this object through the string "BottomPadding", so
            ' renaming the property silently breaks the binding; "editupdown" gives the row a spin
            ' editor.
            prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            prop.Property.Tag = PropertyTagEnumeration.Refresh
            prop.Property.Comment = "Set the padding below the title group in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range: 0 to 100."

            ' Changing the order of these calls reorders the subcategories in the grid but has no
            ' effect on saved data.
            Picture.GetProperties(propGrid, rootCategory)
            Title.GetProperties(propGrid, rootCategory)
            Fields.GetProperties(propGrid, rootCategory)
            Lines.GetProperties(propGrid, rootCategory)
            Epigraph.GetProperties(propGrid, rootCategory)
            Instructions.GetProperties(propGrid, rootCategory)

        End Sub

#End Region

#Region " WriteProperties "

        ''' <summary>
        ''' Writes nothing when writer is Nothing and returns the writer either way so calls can be
        ''' chained. The "TitleGroup" key carries this object's own properties and each section uses
        ''' "TitleGroup.&lt;Section&gt;"; these keys must match the ones ReadProperties looks for.
        ''' </summary>
        Public Function WriteProperties(ByVal writer As XmlWriter) As XmlWriter
            If Not writer Is Nothing Then

                XmlUtilities.WriteProperties(writer, Me, "TitleGroup")
                XmlUtilities.WriteProperties(writer, Me.Fields, "TitleGroup.Fields")
                XmlUtilities.WriteProperties(writer, Me.Title, "TitleGroup.Title")
                XmlUtilities.WriteProperties(writer, Me.Picture, "TitleGroup.Picture")
                XmlUtilities.WriteProperties(writer, Me.Lines, "TitleGroup.Lines")
                XmlUtilities.WriteProperties(writer, Me.Epigraph, "TitleGroup.Epigraph")
                XmlUtilities.WriteProperties(writer, Me.Instructions, "TitleGroup.Instructions")
            End If
            Return writer
        End Function


#End Region

#Region " ReadProperties "

        ''' <summary>
        ''' Reads each section from the iterator using the same keys WriteProperties emits, in the
        ''' same order. The iterator is not checked for Nothing here, and the method returns True
        ''' whatever XmlUtilities finds.
        ''' </summary>
        Public Function ReadProperties(ByVal myIterator As XPathNodeIterator) As Boolean
            ' Insists that this class recieve its properties from the
            ' XPathNodeIterator supplied by the owner of this class. 
            ' Caller should be aware of the format of the XML data.
            ' TitleGroup Properties
            XmlUtilities.ReadProperties(myIterator, Me, "TitleGroup", False)
            XmlUtilities.ReadProperties(myIterator, Me.Fields, "TitleGroup.Fields", False)
            XmlUtilities.ReadProperties(myIterator, Me.Title, "TitleGroup.Title", False)
            XmlUtilities.ReadProperties(myIterator, Me.Picture, "TitleGroup.Picture", False)
            XmlUtilities.ReadProperties(myIterator, Me.Lines, "TitleGroup.Lines", False)
            XmlUtilities.ReadProperties(myIterator, Me.Epigraph, "TitleGroup.Epigraph", False)
            XmlUtilities.ReadProperties(myIterator, Me.Instructions, "TitleGroup.Instructions", False)
            Return True
        End Function

#End Region

#Region " Clone "

        ''' <summary>
        ''' MemberwiseClone copies _bottomPadding and the section references; each reference is then
        ''' replaced with that section's own clone, so editing the copy does not change the
        ''' original. A section added later needs a line here too, or it stays shared.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim myClone As TitleGroupProperties = CType(MyBase.MemberwiseClone(), TitleGroupProperties)
            myClone.Fields = CType(Me.Fields.Clone(), TitleGroupFields)
            myClone.Title = CType(Me.Title.Clone(), TitleGroupTitle)
            myClone.Lines = CType(Me.Lines.Clone(), TitleGroupLines)
            myClone.Picture = CType(Me.Picture.Clone(), TitleGroupPicture)
            myClone.Epigraph = CType(Me.Epigraph.Clone(), TitleGroupEpigraph)
            myClone.Instructions = CType(Me.Instructions.Clone(), TitleGroupInstructions)
            Return myClone
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Six caption strings, shown in the grid as top, middle and bottom rows of left and right
    ''' fields, plus the font, color and bottom padding they share.
    ''' </summary>
    Public Class TitleGroupFields
        Implements ICloneable

#Region " Clone "

        ''' <summary>
        ''' Strings and the Color structure are fine as copied by MemberwiseClone, but Font is a
        ''' reference, so it is cloned. Assigning through MyFont also recomputes _editMyFont for the
        ''' copy. Throws NullReferenceException if MyFont is Nothing.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim myClone As TitleGroupFields = CType(MyBase.MemberwiseClone(), TitleGroupFields)
            myClone.MyFont = CType(Me.MyFont.Clone(), Font)
            Return myClone
        End Function

#End Region

#Region " Properties "

        ''' <summary>
        ''' The first four fields default to caption labels and the last two start empty.
        ''' </summary>
        Private _field1 As String = "Name:"

        ''' <summary>
        ''' Stores the raw text as entered; no tag in the text, such as &lt;d&gt; or &lt;sn&gt;, is
        ''' expanded by this class.
        ''' </summary>
        <Browsable(True)>
        Public Property Field1() As String
            Get
                Return Me._field1
            End Get
            Set(ByVal value As String)
                Me._field1 = value
            End Set
        End Property

        Private _field2 As String = "Date:"

        <Browsable(True)>
        Public Property Field2() As String
            Get
                Return Me._field2
            End Get
            Set(ByVal value As String)
                Me._field2 = value
            End Set
        End Property

        Private _field3 As String = "Class:"

        <Browsable(True)>
        Public Property Field3() As String
            Get
                Return Me._field3
            End Get
            Set(ByVal value As String)
                Me._field3 = value
            End Set
        End Property

        Private _field4 As String = "Teacher:"

        <Browsable(True)>
        Public Property Field4() As String
            Get
                Return Me._field4
            End Get
            Set(ByVal value As String)
                Me._field4 = value
            End Set
        End Property

        Private _field5 As String = String.Empty

        <Browsable(True)>
        Public Property Field5() As String
            Get
                Return Me._field5
            End Get
            Set(ByVal value As String)
                Me._field5 = value
            End Set
        End Property

        Private _field6 As String = String.Empty

        <Browsable(True)>
        Public Property Field6() As String
            Get
                Return Me._field6
            End Get
            Set(ByVal value As String)
                Me._field6 = value
            End Set
        End Property

        ' Font Property
        Private _editMyFont As String = String.Empty

        ''' <summary>
        ''' String form of MyFont that the grid's font edit-button row binds to. A new value is
        ''' parsed by FontUtilities.GetFontFromPropertyString. If that yields a Font, both fields
        ''' are updated. Otherwise the string reverts to describe the current font, so the grid
        ''' always shows the last valid font. For example, with Arial 12 Bold loaded, typing
        ''' nonsense leaves "Arial, 12, Bold".
        ''' </summary>
        Public Property EditMyFont() As String
            Get
                Return Me._editMyFont
            End Get
            Set(ByVal value As String)
                ' An unchanged value skips parsing entirely. VB string comparison treats Nothing
                ' and "" as equal, so assigning either to an empty field is a no-op.
                If Me._editMyFont <> value Then
                    Dim newFont As Font = FontUtilities.GetFontFromPropertyString(value)
                    If Not newFont Is Nothing Then
                        Me._editMyFont = value
                        Me._myFont = newFont
                    Else
                        If Not Me._myFont Is Nothing Then
                            ' CStr formats the size with the current culture, so a size of 10.5
                            ' becomes "10,5" where a comma is the decimal separator.
                            Me._editMyFont = Me._myFont.Name & ", " & CStr(Me._myFont.Size) & ", " & Me._myFont.Style.ToString
                        Else
                            Me._editMyFont = String.Empty
                        End If

                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' The setter stores the font and then pushes its formatted name, size and style through
        ''' EditMyFont. If that string differs from the current one and parses, _myFont is replaced
        ''' by the parsed font, so the instance kept may not be the one assigned. Assigning Nothing
        ''' drives EditMyFont toward an empty string.
        ''' </summary>
        <Browsable(True)>
        Public Property MyFont() As Font
            Get
                Return Me._myFont
            End Get
            Set(ByVal value As Font)
                Me._myFont = value
                If Not Me._myFont Is Nothing Then
                    Me.EditMyFont = Me._myFont.Name & ", " & CStr(Me._myFont.Size) & ", " & Me._myFont.Style.ToString
                Else
                    Me.EditMyFont = String.Empty
                End If
            End Set
        End Property

        ''' <summary>
        ''' Has no initializer; it stays Nothing until the constructor assigns MyFont.
        ''' </summary>
        Private _myFont As Font

        ' Color Property
        Private _fieldsColor As Color = Color.Black

        ''' <summary>
        ''' The attributes route editing through EditorColor as a UITypeEditor, and ForceEditor
        ''' makes the grid use it.
        ''' </summary>
        <Browsable(True), Editor(GetType(EditorColor), GetType(UITypeEditor)), ForceEditor()>
        Public Property FieldsColor() As Color
            Get
                Return Me._fieldsColor
            End Get
            Set(ByVal value As Color)
                Me._fieldsColor = value
            End Set
        End Property

        ' Bottom Padding Property
        Private _bottomPadding As Integer = 5

        ''' <summary>
        ''' The grid accepts 0 through 100; the setter does not check the range.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 100)>
        Public Property BottomPadding() As Integer
            Get
                Return Me._bottomPadding
            End Get
            Set(ByVal value As Integer)
                Me._bottomPadding = value
            End Set
        End Property

#End Region

#Region " GetProperties "

        ''' <summary>
        ''' Adds a "Fields" subcategory under the supplied category and one row per property, each
        ''' bound by property-name string. Every field row appends the shared tagInfo text to its
        ''' help comment.
        ''' </summary>
        Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator)
            If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))

            Dim subCategory As PropertyEnumerator = Nothing
            Dim prop As PropertyEnumerator = Nothing
            subCategory = propGrid.AppendSubCategory(categoryEnum, 1, "Fields")

            Dim today As String = Now.Date.ToString("d", System.Globalization.CultureInfo.CurrentCulture)
            Dim plus2 As String = Now.Date.AddDays(3).ToString("D", System.Globalization.CultureInfo.CurrentCulture)
            Dim tagInfo As String = "Use special tags in the field text to add automatic content: <f> = file name; <F> = file path; <sn> = serial number; <v> = version number; <d> or <D> = auto date; <d+2> or <D+2) = add days to date."

            ' Fields
            'Field1
            prop = propGrid.AppendProperty(subCategory, 1, "Top Left", Me, "Field1", "")
            ' Every row is tagged Refresh, the same tag the root BottomPadding row uses.
            prop.Property.Tag = PropertyTagEnumeration.Refresh
            prop.Property.Comment = "Set the text for the top left field. " & tagInfo

            'Field2
            prop = propGrid.AppendProperty(subCategory, 1, "Top Right", Me, "Field2", "")
            prop.Property.Tag = PropertyTagEnumeration.Refresh
            prop.Property.Comment = "Set the text for the top right field. " & tagInfo

            'Field3
            prop = propGrid.AppendProperty(subCategory, 1, "Middle Left", Me, "Field3", "")
            prop.Property.Tag = PropertyTagEnumeration.Refresh
            prop.Property.Comment = "Set the text for the middle left field. " & tagInfo

            'Field4 
            prop = propGrid.AppendProperty(subCategory, 1, "Middle Right", Me, "Field4", "")
            prop.Property.Tag = PropertyTagEnumeration.Refresh
            prop.Property.Comment = "Sets the text for the middle right field. " & tagInfo

            'Field5 
            prop = propGrid.AppendProperty(subCategory, 1, "Bottom Left", Me, "Field5", "")
            prop.Property.Tag = PropertyTagEnumeration.Refresh
            prop.Property.Comment = "Set the text for the bottom left field. " & tagInfo

            'Field6
            prop = propGrid.AppendProperty(subCategory, 1, "Bottom Right", Me, "Field6", "")
            prop.Property.Tag = PropertyTagEnumeration.Refresh
            prop.Property.Comment = "Sets the text for the bottom right field. " & tagInfo

            'Fields Font Family
            prop = propGrid.AppendProperty(subCategory, PropertyIdEnumeration.ButtonEditTitleGroupFieldsFont, "Font", Me, "EditMyFont", "")
            ' The font row binds to the EditMyFont string rather than MyFont and uses a named
            ' PropertyIdEnumeration id instead of a literal, so it can be told apart from the
            ' other rows.
            prop.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            prop.Property.Tag = PropertyTagEnumeration.Refresh
            ' The 144-point limit is only stated to the user here; nothing in this class enforces
            ' it.
            prop.Property.Comment = "The font used to display the fields. Press the ellipsis button to display the font selection dialog. Maximum font size is 144 points."

            'Fields Color 
            prop = propGrid.AppendProperty(subCategory, 1, "Color", Me, "FieldsColor", "")
            prop.Property.Tag = PropertyTagEnumeration.Refresh
            prop.Property.Comment = "Specify the color used to display the fields. Press the ellipsis button to display the color selection dialog."

            'Padding Bottom
            prop = propGrid.AppendProperty(subCategory, 5, "Bottom Padding", Me, "BottomPadding", "")
            ' Spin editor whose range comes from the PropertyValidator on BottomPadding.
            prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            prop.Property.Tag = PropertyTagEnumeration.Refresh
            prop.Property.Comment = "Set the padding below the fields in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range: 0 to 100."

        End Sub

#End Region

#Region " New "

        ''' <summary>
        ''' Takes a clone of the shared settings font, so later changes to this object's font cannot
        ''' alter the application setting. Because it is assigned through MyFont, _editMyFont is
        ''' filled at construction time.
        ''' </summary>
        Sub New()
            Me.MyFont = CType(FormWorkspace.AppSettings.MyDocumentFonts.FontTitleGroupFields.Clone(), Font)
            Me.FieldsColor = FormWorkspace.AppSettings.MyDocumentColors.ColorTitleGroupFields
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Title text with its font, color, alignment and the padding above and below it.
    ''' </summary>
    Public Class TitleGroupTitle
        Implements ICloneable

#Region " Clone "

        ''' <summary>
        ''' Same copy rule as TitleGroupFields: only the Font needs cloning, and Nothing in MyFont
        ''' makes this throw.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim myClone As TitleGroupTitle = CType(MyBase.MemberwiseClone(), TitleGroupTitle)
            myClone.MyFont = CType(Me.MyFont.Clone(), Font)
            Return myClone
        End Function

#End Region

#Region " Properties "

        ' Title Text property
        Private _myText As String = "Math Challenge"

        ''' <summary>
        ''' A Nothing value is ignored and the previous text kept. Text longer than 500 characters
        ''' is cut to its first 500, so 620 characters store the first 500.
        ''' </summary>
        <Browsable(True)>
        Public Property MyText() As String
            Get
                Return Me._myText
            End Get
            Set(ByVal value As String)
                If Not value Is Nothing Then
                    If value.Length > 500 Then
                        Me._myText = value.Substring(0, 500)
                    Else
                        Me._myText = value
                    End If
                End If
            End Set
        End Property

        ' Font
        ' Font Property
        Private _editMyFont As String = String.Empty

        ''' <summary>
        ''' Same parse-or-revert behavior as TitleGroupFields.EditMyFont: only a string that parses
        ''' to a Font replaces _myFont.
        ''' </summary>
        Public Property EditMyFont() As String
            Get
                Return Me._editMyFont
            End Get
            Set(ByVal value As String)
                If Me._editMyFont <> value Then
                    Dim newFont As Font = FontUtilities.GetFontFromPropertyString(value)
                    If Not newFont Is Nothing Then
                        Me._editMyFont = value
                        Me._myFont = newFont
                    Else
                        If Not Me._myFont Is Nothing Then
                            Me._editMyFont = Me._myFont.Name & ", " & CStr(Me._myFont.Size) & ", " & Me._myFont.Style.ToString
                        Else
                            Me._editMyFont = String.Empty
                        End If

                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' As in TitleGroupFields, the assigned font may be replaced by the font parsed back from
        ''' its formatted string.
        ''' </summary>
        <Browsable(True)>
        Public Property MyFont() As Font
            Get
                Return Me._myFont
            End Get
            Set(ByVal value As Font)
                Me._myFont = value
                If Not Me._myFont Is Nothing Then
                    Me.EditMyFont = Me._myFont.Name & ", " & CStr(Me._myFont.Size) & ", " & Me._myFont.Style.ToString
                Else
                    Me.EditMyFont = String.Empty
                End If
            End Set
        End Property

        Private _myFont As Font

        ' Color Property
        Private _titleColor As Color = Color.Black

        <Browsable(True), Editor(GetType(EditorColor), GetType(UITypeEditor)), ForceEditor()>
        Public Property TitleColor() As Color
            Get
                Return Me._titleColor
            End Get
            Set(ByVal value As Color)
                Me._titleColor = value
            End Set
        End Property

        ' Padding Top Property
        Private _topPadding As Integer = 5

        ''' <summary>
        ''' Grid input is limited to 0 through 100 hundredths of an inch; direct assignment is not.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 100)>
        Public Property TopPadding() As Integer
            Get
                Return Me._topPadding
            End Get
            Set(ByVal value As Integer)
                Me._topPadding = value
            End Set
        End Property

        ' Padding Bottom Property
        Private _bottomPadding As Integer = 5

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 100)>
        Public Property BottomPadding() As Integer
            Get
                Return Me._bottomPadding
            End Get
            Set(ByVal value As Integer)
                Me._bottomPadding = value
            End Set
        End Property


        ' Text Alignment Property
        Private _textAlignment As AlignmentEnumeration = AlignmentEnumeration.Left

        ''' <summary>
        ''' Defaults to left alignment.
        ''' </summary>
        <Browsable(True)>
        Public Property TextAlignment() As AlignmentEnumeration
            Get
                Return Me._textAlignment
            End Get
            Set(ByVal value As AlignmentEnumeration)
                Me._textAlignment = value
            End Set
        End Property

#End Region

#Region " GetProperties "

        ''' <summary>
        ''' Adds a "Title" subcategory. The title row uses a multiline editor drawn at twice the
        ''' normal row height, and the other rows follow the same name-bound pattern as the fields
        ''' section.
        ''' </summary>
        Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator)
            If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))

            Dim subCategory As PropertyEnumerator = Nothing
            Dim prop As PropertyEnumerator = Nothing
            subCategory = propGrid.AppendSubCategory(categoryEnum, 1, "Title")

            'Title
            prop = propGrid.AppendProperty(subCategory, 1, "Title", Me, "MyText", "")
            prop.Property.Feel = propGrid.GetRegisteredFeel("multilineedit")
            prop.Property.HeightMultiplier = 2
            prop.Property.Look = New PropertyMultilineEditLook
            prop.Property.Tag = PropertyTagEnumeration.Refresh
            prop.Property.Comment = "Set the text for the title. Maximum length is 500 characters."

            'Title Font Family
            prop = propGrid.AppendProperty(subCategory, PropertyIdEnumeration.ButtonEditTitleGroupTitleFont, "Font", Me, "EditMyFont", "")
            prop.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            prop.Property.Tag = PropertyTagEnumeration.Refresh
            prop.Property.Comment = "The font used to display the title. Press the ellipsis button to display the font selection dialog. Maximum font size is 144 points."

            'Title Color 
            prop = propGrid.AppendProperty(subCategory, 1, "Color", Me, "TitleColor", "")
            prop.Property.Tag = PropertyTagEnumeration.Refresh
            prop.Property.Comment = "Specify the color used to display the title. Press the ellipsis button to display the color selection dialog."

            'Text Alignment
            prop = propGrid.AppendProperty(subCategory, 1, "Text Alignment", Me, "TextAlignment", "")
            ' Colors the displayed value text of the alignment row.
            prop.Property.Value.ForeColor = Color.MidnightBlue
            prop.Property.Tag = PropertyTagEnumeration.Refresh
            prop.Property.Comment = "Determine the alignment for the text."

            'Padding Top
            prop = propGrid.AppendProperty(subCategory, 5, "Top Padding", Me, "TopPadding", "")
            prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            prop.Property.Tag = PropertyTagEnumeration.Refresh
            prop.Property.Comment = "Set the padding above the title in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range: 0 to 100."

            'Padding Bottom
            prop = propGrid.AppendProperty(subCategory, 5, "Bottom Padding", Me, "BottomPadding", "")
            prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            prop.Property.Tag = PropertyTagEnumeration.Refresh
            prop.Property.Comment = "Set the padding below the title in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range: 0 to 100."

        End Sub

#End Region

#Region " New "

        ''' <summary>
        ''' Assigns the settings font object without cloning. If its formatted string parses, the
        ''' MyFont setter swaps in the parsed font; otherwise this object keeps a reference to the
        ''' settings instance.
        ''' </summary>
        Sub New()
            Me.MyFont = FormWorkspace.AppSettings.MyDocumentFonts.FontTitleGroupTitle
            Me.TitleColor = FormWorkspace.AppSettings.MyDocumentColors.ColorTitleGroupTitle
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Visibility, color and width of the rules drawn under the fields and title.
    ''' </summary>
    Public Class TitleGroupLines
        Implements ICloneable

#Region " Clone "

        ''' <summary>
        ''' All fields are a Boolean, a Color structure and an Integer, so a memberwise copy shares
        ''' nothing with the original.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Return MyBase.MemberwiseClone()
        End Function

#End Region

        ' Line Visible Property
        Private _lineVisible As Boolean = True

        ''' <summary>
        ''' Boolean shown through the display strings "Hide" and "Show"; defaults to True.
        ''' </summary>
        <Browsable(True), PropertyValueDisplayedAs("Hide", "Show")>
        Public Property LineVisible() As Boolean
            Get
                Return Me._lineVisible
            End Get
            Set(ByVal value As Boolean)
                Me._lineVisible = value
            End Set
        End Property

        ' Line Color Property
        Private _lineColor As Color = Color.DimGray

        <Browsable(True), Editor(GetType(EditorColor), GetType(UITypeEditor)), ForceEditor()>
        Public Property LineColor() As Color
            Get
                Return Me._lineColor
            End Get
            Set(ByVal value As Color)
                Me._lineColor = value
            End Set
        End Property

        ' Line Width
        Private _lineWidth As Integer = 1

        ''' <summary>
        ''' Grid input is limited to 1 through 10; the default is 1.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 10)>
        Public Property LineWidth() As Integer
            Get
                Return Me._lineWidth
            End Get
            Set(ByVal value As Integer)
                Me._lineWidth = value
            End Set
        End Property

        ' Empty Constructor
        Sub New()
        End Sub

        ' GetProperties
        Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator)
            ' Adds a "Lines" subcategory with a checkbox row for visibility, a color row and a
            ' spin row for width.
            If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))

            Dim subCategory As PropertyEnumerator = Nothing
            Dim prop As PropertyEnumerator = Nothing
            subCategory = propGrid.AppendSubCategory(categoryEnum, 1, "Lines")

            ' Visible
            prop = propGrid.AppendProperty(subCategory, 2, "Visible", Me, "LineVisible", "")
            prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            prop.Property.Value.Look = New PropertyCheckboxLook
            prop.Property.Tag = PropertyTagEnumeration.Refresh
            prop.Property.Comment = "Determine whether lines are visible under the fields and title."

            ' Color
            prop = propGrid.AppendProperty(subCategory, 1, "Color", Me, "LineColor", "")
            prop.Property.Tag = PropertyTagEnumeration.Refresh
            prop.Property.Comment = "Specify the color used to display the lines. Press the ellipsis button to display the color selection dialog."

            ' Width
            prop = propGrid.AppendProperty(subCategory, 4, "Width", Me, "LineWidth", "")
            prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            prop.Property.Tag = PropertyTagEnumeration.Refresh
            prop.Property.Comment = "Set the width of the lines."

        End Sub

    End Class

    ''' <summary>
    ''' The optional picture in the title group: the image itself, its file name, side, visibility
    ''' and frame height.
    ''' </summary>
    Public Class TitleGroupPicture
        Implements ICloneable

#Region " Clone "

        ''' <summary>
        ''' Image is a reference type, so it is cloned when present. If Image.Clone throws
        ''' ArgumentException, the exception is swallowed and myClone keeps the reference
        ''' MemberwiseClone copied, so both objects then share one Image. A Nothing image stays
        ''' Nothing.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim myClone As TitleGroupPicture = CType(MyBase.MemberwiseClone(), TitleGroupPicture)
            ' Clone non-value types  
            If Me.CurrentImage IsNot Nothing Then
                Try
                    myClone.CurrentImage = CType(Me.CurrentImage.Clone, Image)
                Catch ex As ArgumentException
                    ' Quietly continue Argumentexceptions as they be caught in a visual display where the
                    ' system is drawing an illegal state. Probably just waiting for the original
                    ' image to be done. Be aware that the cloned property will not have an image.
                End Try
            End If
            Return myClone
        End Function

#End Region

        ' Title Picture Visible
        Private _pictureVisible As Boolean = True

        <Browsable(True), PropertyValueDisplayedAs("Hide", "Show")>
        Public Property PictureVisible() As Boolean
            Get
                Return Me._pictureVisible
            End Get
            Set(ByVal value As Boolean)
                Me._pictureVisible = value
            End Set
        End Property

        '  Picture Alignment
        Private _alignment As PictureAlignmentEnumeration = PictureAlignmentEnumeration.Right

        ''' <summary>
        ''' Defaults to the right side.
        ''' </summary>
        <Browsable(True), PropertyValueDisplayedAs("Left", "Right")>
        Public Property PictureAlign() As PictureAlignmentEnumeration
            Get
                Return Me._alignment
            End Get
            Set(ByVal value As PictureAlignmentEnumeration)
                Me._alignment = value
            End Set
        End Property

        ' Picture 
        Private _currentImage As Image

        ''' <summary>
        ''' Stores the reference as given, with no copy. Setting it does not update ImageFileName,
        ''' and setting ImageFileName does not load an image here.
        ''' </summary>
        <Browsable(True)>
        Public Property CurrentImage() As Image
            Get
                Return Me._currentImage
            End Get
            Set(ByVal value As Image)
                Me._currentImage = value
            End Set
        End Property

        ' Image File Name Property
        Private _imageFileName As String = String.Empty

        ''' <summary>
        ''' The grid's Picture edit-button row binds to this string, not to CurrentImage.
        ''' </summary>
        <Browsable(True)>
        Public Property ImageFileName() As String
            Get
                Return Me._imageFileName
            End Get
            Set(ByVal value As String)
                Me._imageFileName = value
            End Set
        End Property

        ' Image Height Property
        Private _frameHeight As Integer = 160

        ''' <summary>
        ''' Grid input is limited to 10 through 800 hundredths of an inch; the default of 160 is 1.6
        ''' inches.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 10, 800)>
        Public Property FrameHeight() As Integer
            Get
                Return Me._frameHeight
            End Get
            Set(ByVal value As Integer)
                Me._frameHeight = value
            End Set
        End Property

#Region " GetProperties "

        ''' <summary>
        ''' Adds a "Picture" subcategory: a visibility checkbox, an edit-button row for the file
        ''' name, radio buttons for alignment and a spin row for frame height.
        ''' </summary>
        Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator)
            If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))

            Dim subCategory As PropertyEnumerator = Nothing
            Dim prop As PropertyEnumerator = Nothing
            subCategory = propGrid.AppendSubCategory(categoryEnum, 1, "Picture")

            'Visible
            prop = propGrid.AppendProperty(subCategory, 2, "Visible", Me, "PictureVisible", "")
            prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            prop.Property.Value.Look = New PropertyCheckboxLook
            prop.Property.Tag = PropertyTagEnumeration.Refresh
            prop.Property.Comment = "Determine whether the picture is displayed in the title groupo."

            'Picture
            prop = propGrid.AppendProperty(subCategory, PropertyIdEnumeration.ButtonEditElement1, "Picture", Me, "ImageFileName", "")
            prop.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            prop.Property.Tag = PropertyTagEnumeration.Refresh
            prop.Property.Comment = "To select or modify a picture, click the ellipsis button to display the Picture Editor."

            ' Alignment   
            prop = propGrid.AppendProperty(subCategory, 3, "Alignment", Me, "PictureAlign", "")
            prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            prop.Property.Value.Look = New PropertyRadioButtonLook
            ' Sizes the alignment row to one line per displayed value, so the two values "Left"
            ' and "Right" make it two lines tall.
            prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
            prop.Property.Comment = "Specify the alignment of the picture in the title group."
            prop.Property.Tag = PropertyTagEnumeration.Refresh

            'Size Adjustment
            prop = propGrid.AppendProperty(subCategory, 5, "Size Adjustment", Me, "FrameHeight", "")
            prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            prop.Property.Tag = PropertyTagEnumeration.Refresh
            prop.Property.Comment = "Adjusts the height of the picture in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). The picture width is automatically adjusted to maintain the image's aspect ratio. This setting is only an adjustment and does not change the actual size of the image. Valid range is 10 to 800."
        End Sub

#End Region

#Region " New "

        ''' <summary>
        ''' Starts with the default header image from the project resources, while ImageFileName
        ''' stays empty.
        ''' </summary>
        Sub New()
            Me.CurrentImage = My.Resources.DefaultHeaderImage
        End Sub

#End Region

    End Class

End Namespace
