' Holds a bar graph's data-progression choices as five Boolean flags and a data label as a single
' name, and carries both to and from XML. GraphProgressions shows its flags as checkbox rows in a
' SmartPropertyGrid through GetProperties. The grid then edits them through the public properties.
' A new instance starts with only Arc set. WriteProperties hands the whole object to XmlUtilities
' under the element name DataProgressions. DataLabel writes its name as one dataItem element and
' reads it back from the first attribute of the node it is given.
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports VisualHint.SmartPropertyGrid

Namespace MakeABarGraph
    Public Class GraphProgressions
        Implements IDisposable
        Private _random As Boolean
        ''' <summary>
        ''' The flags are independent fields, and nothing in this class clears one when another is
        ''' set, so any number of them may be True at once.
        ''' </summary>
        Private _arc, _reverseArc, _ascending, _descending As Boolean

#Region " IDisposable Support "
        Private disposedValue As Boolean ' To detect redundant calls
        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not disposedValue Then
                If disposing Then
                    ' dispose managed state (managed objects).
                End If
            End If
            disposedValue = True
        End Sub
        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region
        <System.ComponentModel.Browsable(True)>
        <PropertyValueDisplayedAs("", "")>
        Public Property Random() As Boolean
            Get
                Return _random
            End Get
            Set(ByVal Value As Boolean)
                _random = Value
            End Set
        End Property
        <System.ComponentModel.Browsable(True)>
        <PropertyValueDisplayedAs("", "")>
        Public Property Arc() As Boolean
            Get
                Return _arc
            End Get
            Set(ByVal Value As Boolean)
                _arc = Value
            End Set
        End Property
        <System.ComponentModel.Browsable(True)>
        <PropertyValueDisplayedAs("", "")>
        Public Property ReverseArc() As Boolean
            Get
                Return _reverseArc
            End Get
            Set(ByVal Value As Boolean)
                _reverseArc = Value
            End Set
        End Property
        <System.ComponentModel.Browsable(True)>
        <PropertyValueDisplayedAs("", "")>
        Public Property Ascending() As Boolean
            Get
                Return _ascending
            End Get
            Set(ByVal Value As Boolean)
                _ascending = Value
            End Set
        End Property
        <System.ComponentModel.Browsable(True)>
        <PropertyValueDisplayedAs("", "")>
        Public Property Descending() As Boolean
            Get
                Return _descending
            End Get
            Set(ByVal Value As Boolean)
                _descending = Value
            End Set
        End Property

        ''' <summary>
        ''' Builds one sub-category holding five checkbox rows in a fixed order: Arc, Reverse Arc,
        ''' Ascending, Descending, Random. Each row is configured the same way and differs only in
        ''' label, bound property, image and help text.
        ''' </summary>
        Overloads Sub GetProperties(propGrid As PropertyGrid, categoryEnum As PropertyEnumerator)
            Dim subCategoryEnum As PropertyEnumerator = Nothing
            Dim propertyEnum As PropertyEnumerator = Nothing
            ' The new sub-category becomes the parent of every row appended below, so it must be
            ' created before them.
            subCategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, "Graph Progressions")
            ' The fifth argument names the property on Me that the row edits, so it must match a
            ' property name above exactly. Renaming a property without changing this string would
            ' leave the row unbound.
            propertyEnum = propGrid.AppendProperty(subCategoryEnum, 2, "Arc", Me, "Arc", "")
            ' The checkbox feel together with the checkbox look makes the row toggle the Boolean
            ' in place rather than show a text editor.
            propertyEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propertyEnum.Property.Value.Look = New PropertyCheckboxLook()
            propertyEnum.Property.ImageIndex = 3
            ' All five rows carry the same tag value, so any handler that branches on Property.Tag
            ' treats a change to any of these flags alike.
            propertyEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propertyEnum.Property.Comment = "Data progresses in an arc."
            propertyEnum = propGrid.AppendProperty(subCategoryEnum, 2, "Reverse Arc", Me, "ReverseArc", "")
            propertyEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propertyEnum.Property.Value.Look = New PropertyCheckboxLook()
            propertyEnum.Property.ImageIndex = 4
            propertyEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propertyEnum.Property.Comment = "Data progresses in a reverse arc."
            propertyEnum = propGrid.AppendProperty(subCategoryEnum, 2, "Ascending", Me, "Ascending", "")
            propertyEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propertyEnum.Property.Value.Look = New PropertyCheckboxLook()
            propertyEnum.Property.ImageIndex = 5
            propertyEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propertyEnum.Property.Comment = "Data progresses in an ascending line."
            propertyEnum = propGrid.AppendProperty(subCategoryEnum, 2, "Descending", Me, "Descending", "")
            propertyEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propertyEnum.Property.Value.Look = New PropertyCheckboxLook()
            propertyEnum.Property.ImageIndex = 6
            propertyEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propertyEnum.Property.Comment = "Data progresses in a descending line."
            propertyEnum = propGrid.AppendProperty(subCategoryEnum, 2, "Random", Me, "Random", "")
            propertyEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propertyEnum.Property.Value.Look = New PropertyCheckboxLook()
            propertyEnum.Property.ImageIndex = 7
            propertyEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propertyEnum.Property.Comment = "Data is random."
        End Sub

        ''' <summary>
        ''' Arc is the only flag set by default. Random, ReverseArc, Ascending and Descending start
        ''' False.
        ''' </summary>
        Sub New()
            _arc = True
        End Sub

        ''' <summary>
        ''' A Nothing writer is passed back unchanged, with nothing written. Otherwise the writer
        ''' returned by XmlUtilities replaces the one passed in, and that is what callers receive.
        ''' </summary>
        Function WriteProperties(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
            If (writer IsNot Nothing) Then
                writer = XmlUtilities.WriteProperties(writer, Me, "DataProgressions")
            End If
            Return writer
        End Function

        Function ReadProperties(ByVal navigator As System.Xml.XPath.XPathNavigator) As Boolean
            Return True
        End Function

        ''' <summary>A copy with the same five flags; the flags are values, so it shares nothing.</summary>
        Public Function Clone() As GraphProgressions
            Return CType(Me.MemberwiseClone, GraphProgressions)
        End Function

    End Class

    ''' <summary>
    ''' Holds one text name for a data item. The name starts as an empty string rather than Nothing,
    ''' so WriteXml has a value to write even before Name is set.
    ''' </summary>
    Public Class DataLabel
        Implements ICloneable
        Private _name As String = String.Empty
        Public Property Name() As String
            Get
                Return _name
            End Get
            Set(ByVal Value As String)
                _name = Value
            End Set
        End Property

        ''' <summary>
        ''' MemberwiseClone is enough here because the only field is a String, and strings are
        ''' immutable, so changing one copy's Name never affects the other.
        ''' </summary>
        Public Overloads Function Clone() As Object Implements ICloneable.Clone
            Return Me.MemberwiseClone
        End Function

        Public Function WriteXml(writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
            If writer IsNot Nothing Then
                writer.WriteStartElement("dataItem")
                ' The name is the element's only attribute, and ReadXml depends on that when it
                ' reads back the first attribute.
                writer.WriteAttributeString("name", Name)
                writer.WriteEndElement()
            End If
            Return writer
        End Function

        ''' <summary>
        ''' A Nothing iterator leaves Name as it was. Otherwise the iterator must already be
        ''' positioned on a dataItem node, because this method does not advance it.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator IsNot Nothing Then
                ' MoveToFirstAttribute moves the navigator returned by Current onto the first
                ' attribute, so the Value read on the next line is that attribute's text.
                iterator.Current.MoveToFirstAttribute()
                Name = iterator.Current.Value
            End If
        End Sub
    End Class

End Namespace
