' Holds a document footer's settings: visibility, starting page, page count start and padding,
' plus three owned child objects for the text fields, the separator line and the picture.
' GetProperties shows these settings in a property grid by binding each row to a property name on
' this object or on a child. WriteProperties and ReadProperties round-trip the settings as XML,
' pairing the "Footer" element with the "Footer.Fields", "Footer.Line" and "Footer.Picture"
' section names. This object owns its children: Dispose disposes them and Clone replaces them with
' copies, so they must refer to live objects when either runs.
Imports System.ComponentModel
Imports System.Drawing
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.Enumerations

''' <summary>
''' Contains the document footer properties including text, picture, and line.
''' </summary>
Public Class FooterProperties
    Implements IDisposable, ICloneable

    ''' <summary>
    ''' These three flags get no grid row in GetProperties and keep the Boolean default of False,
    ''' because the constructor does not set them.
    ''' </summary>
    Private _hasFileTag As Boolean
    Private _hasVersionTag As Boolean
    Private _hasSerialNumberTag As Boolean
    Private _visible As Boolean
    Private _startPage As Integer
    Private _countFromPage As Integer
    Private _padding As Integer
    ''' <summary>
    ''' The three child objects are created in the constructor and owned by this instance;
    ''' GetProperties, WriteProperties, ReadProperties, Dispose and Clone all act on them.
    ''' </summary>
    Private _fields As FieldProperties
    Private _line As LineProperties
    Private _picture As PictureProperties

    Public Property HasFileTag() As Boolean
        Get
            Return _hasFileTag
        End Get
        Set(ByVal value As Boolean)
            _hasFileTag = value
        End Set
    End Property

    Public Property HasVersionTag() As Boolean
        Get
            Return _hasVersionTag
        End Get
        Set(ByVal value As Boolean)
            _hasVersionTag = value
        End Set
    End Property

    Public Property HasSerialNumberTag() As Boolean
        Get
            Return _hasSerialNumberTag
        End Get
        Set(ByVal value As Boolean)
            _hasSerialNumberTag = value
        End Set
    End Property

    ''' <summary>
    ''' Determines whether the footer is visible.
    ''' </summary>
    <Browsable(True)> _
    <PropertyValueDisplayedAs("", "")> _
    Public Property Visible() As Boolean
        Get
            Return _visible
        End Get
        Set(ByVal value As Boolean)
            _visible = value
        End Set
    End Property
    ''' <summary>
    ''' Sets the starting page for the footer. Range 1 to 2.
    ''' </summary>
    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 2)> _
    Public Property StartPage() As Integer
        Get
            Return _startPage
        End Get
        Set(ByVal value As Integer)
            ' The 1 to 2 range is enforced only by the PropertyValidatorMinMax attribute when the
            ' value is edited in the grid; code that assigns this property directly can store any
            ' Integer.
            _startPage = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the page number to start the page count from. Useful when combining documents into a single package.
    ''' </summary>
    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 2000)> _
    Public Property CountFromPage() As Integer
        Get
            Return _countFromPage
        End Get
        Set(ByVal value As Integer)
            ' As with StartPage, the 1 to 2000 range comes only from the grid validator attribute,
            ' and the setter itself accepts any value.
            _countFromPage = value
        End Set
    End Property

    ''' <summary> 
    ''' Sets the padding between the footer and the document items in hundredths of an inch. Range 0 to 100.
    ''' </summary>
    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 100)> _
    Public Property Padding() As Integer
        Get
            Return _padding
        End Get
        Set(ByVal value As Integer)
            _padding = value
        End Set
    End Property

    Public Property Fields() As FieldProperties
        Get
            Return _fields
        End Get
        Set(ByVal value As FieldProperties)
            ' The setter accepts Nothing, but GetProperties, WriteProperties, ReadProperties and
            ' Clone all call into this object, so it must not be Nothing when they run; only
            ' Dispose checks for it.
            _fields = value
        End Set
    End Property

    Public Property Line() As LineProperties
        Get
            Return _line
        End Get
        Set(ByVal value As LineProperties)
            _line = value
        End Set
    End Property

    Public Property Picture() As PictureProperties
        Get
            Return _picture
        End Get
        Set(ByVal value As PictureProperties)
            _picture = value
        End Set
    End Property

    ''' <summary>
    ''' Adds footer object properties to the property grid.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim childEnumerator As PropertyEnumerator = Nothing
        Dim enumerator As PropertyEnumerator = Nothing
        Dim enumerator2 As PropertyEnumerator = Nothing
        ' Rows appear in the grid in the order they are appended, so General comes first, then the
        ' rows Fields adds, then Line and Picture.
        enumerator2 = propGrid.AppendRootCategory(1, "General")
        enumerator2.Property.Tag = PropertyTagEnumeration.Category
        ' Each row binds to a target object and a property name passed as a string, so renaming
        ' Visible, StartPage, CountFromPage or Padding without updating these strings breaks the
        ' binding; the Line and Picture rows bind to the child objects the same way.
        childEnumerator = propGrid.AppendProperty(enumerator2, 2, "Visible", Me, "Visible", String.Empty)
        childEnumerator.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        childEnumerator.Property.Value.Look = New PropertyCheckboxLook
        ' Every value row in this method gets the Refresh tag, and every category gets the
        ' Category tag.
        childEnumerator.Property.Tag = PropertyTagEnumeration.Refresh
        childEnumerator.Property.Comment = "Determines whether the footer is visible."
        childEnumerator = propGrid.AppendProperty(enumerator2, 4, "Starting Page", Me, "StartPage", String.Empty)
        childEnumerator.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        childEnumerator.Property.Tag = PropertyTagEnumeration.Refresh
        childEnumerator.Property.Comment = "Sets the starting page for the footer. Range 1 to 2."
        childEnumerator = propGrid.AppendProperty(enumerator2, 4, "Page Count From", Me, "CountFromPage", String.Empty)
        childEnumerator.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        childEnumerator.Property.Tag = PropertyTagEnumeration.Refresh
        childEnumerator.Property.Comment = "Sets the page number to start the page count from. Useful when combining documents into a single package."
        childEnumerator = propGrid.AppendProperty(enumerator2, 4, "Padding", Me, "Padding", String.Empty)
        childEnumerator.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        childEnumerator.Property.Tag = PropertyTagEnumeration.Refresh
        childEnumerator.Property.Comment = "Sets the padding between the footer and the document items in hundredths of an inch. Range 0 to 100."
        ' Fields appends its own rows at this point, between the General and Line categories; it
        ' receives the grid itself rather than a parent category.
        Me.Fields.GetProperties(propGrid)
        enumerator = propGrid.AppendRootCategory(1, "Line")
        enumerator.Property.Tag = PropertyTagEnumeration.Category
        childEnumerator = propGrid.AppendProperty(enumerator, 2, "Visible", Me.Line, "Visible", String.Empty)
        childEnumerator.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        childEnumerator.Property.Value.Look = New PropertyCheckboxLook
        childEnumerator.Property.Tag = PropertyTagEnumeration.Refresh
        childEnumerator.Property.Comment = "Determines whether a line is visible above the footer."
        ' Unlike its neighbours, this row is given no Feel, so the grid's own choice for the
        ' LineColor value applies.
        childEnumerator = propGrid.AppendProperty(enumerator, 1, "Color", Me.Line, "LineColor", String.Empty)
        childEnumerator.Property.Tag = PropertyTagEnumeration.Refresh
        childEnumerator.Property.Comment = "Specifies the color used to display the line. Press the ellipsis button to display the color selection dialog."
        childEnumerator = propGrid.AppendProperty(enumerator, 4, "Width", Me.Line, "LineWidth", String.Empty)
        childEnumerator.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        childEnumerator.Property.Tag = PropertyTagEnumeration.Refresh
        childEnumerator.Property.Comment = "Sets the width of the line in 100ths of an inch. Valid range is 1 to 10."
        childEnumerator = propGrid.AppendProperty(enumerator, 4, "Padding", Me.Line, "LinePadding", String.Empty)
        childEnumerator.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        childEnumerator.Property.Tag = PropertyTagEnumeration.Refresh
        childEnumerator.Property.Comment = "Sets padding between the line and the rest of the footer in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 1 to 50."
        enumerator = propGrid.AppendRootCategory(1, "Picture")
        enumerator.Property.Tag = PropertyTagEnumeration.Category
        childEnumerator = propGrid.AppendProperty(enumerator, 2, "Visible", Me.Picture, "PictureVisible", String.Empty)
        childEnumerator.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        childEnumerator.Property.Value.Look = New PropertyCheckboxLook
        childEnumerator.Property.Tag = PropertyTagEnumeration.Refresh
        childEnumerator.Property.Comment = "Determines whether the picture is displayed in the footer."
        ' This is the only row whose id comes from PropertyIdEnumeration rather than a literal
        ' number, and it uses the editbutton feel to provide the ellipsis button mentioned in its
        ' comment.
        childEnumerator = propGrid.AppendProperty(enumerator, PropertyIdEnumeration.ButtonEditElement1, "Picture", Me.Picture, "ImageFileName", String.Empty)
        childEnumerator.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        childEnumerator.Property.Tag = PropertyTagEnumeration.Refresh
        childEnumerator.Property.Comment = "To select or modify a picture, click the ellipsis button to display the Picture Editor."
        childEnumerator = propGrid.AppendProperty(enumerator, 1, "Alignment", Me.Picture, "PictureAlign", String.Empty)
        childEnumerator.Property.Feel = propGrid.GetRegisteredFeel("list")
        childEnumerator.Property.Comment = "Specifies the alignment of the picture in the footer."
        childEnumerator.Property.Tag = PropertyTagEnumeration.Refresh
        ' The row labelled Size Adjustment is bound to FrameHeight on the picture object.
        childEnumerator = propGrid.AppendProperty(enumerator, 4, "Size Adjustment", Me.Picture, "FrameHeight", String.Empty)
        childEnumerator.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        childEnumerator.Property.Tag = PropertyTagEnumeration.Refresh
        childEnumerator.Property.Comment = "Adjusts the height of the picture in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). The picture width is automatically adjusted to maintain the image's aspect ratio. This setting is only an adjustment and does not change the actual size of the image. Valid range is 10 to 800."
    End Sub

    Public Sub New()
        _visible = True
        _startPage = 1
        _countFromPage = 1
        ' Padding is in hundredths of an inch, so this default of 5 means 0.05 inch.
        _padding = 5
        _fields = New FieldProperties
        _line = New LineProperties
        _picture = New PictureProperties
        ' The children must already exist before Field3 can be assigned, which is why this
        ' assignment comes last.
        Fields.Field3 = "<D>"
    End Sub

    ''' <summary>
    ''' Returns the writer it was given; when that writer is Nothing, nothing is written and Nothing
    ''' is returned.
    ''' </summary>
    Public Function WriteProperties(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter

        If Not writer Is Nothing Then
            ' Only this object's own properties are written inside the Footer element, and that
            ' element is closed before the children write their output, so the Fields, Line and
            ' Picture data follows the closing tag under its "Footer." section name.
            writer.WriteStartElement("Footer", "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, String.Empty)
            writer.WriteEndElement()
            writer = Fields.WriteProperties(writer, "Footer.Fields")
            writer = Line.WriteProperties(writer, "Footer.Line")
            writer = Picture.WriteProperties(writer, "Footer.Picture")
        End If

        Return writer

    End Function

    ''' <summary>
    ''' Each reader gets its own Clone of the iterator, so every lookup starts from the caller's
    ''' position rather than where the previous reader stopped. The section names here must match
    ''' those used in WriteProperties. The function always returns True, so failures inside the
    ''' readers are not reported through the result.
    ''' </summary>
    Friend Function ReadProperties(ByVal myIterator As System.Xml.XPath.XPathNodeIterator) As Boolean

        Call XmlUtilities.ReadProperties(myIterator.Clone, Me, "Footer", False)
        Call Fields.ReadProperties(myIterator.Clone, "Footer.Fields")
        Call Line.ReadProperties(myIterator.Clone, "Footer.Line")
        Call Picture.ReadProperties(myIterator.Clone, "Footer.Picture")
        Return True

    End Function

#Region " IDisposable Support "
    Private disposedValue As Boolean ' To detect redundant calls
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' The children are disposed only on the first call and only when it comes through
        ' Dispose(); because disposedValue is set afterwards in every case, later calls do
        ' nothing.
        If Not Me.disposedValue Then
            If disposing Then
                If Not _fields Is Nothing Then Call _fields.Dispose()
                If Not _line Is Nothing Then Call _line.Dispose()
                If Not _picture Is Nothing Then Call _picture.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' Tells the garbage collector that finalization is no longer needed for this object.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region " ICloneable Support "
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim objClone As FooterProperties

        ' MemberwiseClone copies the value fields and the child references. The next three lines
        ' replace those references with the results of each child's own Clone, so each child must
        ' be non-Nothing when this runs.
        objClone = DirectCast(MemberwiseClone(), FooterProperties)
        objClone.Fields = CType(Fields.Clone, FieldProperties)
        objClone.Line = CType(Line.Clone, LineProperties)
        objClone.Picture = CType(Picture.Clone, PictureProperties)

        Return objClone
    End Function
#End Region

End Class
