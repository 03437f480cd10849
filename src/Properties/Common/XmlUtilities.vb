' Holds the page and print setup, the border settings and the inner padding values that the editor
' shows in a property grid and saves to XML. PrintSettings only stores values and passes itself to
' XmlUtilities. Each border and padding class adds its own subcategory and child rows to a
' SmartPropertyGrid PropertyGrid through GetProperties, binding every row to one of its own
' properties by name. All five classes save and load themselves through
' XmlUtilities.WriteProperties and XmlUtilities.ReadProperties, passing themselves and a fixed
' element name. The border and padding classes can also be copied with Clone.
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid


Namespace Properties.Common
''' <summary>
''' Plain holder for print setup values. It keeps no rule between its fields, so each setter stores
''' its value alone and nothing is recalculated.
''' </summary>
Public Class PrintSettings
    Private _printerName As String = String.Empty
    ''' <summary>
    ''' The paper kind is a free string with no link to _paperWidth or _paperHeight, so changing one
    ''' never updates the others.
    ''' </summary>
    Private _paperSizeKind As String = "Letter"
    ''' <summary>
    ''' Default paper size. The bounds fields below start with the same numbers.
    ''' </summary>
    Private _paperWidth As Integer = 850
    Private _paperHeight As Integer = 1100
    ''' <summary>
    ''' Starts False. Nothing else in the class reads this flag.
    ''' </summary>
    Private _landscape As Boolean
    ''' <summary>
    ''' Bounds start equal to the default paper width and height but are stored on their own and
    ''' never follow later changes to the paper size.
    ''' </summary>
    Private _boundsWidth As Integer = 850
    Private _boundsHeight As Integer = 1100
    ''' <summary>
    ''' All four margins start at 50. No setter checks them against the paper or bounds size.
    ''' </summary>
    Private _marginsLeft As Integer = 50
    Private _marginsRight As Integer = 50
    Private _marginsTop As Integer = 50
    Private _marginsBottom As Integer = 50
    ''' <summary>
    ''' The printable area fields start at zero and stay zero until a caller sets them.
    ''' </summary>
    Private _printableAreaLeft As Integer
    Private _printableAreaTop As Integer
    Private _printableAreaWidth As Integer
    Private _printableAreaHeight As Integer

    Public Sub New()
    End Sub

    <Browsable(True)> _
    Public Property PrinterName() As String
        Get
            Return _printerName
        End Get
        Set(ByVal Value As String)
            _printerName = Value
        End Set
    End Property
    ''' <summary>
    ''' Accepts any string, including an empty one, with no check against a list of known kinds.
    ''' </summary>
    <Browsable(True)> _
    Public Property PaperSizeKind() As String
        Get
            Return _paperSizeKind
        End Get
        Set(ByVal Value As String)
            _paperSizeKind = Value
        End Set
    End Property
    <Browsable(True)> _
    Public Property PaperWidth() As Integer
        Get
            Return _paperWidth
        End Get
        Set(ByVal Value As Integer)
            _paperWidth = Value
        End Set
    End Property
    <Browsable(True)> _
    Public Property PaperHeight() As Integer
        Get
            Return _paperHeight
        End Get
        Set(ByVal Value As Integer)
            _paperHeight = Value
        End Set
    End Property
    ''' <summary>
    ''' Setting this only stores the flag. PaperWidth, PaperHeight and the bounds are not swapped
    ''' when orientation changes.
    ''' </summary>
    <Browsable(True)> _
    Public Property Landscape() As Boolean
        Get
            Return _landscape
        End Get
        Set(ByVal Value As Boolean)
            _landscape = Value
        End Set
    End Property
    <Browsable(True)> _
    Public Property BoundsWidth() As Integer
        Get
            Return _boundsWidth
        End Get
        Set(ByVal Value As Integer)
            _boundsWidth = Value
        End Set
    End Property
    <Browsable(True)> _
    Public Property BoundsHeight() As Integer
        Get
            Return _boundsHeight
        End Get
        Set(ByVal Value As Integer)
            _boundsHeight = Value
        End Set
    End Property
    <Browsable(True)> _
    Public Property MarginsLeft() As Integer
        Get
            Return _marginsLeft
        End Get
        Set(ByVal Value As Integer)
            _marginsLeft = Value
        End Set
    End Property
    <Browsable(True)> _
    Public Property MarginsRight() As Integer
        Get
            Return _marginsRight
        End Get
        Set(ByVal Value As Integer)
            _marginsRight = Value
        End Set
    End Property
    <Browsable(True)> _
    Public Property MarginsTop() As Integer
        Get
            Return _marginsTop
        End Get
        Set(ByVal Value As Integer)
            _marginsTop = Value
        End Set
    End Property
    <Browsable(True)> _
    Public Property MarginsBottom() As Integer
        Get
            Return _marginsBottom
        End Get
        Set(ByVal Value As Integer)
            _marginsBottom = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the properties above, the four printable area properties carry no Browsable
    ''' attribute.
    ''' </summary>
    Public Property PrintableAreaLeft() As Integer
        Get
            Return _printableAreaLeft
        End Get
        Set(ByVal value As Integer)
            _printableAreaLeft = value
        End Set
    End Property
    Public Property PrintableAreaTop() As Integer
        Get
            Return _printableAreaTop
        End Get
        Set(ByVal value As Integer)
            _printableAreaTop = value
        End Set
    End Property
    Public Property PrintableAreaWidth() As Integer
        Get
            Return _printableAreaWidth
        End Get
        Set(ByVal value As Integer)
            _printableAreaWidth = value
        End Set
    End Property
    Public Property PrintableAreaHeight() As Integer
        Get
            Return _printableAreaHeight
        End Get
        Set(ByVal value As Integer)
            _printableAreaHeight = value
        End Set
    End Property


    ''' <summary>
    ''' Saves this object by handing it to XmlUtilities under the element name "PrintSettings". With
    ''' a Nothing writer it writes nothing and returns Nothing.
    ''' </summary>
    Public Function WriteProperties(ByVal writer As XmlWriter) As XmlWriter


        If Not writer Is Nothing Then
            ' Keeps the writer that the helper returns, so the caller gets back whatever writer
            ' XmlUtilities hands out.
            writer = XmlUtilities.WriteProperties(writer, Me, "PrintSettings")
        End If

        Return writer

    End Function

    ''' <summary>
    ''' Loads values into this object from the nodes under the iterator. A Nothing iterator leaves
    ''' every field at its current value.
    ''' </summary>
    Public Sub ReadProperties(ByVal iterator As XPathNodeIterator)

        If Not iterator Is Nothing Then
            ' Unlike the other classes, which pass a second name string, this call passes False as
            ' the fourth argument, so a different overload of XmlUtilities.ReadProperties is used.
            XmlUtilities.ReadProperties(iterator, Me, "PrintSettings", False)
        End If

    End Sub

End Class

''' <summary>
''' Border settings for one element. The four side flags and the All flag are kept linked by the
''' setters, and GetProperties builds the grid rows that edit them.
''' </summary>
Public Class BorderProperties
    Implements ICloneable
    ''' <summary>
    ''' _all is True only after All is set to True, and it falls back to False as soon as any side
    ''' is cleared.
    ''' </summary>
    Private _all As Boolean
    Private _left As Boolean
    Private _right As Boolean
    Private _top As Boolean
    Private _bottom As Boolean
    ''' <summary>
    ''' Defaults are a black line one unit wide with no visible sides and square corners.
    ''' </summary>
    Private _myColor As Color = Color.Black
    Private _lineWidth As Integer = 1
    Private _rounded As Boolean

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Gives an empty display string for both Boolean values, so the row shows no text beside its
    ''' checkbox look.
    ''' </summary>
    <Browsable(True), _
        PropertyValueDisplayedAs(New String() {"", ""})> _
    Public Property All() As Boolean
        Get
            Return _all
        End Get
        Set(ByVal Value As Boolean)
            ' Setting All writes the same value to all four sides. For example, All = True turns
            ' every side on, and All = False turns every side off.
            _all = Value
            _left = Value
            _right = Value
            _top = Value
            _bottom = Value
        End Set
    End Property
    <Browsable(True), _
        PropertyValueDisplayedAs(New String() {"", ""})> _
    Public Property Left() As Boolean
        Get
            Return _left
        End Get
        Set(ByVal Value As Boolean)
            _left = Value
            ' Clearing any side also clears All, so All never reads True while a side is off.
            ' Setting a side to True never sets All back. For example, after All = False and then
            ' Left, Right, Top and Bottom = True, All still reads False.
            If Value = False Then _all = False
        End Set
    End Property
    <Browsable(True), _
        PropertyValueDisplayedAs(New String() {"", ""})> _
    Public Property Right() As Boolean
        Get
            Return _right
        End Get
        Set(ByVal Value As Boolean)
            _right = Value
            If Value = False Then _all = False
        End Set
    End Property
    <Browsable(True), _
        PropertyValueDisplayedAs(New String() {"", ""})> _
    Public Property Top() As Boolean
        Get
            Return _top
        End Get
        Set(ByVal Value As Boolean)
            _top = Value
            If Value = False Then _all = False
        End Set
    End Property
    <Browsable(True), _
        PropertyValueDisplayedAs(New String() {"", ""})> _
    Public Property Bottom() As Boolean
        Get
            Return _bottom
        End Get
        Set(ByVal Value As Boolean)
            _bottom = Value
            If Value = False Then _all = False
        End Set
    End Property
    ''' <summary>
    ''' The color row uses the project's EditorColor UI type editor. ForceEditor asks the grid to
    ''' use that editor, which opens the selection dialog named in the row's comment.
    ''' </summary>
    <Browsable(True), _
        Editor(GetType(Properties.Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor)), _
        ForceEditor()> _
    Public Property MyColor() As Color
        Get
            Return _myColor
        End Get
        Set(ByVal Value As Color)
            _myColor = Value
        End Set
    End Property
    ''' <summary>
    ''' The 0 to 10 range is declared only for the grid's MinMax validator. The setter itself stores
    ''' any Integer, so code that sets LineWidth directly is not limited.
    ''' </summary>
    <Browsable(True), _
        PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 10)> _
    Public Property LineWidth() As Integer
        Get
            Return _lineWidth
        End Get
        Set(ByVal Value As Integer)
            _lineWidth = Value
        End Set
    End Property
    <Browsable(True), _
        PropertyValueDisplayedAs(New String() {"", ""})> _
    Public Property Rounded() As Boolean
        Get
            Return _rounded
        End Get
        Set(ByVal Value As Boolean)
            _rounded = Value
        End Set
    End Property

    ''' <summary>
    ''' Adds a subcategory named subcategoryName under categoryEnum. It then adds one row for each
    ''' property, in the order All, Left, Right, Top, Bottom, Color, Width and Rounded, each bound
    ''' to Me by its property name string.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, ByVal subcategoryName As String)
        ' Only propGrid is checked here. A Nothing categoryEnum or subcategoryName is passed
        ' straight on to AppendSubCategory.
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        ' Each row is built through propEnum, which is reused and reassigned for every
        ' AppendProperty call.
        Dim subcategoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim propEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        'border sub-category
        subcategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        'All
        propEnum = propGrid.AppendProperty(subcategoryEnum, 2, "All", Me, "All", "")
        ' Boolean rows get the registered "checkbox" feel and a PropertyCheckboxLook, so they are
        ' edited as checkboxes.
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        ' Every row in this subcategory is tagged Refresh. The All and side rows depend on this,
        ' because changing one of them changes the values of the others.
        propEnum.Property.Tag = MathResourceStudio7.Enumerations.PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "Sets border visibility for all sides of the element."

        'Left
        propEnum = propGrid.AppendProperty(subcategoryEnum, 2, "Left", Me, "Left", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        propEnum.Property.Tag = MathResourceStudio7.Enumerations.PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "Sets border visibility for the left side of the element."

        'right
        propEnum = propGrid.AppendProperty(subcategoryEnum, 2, "Right", Me, "Right", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        propEnum.Property.Tag = MathResourceStudio7.Enumerations.PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "Sets border visibility for the right side of the element."

        'Top
        propEnum = propGrid.AppendProperty(subcategoryEnum, 2, "Top", Me, "Top", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        propEnum.Property.Tag = MathResourceStudio7.Enumerations.PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "Sets border visibility for the top side of the element."

        'bottom
        propEnum = propGrid.AppendProperty(subcategoryEnum, 2, "Bottom", Me, "Bottom", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        propEnum.Property.Tag = MathResourceStudio7.Enumerations.PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "Sets border visibility for the bottom side of the element."

        'color
        propEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Color", Me, "MyColor", "")
        propEnum.Property.Tag = MathResourceStudio7.Enumerations.PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "The color used to display the border. Press the ellipsis button to display the color selection dialog."

        'width
        propEnum = propGrid.AppendProperty(subcategoryEnum, 4, "Width", Me, "LineWidth", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        propEnum.Property.Tag = MathResourceStudio7.Enumerations.PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "Determines the width of the border line. Valid values: 0 to 10."

        'rounded
        propEnum = propGrid.AppendProperty(subcategoryEnum, 2, "Rounded", Me, "Rounded", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        propEnum.Property.Tag = MathResourceStudio7.Enumerations.PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "Determines whether the corners of the border are rounded."

    End Sub

    ''' <summary>
    ''' Writes this object under the element name "Border". Unlike PrintSettings, it ignores the
    ''' helper's return value and returns the writer it was given, or Nothing when given Nothing.
    ''' </summary>
    Public Function WriteProperties(ByVal writer As XmlWriter) As XmlWriter


        If Not writer Is Nothing Then
            XmlUtilities.WriteProperties(writer, Me, "Border")
        End If

        Return writer

    End Function

    Public Sub ReadProperties(ByVal iterator As XPathNodeIterator)

        If Not iterator Is Nothing Then
            ' Reads with the element name "Border" and the extra name "BorderProperties". These
            ' strings must match what WriteProperties writes, or saved borders will not load.
            XmlUtilities.ReadProperties(iterator, Me, "Border", "BorderProperties")
        End If

    End Sub
    ''' <summary>
    ''' MemberwiseClone copies every field. All fields are Boolean, Integer or the Color structure,
    ''' so the copy shares no state with the original and can be edited alone.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone()

    End Function

End Class
''' <summary>
''' Same members, defaults, linked All and side setters, grid rows and XML names as
''' BorderProperties. Because it writes "Border" and reads "Border" with "BorderProperties", XML
''' saved by either class loads into the other.
''' </summary>
Public Class BorderProperties2
    Implements ICloneable
    ''' <summary>
    ''' Same meaning and linkage as in BorderProperties. _all drops to False whenever a side is
    ''' cleared.
    ''' </summary>
    Private _all As Boolean
    Private _left As Boolean
    Private _right As Boolean
    Private _top As Boolean
    Private _bottom As Boolean
    Private _myColor As Color = Color.Black
    Private _lineWidth As Integer = 1
    Private _rounded As Boolean

    Public Sub New()
    End Sub

    <Browsable(True), _
        PropertyValueDisplayedAs(New String() {"", ""})> _
    Public Property All() As Boolean
        Get
            Return _all
        End Get
        Set(ByVal Value As Boolean)
            ' Same cascade as in BorderProperties. All writes its value to all four sides.
            _all = Value
            _left = Value
            _right = Value
            _top = Value
            _bottom = Value
        End Set
    End Property
    <Browsable(True), _
        PropertyValueDisplayedAs(New String() {"", ""})> _
    Public Property Left() As Boolean
        Get
            Return _left
        End Get
        Set(ByVal Value As Boolean)
            _left = Value
            ' Clearing a side clears All, but setting a side to True never turns All back on.
            If Value = False Then _all = False
        End Set
    End Property
    <Browsable(True), _
        PropertyValueDisplayedAs(New String() {"", ""})> _
    Public Property Right() As Boolean
        Get
            Return _right
        End Get
        Set(ByVal Value As Boolean)
            _right = Value
            If Value = False Then _all = False
        End Set
    End Property
    <Browsable(True), _
        PropertyValueDisplayedAs(New String() {"", ""})> _
    Public Property Top() As Boolean
        Get
            Return _top
        End Get
        Set(ByVal Value As Boolean)
            _top = Value
            If Value = False Then _all = False
        End Set
    End Property
    <Browsable(True), _
        PropertyValueDisplayedAs(New String() {"", ""})> _
    Public Property Bottom() As Boolean
        Get
            Return _bottom
        End Get
        Set(ByVal Value As Boolean)
            _bottom = Value
            If Value = False Then _all = False
        End Set
    End Property
    <Browsable(True), _
        Editor(GetType(Properties.Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor)), _
        ForceEditor()> _
    Public Property MyColor() As Color
        Get
            Return _myColor
        End Get
        Set(ByVal Value As Color)
            _myColor = Value
        End Set
    End Property
    ''' <summary>
    ''' The 0 to 10 bound exists only in the attribute, and the setter stores any value.
    ''' </summary>
    <Browsable(True), _
        PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 10)> _
    Public Property LineWidth() As Integer
        Get
            Return _lineWidth
        End Get
        Set(ByVal Value As Integer)
            _lineWidth = Value
        End Set
    End Property
    <Browsable(True), _
        PropertyValueDisplayedAs(New String() {"", ""})> _
    Public Property Rounded() As Boolean
        Get
            Return _rounded
        End Get
        Set(ByVal Value As Boolean)
            _rounded = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds the same subcategory and rows as BorderProperties.GetProperties. A change to one of
    ''' these methods has to be repeated in the other to keep the grids alike.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, ByVal subcategoryName As String)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim subcategoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim propEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        'border sub-category
        subcategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        'All
        propEnum = propGrid.AppendProperty(subcategoryEnum, 2, "All", Me, "All", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        ' Tagged Refresh like every row here, so the linked All and side values are redrawn after
        ' an edit.
        propEnum.Property.Tag = MathResourceStudio7.Enumerations.PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "Sets border visibility for all sides of the element."

        'Left
        propEnum = propGrid.AppendProperty(subcategoryEnum, 2, "Left", Me, "Left", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        propEnum.Property.Tag = MathResourceStudio7.Enumerations.PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "Sets border visibility for the left side of the element."

        'right
        propEnum = propGrid.AppendProperty(subcategoryEnum, 2, "Right", Me, "Right", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        propEnum.Property.Tag = MathResourceStudio7.Enumerations.PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "Sets border visibility for the right side of the element."

        'Top
        propEnum = propGrid.AppendProperty(subcategoryEnum, 2, "Top", Me, "Top", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        propEnum.Property.Tag = MathResourceStudio7.Enumerations.PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "Sets border visibility for the top side of the element."

        'bottom
        propEnum = propGrid.AppendProperty(subcategoryEnum, 2, "Bottom", Me, "Bottom", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        propEnum.Property.Tag = MathResourceStudio7.Enumerations.PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "Sets border visibility for the bottom side of the element."

        'color
        propEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Color", Me, "MyColor", "")
        propEnum.Property.Tag = MathResourceStudio7.Enumerations.PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "The color used to display the border. Press the ellipsis button to display the color selection dialog."

        'width
        propEnum = propGrid.AppendProperty(subcategoryEnum, 4, "Width", Me, "LineWidth", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        propEnum.Property.Tag = MathResourceStudio7.Enumerations.PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "Determines the width of the border line. Valid values: 0 to 10."

        'rounded
        propEnum = propGrid.AppendProperty(subcategoryEnum, 2, "Rounded", Me, "Rounded", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        propEnum.Property.Tag = MathResourceStudio7.Enumerations.PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "Determines whether the corners of the border are rounded."

    End Sub

    ''' <summary>
    ''' Writes under "Border", the same element name as BorderProperties, and returns the writer it
    ''' was passed.
    ''' </summary>
    Public Function WriteProperties(ByVal writer As XmlWriter) As XmlWriter


        If Not writer Is Nothing Then
            XmlUtilities.WriteProperties(writer, Me, "Border")
        End If

        Return writer

    End Function

    Public Sub ReadProperties(ByVal iterator As XPathNodeIterator)

        If Not iterator Is Nothing Then
            ' Uses the same names as BorderProperties.ReadProperties, "Border" and
            ' "BorderProperties".
            XmlUtilities.ReadProperties(iterator, Me, "Border", "BorderProperties")
        End If

    End Sub
    ''' <summary>
    ''' All fields are value types, so MemberwiseClone gives a fully separate copy.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone()

    End Function

End Class

''' <summary>
''' Inner padding for the four sides of an element. Each side is an Integer shown in the grid with
''' an up-down editor and saved under the element name "Padding".
''' </summary>
Public Class PaddingProperties
    Implements ICloneable

    ''' <summary>
    ''' Each side starts at 5.
    ''' </summary>
    Private _left As Integer = 5 '(1/20 inch, .05, 05.)
    Private _right As Integer = 5 '(1/20 inch, .05, 05.)
    Private _top As Integer = 5 '(1/20 inch, .05, 05.)
    Private _bottom As Integer = 5 '(1/20 inch, .05, 05.)

    Public Sub New()
    End Sub
    ''' <summary>
    ''' The 0 to 100 range is declared for the grid's MinMax validator only. The setter stores any
    ''' Integer, including negative ones, when called from code.
    ''' </summary>
    <Browsable(True), _
     PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 100)> _
    Public Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal Value As Integer)
            _left = Value
        End Set
    End Property
    <Browsable(True), _
     PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 100)> _
    Public Property Right() As Integer
        Get
            Return _right
        End Get
        Set(ByVal Value As Integer)
            _right = Value
        End Set
    End Property
    <Browsable(True), _
     PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 100)> _
    Public Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal Value As Integer)
            _top = Value
        End Set
    End Property
    <Browsable(True), _
     PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 100)> _
    Public Property Bottom() As Integer
        Get
            Return _bottom
        End Get
        Set(ByVal Value As Integer)
            _bottom = Value
        End Set
    End Property

    ''' <summary>
    ''' Adds a subcategory named subcategoryName under categoryEnum, with rows for Left, Right, Top
    ''' and Bottom. Each row is bound to the same-named property of Me and uses the "editupdown"
    ''' feel.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, ByVal subcategoryName As String)
        ' Only propGrid is checked. The other arguments are passed on to the grid as they are.
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim subcategoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim propEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        'padding sub-category
        subcategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        'Left
        propEnum = propGrid.AppendProperty(subcategoryEnum, 5, "Left", Me, "Left", "")
        ' The up-down feel lets the user step the value, and the declared validator keeps grid
        ' edits between 0 and 100.
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        ' Tagged Refresh like the border rows, so the grid redraws after an edit.
        propEnum.Property.Tag = MathResourceStudio7.Enumerations.PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "Sets the amount of padding inside the left border in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 0 to 100."

        'right
        propEnum = propGrid.AppendProperty(subcategoryEnum, 5, "Right", Me, "Right", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        propEnum.Property.Tag = MathResourceStudio7.Enumerations.PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "Sets the amount of padding inside the right border in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 0 to 100."

        'Top
        propEnum = propGrid.AppendProperty(subcategoryEnum, 5, "Top", Me, "Top", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        propEnum.Property.Tag = MathResourceStudio7.Enumerations.PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "Sets the amount of padding inside the top border in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 0 to 100."

        'bottom
        propEnum = propGrid.AppendProperty(subcategoryEnum, 5, "Bottom", Me, "Bottom", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        propEnum.Property.Tag = MathResourceStudio7.Enumerations.PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "Sets the amount of padding inside the bottom border in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 0 to 100."

    End Sub

    ''' <summary>
    ''' Writes this object under "Padding" and returns the writer it was given, or Nothing when
    ''' given Nothing.
    ''' </summary>
    Public Function WriteProperties(ByVal writer As XmlWriter) As XmlWriter


        If Not writer Is Nothing Then
            XmlUtilities.WriteProperties(writer, Me, "Padding")
        End If

        Return writer

    End Function

    Public Sub ReadProperties(ByVal iterator As XPathNodeIterator)

        If Not iterator Is Nothing Then
            ' "Padding" and "PaddingProperties" must match what WriteProperties writes for saved
            ' padding to load.
            XmlUtilities.ReadProperties(iterator, Me, "Padding", "PaddingProperties")
        End If

    End Sub
    ''' <summary>
    ''' All four fields are Integers, so the memberwise copy is independent of the original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone()

    End Function

End Class
''' <summary>
''' Same members, defaults, validators, grid rows and XML names as PaddingProperties. Padding saved
''' by either class loads into the other.
''' </summary>
Public Class PaddingProperties2
    Implements ICloneable

    ''' <summary>
    ''' Each side starts at 5, the same as in PaddingProperties.
    ''' </summary>
    Private _left As Integer = 5 '(1/20 inch, .05, 05.)
    Private _right As Integer = 5 '(1/20 inch, .05, 05.)
    Private _top As Integer = 5 '(1/20 inch, .05, 05.)
    Private _bottom As Integer = 5 '(1/20 inch, .05, 05.)

    Public Sub New()
    End Sub
    ''' <summary>
    ''' As in PaddingProperties, the range is declared for the grid validator only, and the setter
    ''' does not check it.
    ''' </summary>
    <Browsable(True), _
     PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 100)> _
    Public Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal Value As Integer)
            _left = Value
        End Set
    End Property
    <Browsable(True), _
     PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 100)> _
    Public Property Right() As Integer
        Get
            Return _right
        End Get
        Set(ByVal Value As Integer)
            _right = Value
        End Set
    End Property
    <Browsable(True), _
     PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 100)> _
    Public Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal Value As Integer)
            _top = Value
        End Set
    End Property
    <Browsable(True), _
     PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 100)> _
    Public Property Bottom() As Integer
        Get
            Return _bottom
        End Get
        Set(ByVal Value As Integer)
            _bottom = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds the same four up-down rows as PaddingProperties.GetProperties. Keep the two methods
    ''' in step when changing either one.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, ByVal subcategoryName As String)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim subcategoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim propEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        'padding sub-category
        subcategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        'Left
        propEnum = propGrid.AppendProperty(subcategoryEnum, 5, "Left", Me, "Left", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        propEnum.Property.Tag = MathResourceStudio7.Enumerations.PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "Sets the amount of padding inside the left border in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 0 to 100."

        'right
        propEnum = propGrid.AppendProperty(subcategoryEnum, 5, "Right", Me, "Right", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        propEnum.Property.Tag = MathResourceStudio7.Enumerations.PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "Sets the amount of padding inside the right border in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 0 to 100."

        'Top
        propEnum = propGrid.AppendProperty(subcategoryEnum, 5, "Top", Me, "Top", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        propEnum.Property.Tag = MathResourceStudio7.Enumerations.PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "Sets the amount of padding inside the top border in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 0 to 100."

        'bottom
        propEnum = propGrid.AppendProperty(subcategoryEnum, 5, "Bottom", Me, "Bottom", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        propEnum.Property.Tag = MathResourceStudio7.Enumerations.PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "Sets the amount of padding inside the bottom border in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 0 to 100."

    End Sub

    ''' <summary>
    ''' Writes under "Padding", the same element name as PaddingProperties.
    ''' </summary>
    Public Function WriteProperties(ByVal writer As XmlWriter) As XmlWriter


        If Not writer Is Nothing Then
            XmlUtilities.WriteProperties(writer, Me, "Padding")
        End If

        Return writer

    End Function

    Public Sub ReadProperties(ByVal iterator As XPathNodeIterator)

        If Not iterator Is Nothing Then
            ' Reads with the same pair of names as PaddingProperties.ReadProperties.
            XmlUtilities.ReadProperties(iterator, Me, "Padding", "PaddingProperties")
        End If

    End Sub
    ''' <summary>
    ''' MemberwiseClone copies the four Integer fields, so editing the copy never changes the
    ''' original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone()

    End Function

End Class
End Namespace
