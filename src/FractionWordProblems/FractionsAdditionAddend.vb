' Holds the settings for fraction addition exercises: a pipe-separated list of allowed
' denominators, a lowest-terms flag and a nested CardinalNumbers settings object. GetProperties
' shows these as rows in a SmartPropertyGrid. WriteProperties saves them as an XML element named
' by the caller's prefix, and ReadProperties loads them back from that element. In all three paths
' the class's own properties are handled before the nested object.
Namespace FractionWordProblems
Public Class FractionsAdditionAddend
    Implements System.ICloneable

    Public Sub New()

    End Sub

    ''' <summary>
    ''' The clone gets its own CardinalNumbers object, so an edit to either leaves the other as it
    ''' was.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' MemberwiseClone is enough for the String and Boolean properties, because a String cannot
        ' be changed in place and a Boolean is a value type.
        Dim copy As FractionsAdditionAddend = DirectCast(Me.MemberwiseClone(), FractionsAdditionAddend)
        copy.CardinalNumbers = DirectCast(CardinalNumbers.Clone(), FractionsCardinalNumberProperties)
        Return copy
    End Function

#Region "Properties"

    ''' <summary>
    ''' All the allowed denominators are held in one string with pipes between them, and the default
    ''' offers 3, 4, 5, 6 and 8.
    ''' </summary>
    <System.ComponentModel.Browsable(True), _
     System.ComponentModel.TypeConverterAttribute(GetType(Properties.TypeConverters.ConverterGeneric)), _
     System.ComponentModel.Editor(GetType(Properties.Editors.EditorOperationsDenominators), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Denominators() As String = "3|4|5|6|8"

    <System.ComponentModel.Browsable(True), _
     VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
    Public Property LowestTerms() As Boolean

    Public Property CardinalNumbers() As New FractionsCardinalNumberProperties

#End Region

#Region "Get Properties"

    Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, ByVal subcategoryName As String)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim subcategoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim parentEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        ' Both rows and the cardinal number settings are added under this one subcategory, so they
        ' appear grouped under the caller's name.
        subcategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)
        parentEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Denominators", Me, "Denominators", "")
        parentEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        parentEnum.Property.Comment = "Sets the possible denominator values."
        parentEnum = propGrid.AppendProperty(subcategoryEnum, 2, "Lowest Terms", Me, "LowestTerms", "")
        parentEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        parentEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        parentEnum.Property.Tag = ZallaLor.MathResourceStudio7.Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        parentEnum.Property.Comment = "Specifies whether fractions are in lowest terms."
        CardinalNumbers.GetProperties(propGrid, subcategoryEnum, "Cardinal Numbers")
    End Sub

#End Region

#Region "Saves"

    Public Function WriteProperties(ByVal writer As System.Xml.XmlWriter, ByVal prefix As String) As System.Xml.XmlWriter
        ' With no writer, nothing is written and Nothing is returned, so a caller that chains the
        ' result must allow for that.
        If writer Is Nothing Then Return Nothing

        writer.WriteStartElement(prefix)
        ' The general properties come first and the nested settings second, both inside the prefix
        ' element opened above, which is the order ReadProperties reads them in.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = CardinalNumbers.WriteProperties(writer)
        writer.WriteEndElement()
        Return writer
    End Function

#End Region

#Region "Openings"

    Public Function ReadProperties(ByVal iterator As System.Xml.XPath.XPathNodeIterator, ByVal prefix As String) As Boolean
        Dim prefixIterator As System.Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants(prefix, "http://www.zallalor.com", True)
        ' A missing prefix element is not an error: True is returned and the properties keep their
        ' current values.
        If Not prefixIterator.MoveNext() Then Return True
        prefixIterator = prefixIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
        ' An element with no child elements also leaves the properties unchanged.
        If prefixIterator.Count > 0 Then
            XmlUtilities.ReadProperties(prefixIterator, Me, "General", False)
            CardinalNumbers.ReadProperties(prefixIterator)
        End If
        Return True
    End Function

#End Region

End Class
End Namespace
