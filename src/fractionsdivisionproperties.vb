' Holds one set of division settings: a denominator list, two checkbox flags and a nested
' cardinal-number settings object. The same settings move between a SmartPropertyGrid, XML and
' copies. GetProperties adds a subcategory whose rows bind back to this object's properties by
' name, then passes that subcategory to the nested settings. WriteProperties and ReadProperties
' put the general values and the nested values inside one element named by prefix. Clone gives
' each copy its own nested object.
Imports System.Drawing.Design
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

Public Class FractionsDivisionProperties
  Implements ICloneable
#Region "Private Variables"
  ''' <summary>
  ''' Pipe-separated denominator choices. The default offers 3, 4, 5, 6 and 8, and nothing in this
  ''' class parses or checks the string.
  ''' </summary>
  Private _denominators As String = "3|4|5|6|8"
  Private _reducible As Boolean
  Private _lowestTerms As Boolean
  Private _cardinalNumbers As New FractionsCardinalNumberProperties
#End Region

#Region "Public Functions"
  ''' <summary>
  ''' MemberwiseClone copies the reference in _cardinalNumbers, so the copy is given its own
  ''' FractionsCardinalNumberProperties object.
  ''' </summary>
  Public Function Clone() As Object Implements System.ICloneable.Clone
    ' Perform a member by member shallow copy
    Dim c As FractionsDivisionProperties = DirectCast(MyBase.MemberwiseClone, FractionsDivisionProperties)
    ' Without this, the original and the copy would share one cardinal-number object, so a change
    ' to either would show in both.
    c._cardinalNumbers = DirectCast(_cardinalNumbers.Clone, FractionsCardinalNumberProperties)

    ' Return the copy.  The caller takes full ownership.
    Return c
  End Function

  Public Sub GetProperties(propGrid As PropertyGrid, categoryEnum As PropertyEnumerator, subcategoryName As String)
    If propGrid Is Nothing Then
      Throw New ArgumentNullException("propGrid")
    End If

    Dim subcEnum As PropertyEnumerator = Nothing
    Dim propEnum As PropertyEnumerator = Nothing


    subcEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

    ' Each row binds to this instance through the property's name. NameOf keeps that binding in
    ' step if a property is renamed.
    propEnum = propGrid.AppendProperty(subcEnum, 1, "Denominators", Me, NameOf(Denominators), "")
    propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
    propEnum.Property.Comment = "Sets the possible denominator values."

    propEnum = propGrid.AppendProperty(subcEnum, 2, "Favor Reducible", Me, NameOf(Reducible), "")
    propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
    propEnum.Property.Value.Look = New PropertyCheckboxLook
    propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
    propEnum.Property.Comment = "Where possible fractions are generated that can be reduced. Select denominators compatible with reduction: i.e. 4,10,12 and not 7,11,13. Selecting Lowest Terms option negates this option."
    propEnum = propGrid.AppendProperty(subcEnum, 2, "Lowest Terms", Me, NameOf(LowestTerms), "")
    propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
    propEnum.Property.Value.Look = New PropertyCheckboxLook
    propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
    propEnum.Property.Comment = "Specifies whether fractions are in lowest terms."

    ' The nested settings add their rows under this subcategory rather than directly under
    ' categoryEnum.
    Me.CardinalNumbers.GetProperties(propGrid, subcEnum, "Cardinal Numbers")

  End Sub

  Public Function WriteProperties(writer As XmlWriter, prefix As String) As XmlWriter
    ' A Nothing writer is returned as it is and nothing is written.
    If writer IsNot Nothing Then
      writer.WriteStartElement(prefix)
      ' The general values come first and the nested values follow, both inside the prefix
      ' element; ReadProperties expects them as that element's children.
      writer = XmlUtilities.WriteProperties(writer, Me, "General")
      writer = CardinalNumbers.WriteProperties(writer)
      writer.WriteEndElement()
    End If
    Return writer
  End Function

  Public Function ReadProperties(iterator As XPathNodeIterator, prefix As String) As Boolean
    ' Searches every descendant of the current node, not only its children, for an element with
    ' this name and namespace; only the first match is used.
    Dim general As XPathNodeIterator = iterator.Current.SelectDescendants(prefix, "http://www.zallalor.com", True)
    ' A missing element is not treated as an error: current values stay as they are and the result
    ' is still True, as on every path.
    If Not general.MoveNext() Then Return True

    general = general.Current.SelectChildren(XPathNodeType.Element)
    ' An element with no child elements leaves every value unchanged, including the nested
    ' settings.
    If general.Count > 0 Then
      XmlUtilities.ReadProperties(general, Me, "General", False)
      Me.CardinalNumbers.ReadProperties(general)
    End If

    Return True
  End Function
#End Region

#Region "Accessors/Mutators"
  <ComponentModel.Browsable(True)>
  <ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
  <ComponentModel.Editor(GetType(Properties.Editors.EditorOperationsDenominators), GetType(System.Drawing.Design.UITypeEditor))>
  Public Property Denominators As String
    Get
      Return _denominators
    End Get
    Set(value As String)
      _denominators = value
    End Set
  End Property

  <ComponentModel.Browsable(True)>
  <PropertyValueDisplayedAs("", "")>
  Public Property Reducible As Boolean
    Get
      Return _reducible
    End Get
    Set(value As Boolean)
      _reducible = value
    End Set
  End Property

  <ComponentModel.Browsable(True)>
  <PropertyValueDisplayedAs("", "")>
  Public Property LowestTerms As Boolean
    Get
      Return _lowestTerms
    End Get
    Set(value As Boolean)
      _lowestTerms = value
    End Set
  End Property

  ''' <summary>
  ''' The setter stores the given object without copying it, so the caller and this instance share
  ''' it; only Clone separates them.
  ''' </summary>
  Public Property CardinalNumbers As FractionsCardinalNumberProperties
    Get
      Return _cardinalNumbers
    End Get
    Set(value As FractionsCardinalNumberProperties)
      _cardinalNumbers = value
    End Set
  End Property
#End Region

End Class
