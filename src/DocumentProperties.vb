' Holds a document's page-layout settings: the root document object, the page header with its rule
' line and picture, and numbering. These settings move between three places: in-memory objects, a
' property grid where the user edits them, and XML. Each class's WriteProperties and
' ReadProperties pass an XmlWriter or XPathNodeIterator through its child objects. Each level uses
' a name prefix such as "Header.Line", and reading must use the same prefix that writing used.
' GetProperties methods add grid rows that bind to a target object by property-name string, so an
' edit in the grid sets that property directly. Clone methods replace nested objects and images
' with copies, so a clone can be edited or disposed without touching the original.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports System.Xml
Imports System.Xml.XPath

''' <summary>
''' Page-header settings that own one FieldProperties, one LineProperties and one PictureProperties;
''' the constructor creates them, Dispose releases them and Clone copies them.
''' </summary>
Public Class HeaderProperties
    Implements IDisposable, ICloneable

    ''' <summary>
    ''' HasFileTag, HasVersionTag and HasSerialNumberTag are not set anywhere in this class, so they
    ''' start False, and GetProperties adds no grid rows for them.
    ''' </summary>
    Public Property HasFileTag As Boolean

    Public Property HasVersionTag As Boolean

    Public Property HasSerialNumberTag As Boolean

    ' Visibility
    <Browsable(True), PropertyValueDisplayedAs(New String() {"", ""})>
    Public Property Visible As Boolean

    ' Start page
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {1, 2})>
    Public Property StartPage As Integer

    ' Page count from
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {1, 2000})>
    Public Property CountFromPage As Integer

    ' Padding to bottom of header
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {0, 100})>
    Public Property Padding As Integer

    ' Collection of fields
    Public Property Fields As FieldProperties

    ' Line properties
    Public Property Line As LineProperties

    ' Picture properties
    Public Property Picture As PictureProperties

    ''' <summary>
    ''' StartPage 2 sits inside its validator range of 1 to 2, and LinePadding-style limits
    ''' elsewhere also hold for every default; each new header gets its own nested objects, so no
    ''' two headers share them.
    ''' </summary>
    Public Sub New()

        ' Set defaults
        Visible = True
        StartPage = 2
        CountFromPage = 1
        Padding = 5
        Fields = New FieldProperties
        Line = New LineProperties
        Picture = New PictureProperties
    End Sub

    ''' <summary>
    ''' Adds the header's rows to the grid. Each AppendProperty call passes a target object plus a
    ''' property name as a string, so renaming a property without changing the matching string
    ''' breaks that row's binding.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid)

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim myENumerator As PropertyEnumerator = Nothing
        Dim myENumerator2 As PropertyEnumerator = Nothing
        Dim myENumerator3 As PropertyEnumerator = Nothing

        ' The General category enumerator is the parent for the next four rows; category nodes
        ' carry PropertyTagEnumeration.Category while editable rows carry
        ' PropertyTagEnumeration.Refresh.
        myENumerator2 = propGrid.AppendRootCategory(1, "General")
        myENumerator2.Property.Tag = PropertyTagEnumeration.Category

        ' Visibility
        myENumerator = propGrid.AppendProperty(myENumerator2, 2, "Visible", Me, "Visible", "")
        ' The checkbox feel handles editing and the checkbox look handles display; both are set
        ' for every Boolean row in this file.
        myENumerator.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        myENumerator.Property.Value.Look = New PropertyCheckboxLook
        myENumerator.Property.Tag = PropertyTagEnumeration.Refresh
        myENumerator.Property.Comment = "Determines whether the header is visible."

        ' Starting page
        myENumerator = propGrid.AppendProperty(myENumerator2, 4, "Starting Page", Me, "StartPage", "")
        myENumerator.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        myENumerator.Property.Tag = PropertyTagEnumeration.Refresh
        myENumerator.Property.Comment = "Sets the starting page for the header. Range 1 to 2."

        ' Page count from
        myENumerator = propGrid.AppendProperty(myENumerator2, 4, "Page Count From", Me, "CountFromPage", "")
        myENumerator.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        myENumerator.Property.Tag = PropertyTagEnumeration.Refresh
        myENumerator.Property.Comment = "Sets the page number to start the page count from. Useful when combining documents into a single package."

        ' Padding
        myENumerator = propGrid.AppendProperty(myENumerator2, 4, "Padding", Me, "Padding", "")
        myENumerator.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        myENumerator.Property.Tag = PropertyTagEnumeration.Refresh
        myENumerator.Property.Comment = "Sets the padding between the header and the document items in hundredths of an inch. Range 0 to 100."

        ' The order of calls sets the order in the grid, so the field rows appear between the
        ' General category and the Line category.
        Fields.GetProperties(propGrid)

        ' Line Properties
        myENumerator = propGrid.AppendRootCategory(1, "Line")
        myENumerator.Property.Tag = PropertyTagEnumeration.Category

        ' Line visibility
        myENumerator3 = propGrid.AppendProperty(myENumerator, 2, "Visible", Line, "Visible", "")
        myENumerator3.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        myENumerator3.Property.Value.Look = New PropertyCheckboxLook
        myENumerator3.Property.Tag = PropertyTagEnumeration.Refresh
        myENumerator3.Property.Comment = "Determines whether a line is visible below the header."

        ' Line color
        myENumerator3 = propGrid.AppendProperty(myENumerator, 1, "Color", Line, "LineColor", "")
        myENumerator3.Property.Tag = PropertyTagEnumeration.Refresh
        myENumerator3.Property.Comment = "Specifies the color used to display the line. Press the ellipsis button to display the color selection dialog."

        ' Line width
        myENumerator3 = propGrid.AppendProperty(myENumerator, 4, "Width", Line, "LineWidth", "")
        myENumerator3.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        myENumerator3.Property.Tag = PropertyTagEnumeration.Refresh
        myENumerator3.Property.Comment = "Sets the width of the line in 100ths of an inch. Valid range is 1 to 10."

        ' Line padding
        myENumerator3 = propGrid.AppendProperty(myENumerator, 4, "Padding", Line, "LinePadding", "")
        myENumerator3.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        myENumerator3.Property.Tag = PropertyTagEnumeration.Refresh
        myENumerator3.Property.Comment = "Sets padding between the line and the rest of the header in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 1 to 50."

        ' Picture properties
        myENumerator = propGrid.AppendRootCategory(1, "Picture")
        myENumerator.Property.Tag = PropertyTagEnumeration.Category

        ' Picture visibility
        myENumerator3 = propGrid.AppendProperty(myENumerator, 2, "Visible", Picture, "PictureVisible", "")
        myENumerator3.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        myENumerator3.Property.Value.Look = New PropertyCheckboxLook
        myENumerator3.Property.Tag = PropertyTagEnumeration.Refresh
        myENumerator3.Property.Comment = "Determines whether the picture is displayed in the header."

        ' Picture filename
        myENumerator3 = propGrid.AppendProperty(myENumerator, PropertyIdEnumeration.ButtonEditElement1, "Picture", Picture, "ImageFileName", "")
        myENumerator3.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        myENumerator3.Property.Tag = PropertyTagEnumeration.Refresh
        myENumerator3.Property.Comment = "To select or modify a picture, click the ellipsis button to display the Picture Editor."

        ' Picture alignment
        myENumerator3 = propGrid.AppendProperty(myENumerator, 1, "Alignment", Picture, "PictureAlign", "")
        myENumerator3.Property.Feel = propGrid.GetRegisteredFeel("list")
        myENumerator3.Property.Comment = "Specifies the alignment of the picture in the header."
        myENumerator3.Property.Tag = PropertyTagEnumeration.Refresh

        ' Picture height adjustment
        myENumerator3 = propGrid.AppendProperty(myENumerator, 4, "Size Adjustment", Picture, "FrameHeight", "")
        myENumerator3.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        myENumerator3.Property.Tag = PropertyTagEnumeration.Refresh
        myENumerator3.Property.Comment = "Adjusts the height of the picture in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). The picture width is automatically adjusted to maintain the image's aspect ratio. This setting is only an adjustment and does not change the actual size of the image. Valid range is 10 to 800."

    End Sub

    ''' <summary>
    ''' Writes a Header element that holds only this object's own properties and closes it. Fields,
    ''' Line and Picture are then written after it, each under its own "Header.*" prefix. A Nothing
    ''' writer writes nothing and is returned as Nothing.
    ''' </summary>
    Public Function WriteProperties(ByVal writer As XmlWriter) As XmlWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("Header", "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, String.Empty)
            writer.WriteEndElement()

            writer = Fields.WriteProperties(writer, "Header.Fields")
            writer = Line.WriteProperties(writer, "Header.Line")
            writer = Picture.WriteProperties(writer, "Header.Picture")
        End If

        Return writer
    End Function

    ''' <summary>
    ''' Each child reader gets its own Clone of the iterator, so all of them start from the same
    ''' node no matter what the others move. The prefixes must match those used in WriteProperties.
    ''' For example, if "Header.Line" changed on one side only, LineProperties would find no element
    ''' and keep its current values. The result is always True.
    ''' </summary>
    Friend Function ReadProperties(ByVal myIterator As XPathNodeIterator) As Boolean

        ' Properties
        XmlUtilities.ReadProperties(myIterator.Clone, Me, "Header", False)

        ' Fields
        Fields.ReadProperties(myIterator.Clone, "Header.Fields")

        ' Line
        Line.ReadProperties(myIterator.Clone, "Header.Line")

        ' Picture
        Picture.ReadProperties(myIterator.Clone, "Header.Picture")

        Return True
    End Function


#Region "IDisposable Support"
    ''' <summary>
    ''' Set after the first Dispose call so that later calls skip the cleanup.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Nested objects are released only on the first call that has disposing True; the flag is
        ' set on every path, so a call with False also blocks later cleanup.
        If Not Me.disposedValue Then
            If disposing Then
                ' _fields, _line and _picture are the implicit backing fields of the Fields, Line
                ' and Picture auto-properties.
                If _fields IsNot Nothing Then
                    _fields.Dispose()
                End If

                If _line IsNot Nothing Then
                    _line.Dispose()
                End If

                If _picture IsNot Nothing Then
                    _picture.Dispose()
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    Public Function Clone() As Object Implements ICloneable.Clone
        ' MemberwiseClone copies the references and disposedValue. The next three lines give the
        ' clone its own nested objects; without them, disposing the clone would also dispose the
        ' original's picture image.
        Dim myClone As HeaderProperties = CType(Me.MemberwiseClone, HeaderProperties)
        myClone.Fields = CType(Fields.Clone, FieldProperties)
        myClone.Line = CType(Line.Clone, LineProperties)
        myClone.Picture = CType(Picture.Clone, PictureProperties)
        Return myClone
    End Function
End Class

''' <summary>
''' Settings for the line drawn under the header. All four properties are value types, so a
''' memberwise copy is fully independent.
''' </summary>
Public Class LineProperties
    Implements IDisposable, ICloneable

    ' Visibility
    <Browsable(True), PropertyValueDisplayedAs(New String() {"", ""})>
    Public Property Visible As Boolean

    ' Line color
    <Browsable(True), Editor(GetType(Properties.Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor)), ForceEditor>
    Public Property LineColor As Color

    ' Line Width
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {1, 10})>
    Public Property LineWidth As Integer

    ' Line padding
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {1, 50})>
    Public Property LinePadding As Integer

    ''' <summary>
    ''' LineWidth 1 and LinePadding 2 fall inside their validator ranges of 1 to 10 and 1 to 50.
    ''' </summary>
    Public Sub New()
        Visible = True
        LineColor = Color.Black
        LineWidth = 1
        LinePadding = 2
    End Sub

    ''' <summary>
    ''' Builds the same Line category and rows that HeaderProperties.GetProperties adds inline,
    ''' bound to this object.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid)

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim myENumerator As PropertyEnumerator = Nothing
        Dim myENumerator3 As PropertyEnumerator = Nothing

        myENumerator = propGrid.AppendRootCategory(1, "Line")
        myENumerator.Property.Tag = PropertyTagEnumeration.Category

        ' Line visibility
        myENumerator3 = propGrid.AppendProperty(myENumerator, 2, "Visible", Me, "Visible", "")
        myENumerator3.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        myENumerator3.Property.Value.Look = New PropertyCheckboxLook
        myENumerator3.Property.Tag = PropertyTagEnumeration.Refresh
        myENumerator3.Property.Comment = "Determines whether a line is visible below the header."

        ' Line color
        myENumerator3 = propGrid.AppendProperty(myENumerator, 1, "Color", Me, "LineColor", "")
        myENumerator3.Property.Tag = PropertyTagEnumeration.Refresh
        myENumerator3.Property.Comment = "Specifies the color used to display the line. Press the ellipsis button to display the color selection dialog."

        ' Line width
        myENumerator3 = propGrid.AppendProperty(myENumerator, 4, "Width", Me, "LineWidth", "")
        myENumerator3.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        myENumerator3.Property.Tag = PropertyTagEnumeration.Refresh
        myENumerator3.Property.Comment = "Sets the width of the line in 100ths of an inch. Valid range is 1 to 10."

        ' Line padding
        myENumerator3 = propGrid.AppendProperty(myENumerator, 4, "Padding", Me, "LinePadding", "")
        myENumerator3.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        myENumerator3.Property.Tag = PropertyTagEnumeration.Refresh
        myENumerator3.Property.Comment = "Sets padding between the line and the rest of the header in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 1 to 50."
    End Sub

    ''' <summary>
    ''' Delegates to XmlUtilities with the caller's prefix, so the element name that ReadProperties
    ''' looks for comes from that prefix.
    ''' </summary>
    Public Function WriteProperties(ByVal myWriter As XmlWriter, ByVal prefix As String) As XmlWriter
        ' Make sure we have a Xml writer
        If myWriter IsNot Nothing Then
            ' Write the property
            myWriter = XmlUtilities.WriteProperties(myWriter, Me, prefix)
        End If

        Return myWriter
    End Function

    ''' <summary>
    ''' Parses the element by hand instead of using XmlUtilities.ReadProperties. It finds the first
    ''' descendant element named by the prefix (matchSelf is False). For each child element, it
    ''' takes the first attribute as the property name and the third as the value, skipping the
    ''' second. For example, a child whose attributes are LineWidth, anything, 3 sets LineWidth to
    ''' 3.
    ''' </summary>
    Public Function ReadProperties(ByVal myIterator As XPathNodeIterator, ByVal prefix As String) As Boolean
        ' Initialize property strings
        Dim myPropertyName As String = String.Empty
        Dim myValue As String = String.Empty
        Dim myProperties As XPathNodeIterator
        Dim lowerName As String = String.Empty

        ' Read the cell elements
        myProperties = myIterator.Current.SelectDescendants(prefix, "http://www.zallalor.com", False)

        ' Move to the cell
        If Not myProperties.MoveNext() Then Return True

        ' Recurse through the properties
        myProperties = myProperties.Current.SelectChildren(XPathNodeType.Element)

        ' Do we have properties
        If myProperties.Count > 0 Then

            ' Process the cells
            Do While myProperties.MoveNext

                ' Move to the name attribute
                myProperties.Current.MoveToFirstAttribute()

                ' Get the name
                myPropertyName = myProperties.Current.Value

                ' Get the value
                myProperties.Current.MoveToNextAttribute()

                ' Get the value
                myProperties.Current.MoveToNextAttribute()

                ' Save the text
                myValue = myProperties.Current.Value

                ' Check the name
                lowerName = myPropertyName.ToLowerInvariant
                ' Names are compared lower-cased, so case does not matter, and unknown names are
                ' ignored. "mycolor" is read the same as "linecolor". CBool and CInt throw
                ' InvalidCastException on text they cannot convert, and that exception leaves this
                ' method.
                Select Case lowerName
                    Case "visible"
                        Visible = CBool(myValue)
                    Case "linewidth"
                        LineWidth = CInt(myValue)
                    Case "linepadding"
                        LinePadding = CInt(myValue)
                    Case "mycolor", "linecolor"
                        LineColor = XmlUtilities.GetColorFromXmlString(myValue)
                End Select
                ' Move back to the row element
                myProperties.Current.MoveToParent()
            Loop
        End If

        Return True
    End Function


#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' LineProperties owns nothing disposable, so only the flag changes.
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    Public Function Clone() As Object Implements ICloneable.Clone
        ' A shallow copy is enough because Boolean, Color and Integer are all value types.
        Return Me.MemberwiseClone
    End Function

End Class

''' <summary>
''' Header picture settings. This object owns Image: it disposes the old image before replacing it
''' in ReadProperties, and disposes it again in Dispose.
''' </summary>
Public Class PictureProperties
    Implements IDisposable, ICloneable

    ' Visibility
    <Browsable(True), PropertyValueDisplayedAs(New String() {"", ""})>
    Public Property PictureVisible As Boolean

    ' Alignment
    <Browsable(True)>
    Public Property PictureAlign As AlignmentEnumeration = AlignmentEnumeration.Center

    ' Picture
    <Browsable(True)>
    Public Property Image As Image

    ' Picture name
    <Browsable(True)>
    Public Property ImageFileName As String = String.Empty

    ' Picture height adjustments
    <Browsable(True)>
    Public Property FrameHeight As Integer = 48

    Public Sub GetProperties(ByVal propGrid As PropertyGrid)

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim myENumerator As PropertyEnumerator = Nothing
        Dim myENumerator3 As PropertyEnumerator = Nothing

        myENumerator = propGrid.AppendRootCategory(1, "Picture")
        myENumerator.Property.Tag = PropertyTagEnumeration.Category

        ' Picture visibility
        myENumerator3 = propGrid.AppendProperty(myENumerator, 2, "Visible", Me, "PictureVisible", "")
        myENumerator3.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        myENumerator3.Property.Value.Look = New PropertyCheckboxLook
        myENumerator3.Property.Tag = PropertyTagEnumeration.Refresh
        myENumerator3.Property.Comment = "Determines whether the picture is displayed in the header."

        ' Picture filename
        myENumerator3 = propGrid.AppendProperty(myENumerator, PropertyIdEnumeration.ButtonEditElement1, "Picture", Me, "ImageFileName", "")
        myENumerator3.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        myENumerator3.Property.Tag = PropertyTagEnumeration.Refresh
        myENumerator3.Property.Comment = "To select or modify a picture, click the ellipsis button to display the Picture Editor."

        ' Picture alignment
        myENumerator3 = propGrid.AppendProperty(myENumerator, 1, "Alignment", Me, "PictureAlign", "")
        myENumerator3.Property.Feel = propGrid.GetRegisteredFeel("list")
        myENumerator3.Property.Comment = "Specifies the alignment of the picture in the header."
        myENumerator3.Property.Tag = PropertyTagEnumeration.Refresh

        ' Picture height adjustment
        myENumerator3 = propGrid.AppendProperty(myENumerator, 4, "Size Adjustment", Me, "FrameHeight", "")
        myENumerator3.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        myENumerator3.Property.Tag = PropertyTagEnumeration.Refresh
        myENumerator3.Property.Comment = "Adjusts the height of the picture in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). The picture width is automatically adjusted to maintain the image's aspect ratio. This setting is only an adjustment and does not change the actual size of the image. Valid range is 10 to 800."
    End Sub

    ''' <summary>
    ''' Image has no initializer, so it is Nothing here and the default picture is always loaded.
    ''' The object returned by GetClonedImage is the one that Dispose later releases.
    ''' </summary>
    Public Sub New()
        ' Default image
        If Image Is Nothing Then
            Image = ImageUtilities.GetClonedImage(My.Resources.Coloring1)
            ImageFileName = "Default Picture"
        End If
    End Sub

    ' Save the settings
    Public Function WriteProperties(ByVal myWriter As XmlWriter, ByVal prefix As String) As XmlWriter
        ' Make sure we have a Xml writer
        If myWriter IsNot Nothing Then
            ' Write the property
            myWriter = XmlUtilities.WriteProperties(myWriter, Me, prefix)
        End If

        Return myWriter
    End Function

    Public Function ReadProperties(ByVal myIterator As XPathNodeIterator, ByVal prefix As String) As Boolean
        ' Releases the current image now rather than leaving it for finalization once the
        ' reference is overwritten.
        If Image IsNot Nothing Then Image.Dispose()
        ' Before reading, Image becomes a copy of the DefaultPicture resource and PictureVisible
        ' becomes False. Anything the XML does not set keeps these values, while PictureAlign,
        ' ImageFileName and FrameHeight keep whatever they held before.
        Image = ImageUtilities.GetClonedImage(My.Resources.DefaultPicture)
        PictureVisible = False
        ' The iterator is used as given; HeaderProperties passes a clone, so the caller's position
        ' is not affected.
        XmlUtilities.ReadProperties(myIterator, Me, prefix, False)
        Return True
    End Function

    ''' <summary>
    ''' After the memberwise copy, the image is replaced with its own copy, so disposing either
    ''' object leaves the other's image usable. A Nothing image stays Nothing in the clone.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone

        Dim myClone As PictureProperties

        ' Clone the object
        myClone = CType(Me.MemberwiseClone, PictureProperties)

        ' Clone the Image object so the two do not get confused
        If Image IsNot Nothing Then
            myClone.Image = ImageUtilities.GetClonedImage(Image)
        End If

        ' Return the clone
        Return myClone
    End Function


#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only the image needs releasing; the other properties are values or strings.
        If Not Me.disposedValue Then
            If disposing Then
                If Image IsNot Nothing Then Image.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
''' <summary>
''' Root settings object that owns the header, footer, background and numbering objects. It does not
''' implement IDisposable, so it never disposes those nested objects.
''' </summary>
Public Class MyDocumentProperties
    Implements ICloneable

    ' Variables
    <Browsable(True)>
    Public Property SerialNumber As String = String.Empty
    <Browsable(True)>
    Public Property VersionNumber As Integer = 1

    ' Key color
    <Browsable(True)>
    Public Property MyKeyColor As Color = Color.Red

    ''' <summary>
    ''' Property initializers give each instance its own nested objects, so two documents never
    ''' share header, footer, background or numbering settings.
    ''' </summary>
    Public Property Numbering As NumberingProperties = New NumberingProperties

    ' Header properties
    Public Property MyHeaderProperties As HeaderProperties = New HeaderProperties

    ' Footer properties
    Public Property MyFooterProperties As FooterProperties = New FooterProperties

    Public Property MyBackgroundProperties As BackgroundProperties = New BackgroundProperties

    ''' <summary>
    ''' Writes General, then Header, Footer, Background and Numbering, passing the writer returned
    ''' by each step to the next. This method does not check for a Nothing writer itself.
    ''' </summary>
    Public Function WriteProperties(ByVal writer As XmlWriter) As XmlWriter

        ' General properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        ' Header
        writer = Me.MyHeaderProperties.WriteProperties(writer)

        ' Footer
        writer = Me.MyFooterProperties.WriteProperties(writer)

        ' Background
        writer = Me.MyBackgroundProperties.WriteProperties(writer)

        ' Numbering
        writer = Me.Numbering.WriteProperties(writer)

        Return writer
    End Function

    ''' <summary>
    ''' A Nothing iterator reads nothing and leaves every current setting as it is. Otherwise each
    ''' nested object reads its own prefixed section.
    ''' </summary>
    Public Sub ReadProperties(ByVal myIterator As XPathNodeIterator)

        ' Make sure we have a Xpath nodeiterator
        If myIterator IsNot Nothing Then

            ' General properties
            XmlUtilities.ReadProperties(myIterator, Me, "General", False)

            ' Read properties
            Me.MyHeaderProperties.ReadProperties(myIterator)

            ' Read properties
            Me.MyFooterProperties.ReadProperties(myIterator)

            ' Read properties
            Me.MyBackgroundProperties.ReadProperties(myIterator)

            ' Numbering properties
            Numbering.ReadProperties(myIterator)

        End If

    End Sub

    ''' <summary>
    ''' Replaces all four nested objects with their own clones. SerialNumber is an immutable string
    ''' and MyKeyColor is a value, so the memberwise copy already makes them independent.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone

        ' Initialize variables
        Dim myClone As MyDocumentProperties

        ' Perform clone
        myClone = CType(Me.MemberwiseClone(), MyDocumentProperties)

        ' Clone header properties
        myClone.MyHeaderProperties = CType(Me.MyHeaderProperties.Clone, HeaderProperties)

        ' Clone footer properties
        myClone.MyFooterProperties = CType(Me.MyFooterProperties.Clone, FooterProperties)

        ' Clone background properties
        myClone.MyBackgroundProperties = CType(Me.MyBackgroundProperties.Clone, BackgroundProperties)

        ' Clone numbering properties
        myClone.Numbering = CType(Me.Numbering.Clone, NumberingProperties)

        ' Return the clone
        Return myClone
    End Function

End Class
''' <summary>
''' Numbering settings written and read under the "Numbering" prefix through XmlUtilities.
''' </summary>
Public Class NumberingProperties
    Implements ICloneable

    ' System
    <Browsable(True)>
    Public Property NumberingSystem As NumberingSystemEnumeration = NumberingSystemEnumeration.Document

    ' Style
    <Browsable(True)>
    Public Property NumberingStyle As NumberingStyle = NumberingStyle.Period

    ' Direction
    <Browsable(True)>
    Public Property Direction As NumberingDirectionEnumeration = NumberingDirectionEnumeration.ByRow

    ''' <summary>
    ''' The value returned by XmlUtilities.WriteProperties is not used; the method returns the same
    ''' writer it was given, or Nothing if it was given Nothing.
    ''' </summary>
    Public Function WriteProperties(ByVal writer As XmlWriter) As XmlWriter

        If writer IsNot Nothing Then
            ' Numbering properties
            XmlUtilities.WriteProperties(writer, Me, "Numbering")
        End If

        Return writer
    End Function

    Public Function ReadProperties(ByVal myIterator As XPathNodeIterator) As Boolean
        ' Numbering properties
        XmlUtilities.ReadProperties(myIterator, Me, "Numbering", False)
        Return True
    End Function

    ''' <summary>
    ''' A memberwise copy only; this class holds no nested objects for Clone to replace.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone

        ' Initialize variables
        Dim myClone As NumberingProperties

        ' Perform clone
        myClone = CType(Me.MemberwiseClone, NumberingProperties)

        ' Return the clone
        Return myClone
    End Function

End Class
