' Holds the editable display settings for an exercise set and links them to a SmartPropertyGrid
' and to XML. These include the text font and colors, row spacing, answer lines, background grid,
' border and padding, plus the exercise numbering settings. Each class follows the same cycle:
' constructors, where present, seed values from the workspace form's AppSettings; GetProperties
' appends bound rows to a property grid; WriteProperties and ReadProperties pass the object to
' XmlUtilities under a fixed section name; and Clone gives a copy. AppearanceProperties owns the
' answer line, background grid, border and padding objects and forwards each of these calls to
' them in a fixed order. Fonts are edited as text through EditMyFont, which stays in step with
' MyFont, and each line style property stays in step with a GDI+ DashStyle property.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Xml

Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.My.Resources
Imports ZallaLor.MathResourceStudio7.Properties.Editors

Imports VisualHint.SmartPropertyGrid

Namespace Properties.Common

    ''' <summary>
    ''' Top-level appearance model of an exercise set. Its Padding, Border, BackgroundGrid and
    ''' AnswerLines objects are created with each instance, and Clone replaces them rather than
    ''' sharing them.
    ''' </summary>
    Public Class AppearanceProperties
        Implements ICloneable

        ''' <summary>
        ''' Auto-property initializers such as MyColor = Color.Black run before this body, so the
        ''' settings values replace them. Construction reads My.Forms.FormWorkspace, so it depends
        ''' on that form's AppSettings. The font is passed through GetFontClone before it is stored,
        ''' and assigning MyFont also fills EditMyFont.
        ''' </summary>
        Public Sub New()
            Me.MyFont = FontUtilities.GetFontClone(My.Forms.FormWorkspace.AppSettings.MyDocumentFonts.FontExercises)
            Me.MyColor = My.Forms.FormWorkspace.AppSettings.MyDocumentColors.ColorExercises
        End Sub

#Region "Properties"
        ''' <summary>
        ''' The min-max validator limits grid input to 0 through 300. The auto-property itself does
        ''' no range check, so values assigned in code are not limited by it.
        ''' </summary>
        <Browsable(True),
        VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), New Object() {0, 300})>
        Public Property RowSpacing As Integer = 25

        ''' <summary>
        ''' Text form of the font shown in the grid's edit-button row. It mirrors _myFont as "Name,
        ''' Size, Style"; for example, Arial 12 Bold gives "Arial, 12, Bold".
        ''' </summary>
        Private _editMyFont As String = String.Empty
        Public Property EditMyFont As String
            Get
                Return Me._editMyFont
            End Get
            Set(ByVal Value As String)
                ' Equal text is ignored, so re-entering the current description neither reparses
                ' it nor replaces _myFont.
                If Not Me._editMyFont = Value Then
                    Dim myFont As Font

                    ' The parse decides the outcome: if the text yields a font, that font replaces
                    ' _myFont; otherwise the typed text is discarded.
                    myFont = FontUtilities.GetFontFromPropertyString(Value)

                    If Not myFont Is Nothing Then
                        Me._editMyFont = Value
                        Me._myFont = myFont
                    Else
                        ' When the parse fails, the text reverts to a description of the current
                        ' font, so the grid shows the font actually in use. When there is no font,
                        ' the text becomes empty.
                        If Not Me._myFont Is Nothing Then
                            ' Size is concatenated using the current culture's number format, so a
                            ' size of 10.5 can appear as "10,5".
                            Me._editMyFont = Me._myFont.Name & ", " & Me._myFont.Size & ", " & Me._myFont.Style.ToString
                        Else
                            Me._editMyFont = String.Empty
                        End If
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Backing font that either setter can replace. Both text builders use the same format, so
        ''' EditMyFont and this field describe the same font.
        ''' </summary>
        Private _myFont As Font
        <Browsable(True)>
        Public Property MyFont() As Font
            Get
                Return Me._myFont
            End Get
            Set(ByVal Value As Font)
                ' After Value is stored, its description is pushed through EditMyFont. If that
                ' text differs from the old text, it is parsed and the parsed font replaces Value
                ' in _myFont, so the getter can return a different instance from the one assigned.
                ' If the text is unchanged, Value itself is kept.
                Me._myFont = Value
                If Not Me._myFont Is Nothing Then
                    Me.EditMyFont = Me._myFont.Name & ", " & Me._myFont.Size & ", " & Me._myFont.Style.ToString
                Else
                    Me.EditMyFont = String.Empty
                End If
            End Set
        End Property

        ''' <summary>
        ''' MyColor is the exercise text color, and the constructor replaces its Color.Black
        ''' default. The background (white) and answer key (red) defaults are not touched by the
        ''' constructor. All three open EditorColor through ForceEditor.
        ''' </summary>
        <Browsable(True),
        Editor(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor)),
        ForceEditor()>
        Public Property MyColor As Color = Color.Black

        <Browsable(True),
        Editor(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor)),
        ForceEditor()>
        Public Property MyBackgroundColor As Color = Color.White

        <Browsable(True),
        Editor(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor)),
        ForceEditor()>
        Public Property MyKeyColor As Color = Color.Red

        ''' <summary>
        ''' Nested settings objects created per instance. GetProperties, WriteProperties,
        ''' ReadProperties and Clone each forward to them.
        ''' </summary>
        Public Property Padding As New PaddingProperties

        Public Property Border As New BorderProperties

        Public Property BackgroundGrid As New BackgroundGridProperties

        ''' <summary>
        ''' HasBackgroundGrid and HasAnswerLines only decide whether GetProperties adds those
        ''' subcategories to the grid. WriteProperties, ReadProperties and Clone handle the nested
        ''' objects whatever these flags hold.
        ''' </summary>
        Public Property HasBackgroundGrid As Boolean = True

        Public Property AnswerLines As New AnswerLineProperties

        Public Property HasAnswerLines As Boolean = True

#End Region

        ''' <summary>
        ''' Builds the "Exercise Set Display" root category and binds each row to a member of this
        ''' object by its property name, so renaming a member means changing the matching string
        ''' here. Every row is tagged Refresh and the root is tagged Category.
        ''' </summary>
        Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            If propGrid Is Nothing Then
                Throw New ArgumentNullException("propGrid")
            End If

            Dim myCategoryEnum As PropertyEnumerator = propGrid.AppendRootCategory(1, "Exercise Set Display")
            myCategoryEnum.Property.Tag = PropertyTagEnumeration.Category

            Dim myEnum As PropertyEnumerator = Nothing
            Dim myEnumBrowse As PropertyEnumerator = Nothing

            myEnum = propGrid.AppendProperty(myCategoryEnum, 5, "Row Spacing", Me, "RowSpacing", "")
            ' The editupdown feel gives a spin box; the 0 to 300 limit comes from the validator
            ' attribute on RowSpacing.
            myEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            myEnum.Property.Tag = PropertyTagEnumeration.Refresh
            myEnum.Property.Comment = "Sets the spacing between rows of exercises in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range: 0 to 300."

            ' Bound to the EditMyFont text rather than the Font itself, using the editbutton feel.
            ' The ButtonEditQuestionsFont id separates this font button from the numbering font
            ' button.
            myEnum = propGrid.AppendProperty(myCategoryEnum, PropertyIdEnumeration.ButtonEditQuestionsFont, "Font", Me, "EditMyFont", "")
            myEnum.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            myEnum.Property.Tag = PropertyTagEnumeration.Refresh
            myEnum.Property.Comment = "The font used to display the exercises. Press the ellipsis button to display the font selection dialog. Maximum font size is 144 points."

            ' Color rows use the library's color property type, and the EditorColor editor
            ' declared on each property supplies the picker.
            myEnum = propGrid.AppendProperty(myCategoryEnum, PropertyTypes.PropertyTypeColor, "Color", Me, "MyColor", "")
            myEnum.Property.Tag = PropertyTagEnumeration.Refresh
            myEnum.Property.Comment = "The color used to display the exercises. Press the ellipsis button to display the color selection dialog."

            myEnum = propGrid.AppendProperty(myCategoryEnum, PropertyTypes.PropertyTypeColor, "Answer Key Color", Me, "MyKeyColor", "")
            myEnum.Property.Tag = PropertyTagEnumeration.Refresh
            myEnum.Property.Comment = "The color used to display the answers. Press the ellipsis button to display the color selection dialog."


            myEnum = propGrid.AppendProperty(myCategoryEnum, PropertyTypes.PropertyTypeColor, "Background Color", Me, "MyBackgroundColor", "")
            myEnum.Property.Tag = PropertyTagEnumeration.Refresh
            myEnum.Property.Comment = "The color used to display the background of the exercise set. Press the ellipsis button to display the color selection dialog."

            ' Subcategories appear in call order: answer lines, then border, then padding, with
            ' the background grid last. Reordering these calls reorders them in the grid.
            If Me.HasAnswerLines Then
                Me.AnswerLines.GetProperties(propGrid, myCategoryEnum, "Answer Lines")
            End If
            Me.Border.GetProperties(propGrid, myCategoryEnum, "Border")
            Me.Padding.GetProperties(propGrid, myCategoryEnum, "Border Padding")

            If Me.HasBackgroundGrid Then
                Me.BackgroundGrid.GetProperties(propGrid, myCategoryEnum, "Background Grid")
            End If
        End Sub

        ''' <summary>
        ''' Writes this object's own values under "Appearance", then each nested object in the order
        ''' answer lines, border, padding, background grid; ReadProperties reads them in the same
        ''' order. The writer returned by each nested call is carried into the next call and then
        ''' returned. A Nothing writer writes nothing and comes back as Nothing.
        ''' </summary>
        Public Function WriteProperties(ByVal myWriter As XmlWriter) As XmlWriter
            If Not myWriter Is Nothing Then
                XmlUtilities.WriteProperties(myWriter, Me, "Appearance")
                myWriter = Me.AnswerLines.WriteProperties(myWriter)
                myWriter = Me.Border.WriteProperties(myWriter)
                myWriter = Me.Padding.WriteProperties(myWriter)
                myWriter = Me.BackgroundGrid.WriteProperties(myWriter)
            End If

            Return myWriter
        End Function

        ''' <summary>
        ''' Mirrors WriteProperties: this object's values are read first, then answer lines, border,
        ''' padding and background grid. A Nothing iterator leaves every value as it is.
        ''' </summary>
        Public Sub ReadProperties(ByVal myIterator As System.Xml.XPath.XPathNodeIterator)
            If Not myIterator Is Nothing Then
                XmlUtilities.ReadProperties(myIterator, Me, "Appearance", "AppearanceProperties")
                Me.AnswerLines.ReadProperties(myIterator)
                Me.Border.ReadProperties(myIterator)
                Me.Padding.ReadProperties(myIterator)
                Me.BackgroundGrid.ReadProperties(myIterator)
            End If
        End Sub

        ''' <summary>
        ''' MemberwiseClone copies value-type settings and references alike. The four nested objects
        ''' are then swapped for the results of their own Clone, so the copy does not hold the same
        ''' sub-setting objects as this instance. The Font reference stays shared between the two.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim myClone As AppearanceProperties = MyBase.MemberwiseClone

            myClone.AnswerLines = CType(Me.AnswerLines.Clone, AnswerLineProperties)
            myClone.Border = CType(Me.Border.Clone, BorderProperties)
            myClone.Padding = CType(Me.Padding.Clone, PaddingProperties)
            myClone.BackgroundGrid = CType(Me.BackgroundGrid.Clone, BackgroundGridProperties)

            Return myClone

        End Function

    End Class

    ''' <summary>
    ''' Provides the data model for an exercise numbering properties.
    ''' </summary>
    Public Class NumberingProperties
        Implements ICloneable

        ''' <summary>
        ''' Seeds font, color and direction from the workspace settings, while Style keeps its
        ''' Period default. As in AppearanceProperties, these assignments run after the property
        ''' initializers.
        ''' </summary>
        Sub New()
            Me.MyFont = FontUtilities.GetFontClone(My.Forms.FormWorkspace.AppSettings.MyDocumentFonts.FontNumbering)
            Me.MyColor = My.Forms.FormWorkspace.AppSettings.MyDocumentColors.ColorNumbering
            Me.Direction = My.Forms.FormWorkspace.AppSettings.Numbering.Direction
        End Sub

#Region "Properties"

        ''' <summary>
        ''' The two display strings label the enum values in the radio-button row, and GetProperties
        ''' sizes that row by their count.
        ''' </summary>
        <Browsable(True),
         VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs(New String() {"By Row", "By Column"})>
        Public Property Direction As NumberingDirectionEnumeration = NumberingDirectionEnumeration.ByRow

        <Browsable(True)>
        Public Property Style As NumberingStyle = NumberingStyle.Period

        ''' <summary>
        ''' Same text-to-font mirror as in AppearanceProperties. Unchanged text is skipped, text
        ''' that parses replaces _myFont, and text that does not parse is reset to a description of
        ''' the current font, or to empty when there is none.
        ''' </summary>
        Private _editMyFont As String = String.Empty
        Public Property EditMyFont As String
            Get
                Return Me._editMyFont
            End Get
            Set(ByVal Value As String)
                If Not Me._editMyFont = Value Then
                    Dim myFont As Font

                    myFont = FontUtilities.GetFontFromPropertyString(Value)

                    If Not myFont Is Nothing Then
                        Me._editMyFont = Value
                        Me._myFont = myFont
                    Else
                        If Not Me._myFont Is Nothing Then
                            Me._editMyFont = Me._myFont.Name & ", " & Me._myFont.Size & ", " & Me._myFont.Style.ToString
                        Else
                            Me._editMyFont = String.Empty
                        End If
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Assigning a font rebuilds EditMyFont, which may reparse the description and store the
        ''' parsed font in place of Value.
        ''' </summary>
        Private _myFont As Font
        <Browsable(True)>
        Public Property MyFont() As Font
            Get
                Return Me._myFont
            End Get
            Set(ByVal Value As Font)
                ' Like the appearance font, the getter can afterwards return the parsed font
                ' rather than the assigned instance whenever the description changed.
                Me._myFont = Value
                If Not Me._myFont Is Nothing Then
                    Me.EditMyFont = Me._myFont.Name & ", " & Me._myFont.Size & ", " & Me._myFont.Style.ToString
                Else
                    Me.EditMyFont = String.Empty
                End If
            End Set
        End Property

        <Browsable(True),
        Editor(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor)),
        ForceEditor()>
        Public Property MyColor As Color = Color.Black

#End Region

        ''' <summary>
        ''' Builds a separate "Numbering" root category with direction, font and color rows. Style
        ''' gets no row here, so it cannot be edited in the grid.
        ''' </summary>
        Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            If propGrid Is Nothing Then
                Throw New ArgumentNullException("propGrid")
            End If

            Dim myCategoryEnum As PropertyEnumerator = propGrid.AppendRootCategory(1, "Numbering")
            myCategoryEnum.Property.Tag = PropertyTagEnumeration.Category

            Dim myEnum As PropertyEnumerator = Nothing

            myEnum = propGrid.AppendProperty(myCategoryEnum, 3, "Numbering Direction", Me, "Direction", "")
            myEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            myEnum.Property.Value.Look = New PropertyRadioButtonLook
            ' Row height is multiplied by the number of displayed values so each radio option gets
            ' its own line; with "By Row" and "By Column" that number is 2.
            myEnum.Property.HeightMultiplier = myEnum.Property.Value.GetDisplayedValues.Length
            myEnum.Property.Tag = PropertyTagEnumeration.Refresh
            myEnum.Property.Comment = "Number by row or by column."

            ' The ButtonEditNumberingFont id marks this as the numbering font button, separate
            ' from the exercise font button.
            myEnum = propGrid.AppendProperty(myCategoryEnum, PropertyIdEnumeration.ButtonEditNumberingFont, "Font", Me, "EditMyFont", "")
            myEnum.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
            myEnum.Property.Tag = PropertyTagEnumeration.Refresh
            myEnum.Property.Comment = "The font used to display the numbering. Press the ellipsis button to display the font selection dialog. Maximum font size is 144 points."

            myEnum = propGrid.AppendProperty(myCategoryEnum, PropertyTypes.PropertyTypeColor, "Color", Me, "MyColor", "")
            myEnum.Property.Tag = PropertyTagEnumeration.Refresh
            myEnum.Property.Comment = "The color used to display the numbering text. Press the ellipsis button to display the color selection dialog."
        End Sub

        ''' <summary>
        ''' Only this object's values are written, under "Numbering". A Nothing writer is returned
        ''' untouched.
        ''' </summary>
        Public Function WriteProperties(ByVal writer As XmlWriter) As XmlWriter
            If Not writer Is Nothing Then
                XmlUtilities.WriteProperties(writer, Me, "Numbering")
            End If

            Return writer
        End Function

        ''' <summary>
        ''' Reads the "Numbering" section, passing the "NumberingProperties" name as the fourth
        ''' argument in the same form AppearanceProperties uses.
        ''' </summary>
        Public Sub ReadProperties(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If Not iterator Is Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "Numbering", "NumberingProperties")
            End If
        End Sub

        ''' <summary>
        ''' Shallow copy: the colors and the direction and style enums are independent, but MyFont
        ''' refers to the same Font object as the original.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Return MyBase.MemberwiseClone
        End Function
    End Class

    ''' <summary>
    ''' Answer line settings owned by AppearanceProperties and shown as a subcategory under its grid
    ''' category.
    ''' </summary>
    Public Class AnswerLineProperties
        Implements ICloneable

        ''' <summary>
        ''' Color, dash style, visibility and width come from the application defaults, while length
        ''' stays Normal. Setting the dash style here also sets the matching line style through its
        ''' setter.
        ''' </summary>
        Sub New()
            Me.MyAnswerLineColor = My.Forms.FormWorkspace.AppSettings.DefaultAnswerLineColor
            Me.MyAnswerLineDashStyle = My.Forms.FormWorkspace.AppSettings.DefaultAnswerLineDashStyle
            Me.MyAnswerLineVisibility = My.Forms.FormWorkspace.AppSettings.DefaultAnswerLineVisibility
            Me.MyAnswerLineWidth = My.Forms.FormWorkspace.AppSettings.DefaultAnswerLineWidth
        End Sub

#Region "Properties"
        <Browsable(True),
        Editor(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor)),
        ForceEditor()>
        Public Property MyAnswerLineColor As Color = Color.Black

        ''' <summary>
        ''' Grid input is limited to 1 through 10 by the validator; the property does no check of
        ''' its own.
        ''' </summary>
        <Browsable(True),
        VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), New Object() {1, 10})>
        Public Property MyAnswerLineWidth As Integer = 1

        <Browsable(True),
        VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs(New String() {"Normal", "Extended"})>
        Public Property MyAnswerLineLength As AppearanceAnswerLinesLengthEnumeration = AppearanceAnswerLinesLengthEnumeration.Normal

        <Browsable(True),
        VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs(New String() {"", ""})>
        Public Property MyAnswerLineVisibility As Boolean = True

        ''' <summary>
        ''' The dash style and MyAnswerLineStyle are two views of one setting. Each setter writes
        ''' its own field and then updates the other's, so whichever was assigned last decides both.
        ''' </summary>
        Private _myAnswerLineDashStyle As System.Drawing.Drawing2D.DashStyle = Drawing2D.DashStyle.Solid
        <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs(New String() {"Solid", "Dash", "Dot"})>
        Public Property MyAnswerLineDashStyle As System.Drawing.Drawing2D.DashStyle
            Get
                Return Me._myAnswerLineDashStyle
            End Get
            Set(ByVal Value As System.Drawing.Drawing2D.DashStyle)
                Me._myAnswerLineDashStyle = Value
                ' Only Solid, Dot and Dash have a counterpart. Any other DashStyle, such as
                ' DashDot, is stored while the line style keeps its previous value.
                Select Case Me._myAnswerLineDashStyle
                    Case Drawing2D.DashStyle.Solid
                        Me._myAnswerLineStyle = AppearanceLineStyleEnumeration.Solid
                    Case Drawing2D.DashStyle.Dot
                        Me._myAnswerLineStyle = AppearanceLineStyleEnumeration.Dot
                    Case Drawing2D.DashStyle.Dash
                        Me._myAnswerLineStyle = AppearanceLineStyleEnumeration.Dash
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Grid-facing form of the dash style; GetProperties binds the Style row to this property,
        ''' not to the DashStyle property.
        ''' </summary>
        Private _myAnswerLineStyle As AppearanceLineStyleEnumeration = AppearanceLineStyleEnumeration.Solid
        <Browsable(True),
        VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs(New String() {"Solid", "Dot", "Dash"})>
        Public Property MyAnswerLineStyle As AppearanceLineStyleEnumeration
            Get
                Return Me._myAnswerLineStyle
            End Get
            Set(ByVal Value As AppearanceLineStyleEnumeration)
                Me._myAnswerLineStyle = Value
                ' Each line style maps to the DashStyle of the same name; for example, choosing
                ' Dot in the grid sets _myAnswerLineDashStyle to DashStyle.Dot. A value outside
                ' these three leaves the dash style unchanged.
                Select Case Me._myAnswerLineStyle
                    Case AppearanceLineStyleEnumeration.Solid
                        Me._myAnswerLineDashStyle = Drawing2D.DashStyle.Solid
                    Case AppearanceLineStyleEnumeration.Dot
                        Me._myAnswerLineDashStyle = Drawing2D.DashStyle.Dot
                    Case AppearanceLineStyleEnumeration.Dash
                        Me._myAnswerLineDashStyle = Drawing2D.DashStyle.Dash
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Only controls whether the length row is added to the grid, and is False by default.
        ''' MyAnswerLineLength keeps its value either way.
        ''' </summary>
        Public Property HasAnswerLineLength As Boolean = False

#End Region


        ''' <summary>
        ''' Adds a subcategory named by subcategoryName under the caller's category, then appends
        ''' visible, color, width, optional length and style rows bound by property name. Only
        ''' propGrid is checked for Nothing; categoryEnum goes straight to AppendSubCategory.
        ''' </summary>
        Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, ByVal subcategoryName As String)
            If propGrid Is Nothing Then
                Throw New ArgumentNullException("propGrid")
            End If

            Dim myCategoryEnum As PropertyEnumerator = CType(Nothing, PropertyEnumerator)
            Dim myEnum As PropertyEnumerator = CType(Nothing, PropertyEnumerator)

            myCategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

            myEnum = propGrid.AppendProperty(myCategoryEnum, PropertyTypes.PropertyTypeBoolean, "Visible", Me, "MyAnswerLineVisibility", "")
            myEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            myEnum.Property.Value.Look = New PropertyCheckboxLook
            myEnum.Property.Tag = PropertyTagEnumeration.Refresh
            myEnum.Property.Comment = "Determine whether answer lines are shown or hidden."

            myEnum = propGrid.AppendProperty(myCategoryEnum, PropertyTypes.PropertyTypeColor, "Color", Me, "MyAnswerLineColor", "")
            myEnum.Property.Tag = PropertyTagEnumeration.Refresh
            myEnum.Property.Comment = "The color used to display the answer lines. Press the ellipsis button to display the color selection dialog."

            myEnum = propGrid.AppendProperty(myCategoryEnum, PropertyTypes.PropertyTypeInteger, "Width", Me, "MyAnswerLineWidth", "")
            myEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            myEnum.Property.Tag = PropertyTagEnumeration.Refresh
            myEnum.Property.Comment = "Set the width of the answer lines."

            If Me.HasAnswerLineLength Then
                myEnum = propGrid.AppendProperty(myCategoryEnum, 3, "Length (Vertical Orientation)", Me, "MyAnswerLineLength", "")
                myEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
                myEnum.Property.Value.Look = New PropertyRadioButtonLook
                ' Height follows the display-string count, which is 2 for Normal and Extended.
                myEnum.Property.HeightMultiplier = myEnum.Property.Value.GetDisplayedValues.Length
                myEnum.Property.Comment = "Select length for answer lines when questions are in vertical orientation."
                myEnum.Property.Tag = PropertyTagEnumeration.Refresh
            End If

            myEnum = propGrid.AppendProperty(myCategoryEnum, 3, "Style", Me, "MyAnswerLineStyle", "")
            myEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            myEnum.Property.Value.Look = New PropertyRadioButtonLook
            ' Three displayed styles make this row three lines tall.
            myEnum.Property.HeightMultiplier = myEnum.Property.Value.GetDisplayedValues.Length
            myEnum.Property.Comment = "Specify the style of the answer lines."
            myEnum.Property.Tag = PropertyTagEnumeration.Refresh

        End Sub

        ''' <summary>
        ''' Writes this object's values under "AnswerLine" and returns the same writer, so
        ''' AppearanceProperties can chain the border section after it.
        ''' </summary>
        Public Function WriteProperties(ByVal myWriter As XmlWriter) As XmlWriter
            If Not myWriter Is Nothing Then
                XmlUtilities.WriteProperties(myWriter, Me, "AnswerLine")
            End If
            Return myWriter
        End Function

        ''' <summary>
        ''' Reads the "AnswerLine" section; a Nothing iterator leaves the values untouched. If both
        ''' style properties are assigned, the later assignment decides both.
        ''' </summary>
        Public Sub ReadProperties(ByVal myIterator As System.Xml.XPath.XPathNodeIterator)
            If Not myIterator Is Nothing Then
                XmlUtilities.ReadProperties(myIterator, Me, "AnswerLine", False)
            End If
        End Sub

        ''' <summary>
        ''' Every member is a value type, so this shallow copy is fully independent of the original.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Return MyBase.MemberwiseClone
        End Function

    End Class

    ''' <summary>
    ''' Background grid settings with no constructor, so every value starts from its initializer: 20
    ''' by 20 cells, hidden, with solid lines in the (221, 221, 221) grey.
    ''' </summary>
    Public Class BackgroundGridProperties
        Implements ICloneable

#Region "Properties"
        <Browsable(True),
        Editor(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor)),
        ForceEditor()>
        Public Property MyGridColor As Color = Color.FromArgb(221, 221, 221)

        ''' <summary>
        ''' Cell width and height are each limited to 5 through 50 in the grid by the validator, and
        ''' both default to 20.
        ''' </summary>
        <Browsable(True),
        VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), New Object() {5, 50})>
        Public Property MyCellSizeWidth As Integer = 20

        <Browsable(True),
        VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), New Object() {5, 50})>
        Public Property MyCellSizeHeight As Integer = 20

        ''' <summary>
        ''' Hidden by default, unlike answer line visibility, which comes from the application
        ''' settings.
        ''' </summary>
        <Browsable(True),
        VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs(New String() {"", ""})>
        Public Property MyGridVisibility As Boolean = False

        ''' <summary>
        ''' Same pairing as the answer line styles: setting either the DashStyle or the line style
        ''' updates the other for Solid, Dot and Dash. Any other DashStyle value leaves the line
        ''' style unchanged.
        ''' </summary>
        Private _myGridLineDashStyle As System.Drawing.Drawing2D.DashStyle = Drawing2D.DashStyle.Solid
        <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs(New String() {"Solid", "Dash", "Dot"})>
        Public Property MyGridLineDashStyle As System.Drawing.Drawing2D.DashStyle
            Get
                Return Me._myGridLineDashStyle
            End Get
            Set(ByVal Value As System.Drawing.Drawing2D.DashStyle)
                Me._myGridLineDashStyle = Value
                Select Case Me._myGridLineDashStyle
                    Case Drawing2D.DashStyle.Solid
                        Me._myGridLineStyle = AppearanceLineStyleEnumeration.Solid
                    Case Drawing2D.DashStyle.Dot
                        Me._myGridLineStyle = AppearanceLineStyleEnumeration.Dot
                    Case Drawing2D.DashStyle.Dash
                        Me._myGridLineStyle = AppearanceLineStyleEnumeration.Dash
                End Select
            End Set
        End Property

        Private _myGridLineStyle As AppearanceLineStyleEnumeration = AppearanceLineStyleEnumeration.Solid
        <Browsable(True),
        VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs(New String() {"Solid", "Dot", "Dash"})>
        Public Property MyGridLineStyle As AppearanceLineStyleEnumeration
            Get
                Return Me._myGridLineStyle
            End Get
            Set(ByVal Value As AppearanceLineStyleEnumeration)
                ' The last assignment to either style property decides both, exactly as in
                ' AnswerLineProperties.
                Me._myGridLineStyle = Value
                Select Case Me._myGridLineStyle
                    Case AppearanceLineStyleEnumeration.Solid
                        Me._myGridLineDashStyle = Drawing2D.DashStyle.Solid
                    Case AppearanceLineStyleEnumeration.Dot
                        Me._myGridLineDashStyle = Drawing2D.DashStyle.Dot
                    Case AppearanceLineStyleEnumeration.Dash
                        Me._myGridLineDashStyle = Drawing2D.DashStyle.Dash
                End Select
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Same pattern as AnswerLineProperties.GetProperties: a named subcategory with visible,
        ''' color, cell width, cell height and style rows, all tagged Refresh. Only propGrid is
        ''' checked for Nothing.
        ''' </summary>
        Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, ByVal subcategoryName As String)
            If propGrid Is Nothing Then
                Throw New ArgumentNullException("propGrid")
            End If

            Dim myCategoryEnum As PropertyEnumerator = CType(Nothing, PropertyEnumerator)
            Dim myEnum As PropertyEnumerator = CType(Nothing, PropertyEnumerator)

            myCategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

            myEnum = propGrid.AppendProperty(myCategoryEnum, PropertyTypes.PropertyTypeBoolean, "Visible", Me, "MyGridVisibility", "")
            myEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            myEnum.Property.Value.Look = New PropertyCheckboxLook
            myEnum.Property.Tag = PropertyTagEnumeration.Refresh
            myEnum.Property.Comment = "Determine whether a background grid is shown or hidden."

            myEnum = propGrid.AppendProperty(myCategoryEnum, PropertyTypes.PropertyTypeColor, "Color", Me, "MyGridColor", "")
            myEnum.Property.Tag = PropertyTagEnumeration.Refresh
            myEnum.Property.Comment = "The color used to display the background grid. Press the ellipsis button to display the color selection dialog."

            myEnum = propGrid.AppendProperty(myCategoryEnum, PropertyTypes.PropertyTypeInteger, "Cell Width", Me, "MyCellSizeWidth", "")
            myEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            myEnum.Property.Tag = PropertyTagEnumeration.Refresh
            myEnum.Property.Comment = "Set the the width of the grid cells in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range: 5 to 50."

            myEnum = propGrid.AppendProperty(myCategoryEnum, PropertyTypes.PropertyTypeInteger, "Cell Height", Me, "MyCellSizeHeight", "")
            myEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            myEnum.Property.Tag = PropertyTagEnumeration.Refresh
            myEnum.Property.Comment = "Set the the height of the grid cells in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range: 5 to 50."

            myEnum = propGrid.AppendProperty(myCategoryEnum, 3, "Style", Me, "MyGridLineStyle", "")
            myEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            myEnum.Property.Value.Look = New PropertyRadioButtonLook
            ' Three displayed styles give this row a height of three lines.
            myEnum.Property.HeightMultiplier = myEnum.Property.Value.GetDisplayedValues.Length
            myEnum.Property.Comment = "Specify the style of the grid lines."
            myEnum.Property.Tag = PropertyTagEnumeration.Refresh

        End Sub

        ''' <summary>
        ''' Writes under "BackgroundGrid". AppearanceProperties calls this last, so this section
        ''' follows the padding section.
        ''' </summary>
        Public Function WriteProperties(ByVal myWriter As XmlWriter) As XmlWriter
            If Not myWriter Is Nothing Then
                XmlUtilities.WriteProperties(myWriter, Me, "BackgroundGrid")
            End If
            Return myWriter
        End Function

        ''' <summary>
        ''' Reads the "BackgroundGrid" section; nothing changes when the iterator is Nothing.
        ''' </summary>
        Public Sub ReadProperties(ByVal myIterator As System.Xml.XPath.XPathNodeIterator)
            If Not myIterator Is Nothing Then
                XmlUtilities.ReadProperties(myIterator, Me, "BackgroundGrid", False)
            End If
        End Sub

        ''' <summary>
        ''' All members are value types, so this shallow copy shares nothing with the original.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Return MyBase.MemberwiseClone
        End Function

    End Class

End Namespace
