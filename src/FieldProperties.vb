' Holds the text, font and color of six header or footer fields, shows them as rows in a property
' grid, and saves and loads them as XML. The font is kept twice: as a Font object and as a "name,
' size, style" string that the grid edits, and each setter updates the other. GetProperties binds
' each grid row to a property by its name as a string. ReadProperties first blanks every field and
' then fills only those found in the XML. Clone and Dispose treat the Font as belonging to this
' object.
Imports VisualHint.SmartPropertyGrid
Imports System.Xml
Imports System.Xml.XPath
Imports System.Globalization

''' <summary>
''' FieldProperties are used to create a header and footer object.
''' </summary>
Public Class FieldProperties
    Implements IDisposable, ICloneable

    ''' <summary>
    ''' Fields 1 to 3 form the top row (left, center, right) and fields 4 to 6 the bottom row,
    ''' matching the captions given in GetProperties.
    ''' </summary>
    Private _field1 As String = String.Empty
    <System.ComponentModel.Browsable(True)> _
    Public Property Field1() As String
        Get
            Return _field1
        End Get
        Set(ByVal Value As String)
            _field1 = Value
        End Set
    End Property

    ''' <summary>
    ''' The top center field starts out holding the page-number tag between dashes. ReadProperties
    ''' blanks it before loading, so a saved file with no field2 entry leaves it empty.
    ''' </summary>
    Private _field2 As String = "- <p> -"
    <System.ComponentModel.Browsable(True)> _
    Public Property Field2() As String
        Get
            Return _field2
        End Get
        Set(ByVal Value As String)
            _field2 = Value
        End Set
    End Property

    Private _field3 As String = String.Empty
    <System.ComponentModel.Browsable(True)> _
    Public Property Field3() As String
        Get
            Return _field3
        End Get
        Set(ByVal Value As String)
            _field3 = Value
        End Set
    End Property

    Private _field4 As String = String.Empty
    <System.ComponentModel.Browsable(True)> _
    Public Property Field4() As String
        Get
            Return _field4
        End Get
        Set(ByVal Value As String)
            _field4 = Value
        End Set
    End Property

    Private _field5 As String = String.Empty
    <System.ComponentModel.Browsable(True)> _
    Public Property Field5() As String
        Get
            Return _field5
        End Get
        Set(ByVal Value As String)
            _field5 = Value
        End Set
    End Property

    Private _field6 As String = String.Empty
    <System.ComponentModel.Browsable(True)> _
    Public Property Field6() As String
        Get
            Return _field6
        End Get
        Set(ByVal Value As String)
            _field6 = Value
        End Set
    End Property

    ''' <summary>
    ''' Text form of FieldFont that the grid shows and edits, built as name, size and style joined
    ''' by commas; a 10-point bold font named X reads "X, 10, Bold".
    ''' </summary>
    Private _editFieldFont As String = String.Empty
    Public Property EditFieldFont As String
        Get
            Return _editFieldFont
        End Get
        Set(value As String)
            ' Text equal to the stored text returns at once, so assigning the same string neither
            ' rebuilds nor disposes the font.
            If _editFieldFont = value Then Exit Property
            Dim myfont As Font
            myfont = FontUtilities.GetFontFromPropertyString(value)
            ' On success the new text is stored and the old Font is disposed before the parsed one
            ' replaces it.
            If myfont Is Nothing = False Then
                _editFieldFont = value
                If _fieldFont Is Nothing = False Then _fieldFont.Dispose()
                _fieldFont = myfont
            Else
                ' Text that yields no font leaves the font as it is and resets the text to
                ' describe the current font, or to empty when there is none, so the grid shows the
                ' value actually in use.
                If _fieldFont Is Nothing = False Then
                    _editFieldFont = _fieldFont.Name & ", " & _fieldFont.Size & ", " & _fieldFont.Style.ToString
                Else
                    _editFieldFont = String.Empty
                End If
            End If
        End Set
    End Property
    Private _fieldFont As Font
    <System.ComponentModel.Browsable(True)> _
    Public Property FieldFont() As Font
        Get
            Return _fieldFont
        End Get
        Set(ByVal Value As Font)
            _fieldFont = Value
            If _fieldFont Is Nothing = False Then
                ' Assigning EditFieldFont keeps the text form in step. When the text differs from
                ' the stored text, that setter parses it and replaces _fieldFont with the parsed
                ' Font.
                EditFieldFont = _fieldFont.Name & ", " & _fieldFont.Size & ", " & _fieldFont.Style.ToString
            Else
                EditFieldFont = String.Empty
            End If
        End Set
    End Property

    ''' <summary>
    ''' Fields are drawn in black until a color is set or loaded.
    ''' </summary>
    Private _fieldColor As Color = Color.Black
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Editor(GetType(Properties.Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor))>
    <VisualHint.SmartPropertyGrid.ForceEditor>
    Public Property FieldColor() As Color
        Get
            Return _fieldColor
        End Get
        Set(ByVal Value As Color)
            _fieldColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Adds a Fields category with rows for the six fields, the font and the color, each tagged
    ''' Refresh. Throws ArgumentNullException when no grid is given.
    ''' </summary>
    Public Sub GetProperties(propGrid As PropertyGrid)
        'error handling
        If propGrid Is Nothing Then Throw New System.ArgumentNullException("propGrid")

        Dim parent As PropertyEnumerator
        Dim myProp As PropertyEnumerator

        parent = propGrid.AppendRootCategory(1, "Fields")
        parent.Property.Tag = Enumerations.PropertyTagEnumeration.Category

        Dim sampleDate As String
        Dim sampleDatePlusThree As String
        Dim sampleComment As String

        sampleDate = Now.Date.ToString("d", CultureInfo.CurrentCulture)
        sampleDatePlusThree = Now.Date.AddDays(3).ToString("D", CultureInfo.CurrentCulture)
        ' Help text shared by the six field rows, listing the tags that are replaced when the
        ' fields are laid out.
        sampleComment = "Use special tags in the field text to add automatic content: <p> = auto page numbering; <tp> = total page count; <f> = file name; <F> = file path; <sn> = serial number; <v> = version number; <d> or <D> = auto date; <d+2> or <D+2) = add days to date."

        myProp = propGrid.AppendProperty(parent, 1, "Top Left", Me, "Field1", "")
        myProp.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        myProp.Property.Comment = "Set the text for the top left field. " & sampleComment

        myProp = propGrid.AppendProperty(parent, 1, "Top Center", Me, "Field2", "")
        myProp.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        myProp.Property.Comment = "Set the text for the top center field. " & sampleComment

        myProp = propGrid.AppendProperty(parent, 1, "Top Right", Me, "Field3", "")
        myProp.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        myProp.Property.Comment = "Set the text for the top right field. " & sampleComment

        myProp = propGrid.AppendProperty(parent, 1, "Bottom Left", Me, "Field4", "")
        myProp.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        myProp.Property.Comment = "Set the text for the bottom left field. " & sampleComment

        myProp = propGrid.AppendProperty(parent, 1, "Bottom Center", Me, "Field5", "")
        myProp.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        myProp.Property.Comment = "Set the text for the bottom center field. " & sampleComment

        myProp = propGrid.AppendProperty(parent, 1, "Bottom Right", Me, "Field6", "")
        myProp.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        myProp.Property.Comment = "Set the text for the bottom right field. " & sampleComment

        ' The font row is bound to the EditFieldFont string rather than to the Font property, and
        ' uses the registered edit-button feel and its own id instead of 1.
        myProp = propGrid.AppendProperty(parent, Enumerations.PropertyIdEnumeration.ButtonEditElement1, "Font", Me, "EditFieldFont", "")
        myProp.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        myProp.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        myProp.Property.Comment = "The font used to display the fields. Press the ellipsis button to display the font selection dialog. Maximum font size is 99 points."

        myProp = propGrid.AppendProperty(parent, 1, "Color", Me, "FieldColor", "")
        myProp.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        myProp.Property.Comment = "Specifies the color used to display the fields. Press the ellipsis button to display the color selection dialog."
    End Sub

    Public Sub New()
        ' Goes through the FieldFont setter so that EditFieldFont is filled in as well.
        FieldFont = FontUtilities.GetFullStyleSansSerifFont(10)
    End Sub

    ''' <summary>
    ''' With no writer, the argument is returned as it was. Otherwise the result of
    ''' XmlUtilities.WriteProperties is returned.
    ''' </summary>
    Public Function WriteProperties(myWriter As XmlWriter, prefix As String) As XmlWriter
        If myWriter Is Nothing = False Then
            myWriter = XmlUtilities.WriteProperties(myWriter, Me, prefix)
        End If
        Return myWriter
    End Function

    Public Function ReadProperties(myIterator As XPathNodeIterator, prefix As String) As Boolean

        ' All six fields are blanked first, Field2's default included, so any field missing from
        ' the XML ends up empty instead of keeping its earlier value.
        Field1 = String.Empty
        Field2 = String.Empty
        Field3 = String.Empty
        Field4 = String.Empty
        Field5 = String.Empty
        Field6 = String.Empty

        Dim propertyName As String = String.Empty
        Dim propertyValue As String = String.Empty

        ' Only the first descendant element named by prefix in the fixed namespace is read. When
        ' there is none the method returns False, with the fields already blanked.
        Dim myNodeIter As XPathNodeIterator = myIterator.Current.SelectDescendants(prefix, "http://www.zallalor.com", False)
        If Not myNodeIter.MoveNext() Then Return False

        Dim myChildrenNodeIter As XPathNodeIterator = myNodeIter.Current.SelectChildren(XPathNodeType.Element)
        If myChildrenNodeIter.Count > 0 Then
            Do While myChildrenNodeIter.MoveNext()
                ' Each child element must carry the property name in its first attribute and the
                ' value in its third; the second attribute is skipped.
                myChildrenNodeIter.Current.MoveToFirstAttribute()
                propertyName = myChildrenNodeIter.Current.Value
                myChildrenNodeIter.Current.MoveToNextAttribute()
                myChildrenNodeIter.Current.MoveToNextAttribute()
                propertyValue = myChildrenNodeIter.Current.Value
                ' Names match regardless of case, and the older names myfont and mycolor are
                ' accepted as well. Unknown names are ignored.
                Select Case propertyName.ToLowerInvariant
                    Case "field1"
                        Field1 = propertyValue
                    Case "field2"
                        Field2 = propertyValue
                    Case "field3"
                        Field3 = propertyValue
                    Case "field4"
                        Field4 = propertyValue
                    Case "field5"
                        Field5 = propertyValue
                    Case "field6"
                        Field6 = propertyValue
                    Case "myfont", "fieldfont"
                        FieldFont = XmlUtilities.GetFontFromXmlString(propertyValue)
                    Case "mycolor", "fieldcolor"
                        FieldColor = XmlUtilities.GetColorFromXmlString(propertyValue)
                End Select
                ' Moves back from the attribute to the element so that MoveNext continues with the
                ' next sibling element.
                myChildrenNodeIter.Current.MoveToParent()
            Loop
        End If
        ' True whenever the prefix element exists, even if it has no child elements.
        Return True
    End Function

    ''' <summary>
    ''' Make a deep copy
    ''' </summary>
    ''' <returns>Returns the copy</returns>
    Public Function Clone() As Object Implements System.ICloneable.Clone

        Dim newFieldProperties As FieldProperties
        ' MemberwiseClone copies the strings, the color and the font reference. The font is then
        ' replaced through FieldFont by the result of FontUtilities.GetFontClone instead of the
        ' copied reference.
        newFieldProperties = CType(MemberwiseClone(), FieldProperties)

        newFieldProperties.FieldFont = FontUtilities.GetFontClone(FieldFont)

        Return newFieldProperties
    End Function

    ''' <summary>
    ''' IDispose interface
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' disposedValue makes repeat calls do nothing. The font is disposed only when called with
        ' disposing True, as the public Dispose does.
        If Not Me.disposedValue Then
            If disposing Then
                If FieldFont Is Nothing = False Then FieldFont.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    Private disposedValue As Boolean = False        ' To detect redundant calls
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
