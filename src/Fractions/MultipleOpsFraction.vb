' Describes how fractions are generated: the allowed denominators as a pipe-separated list,
' common-denominator and lowest-terms flags, the sign, and nested cardinal-number settings.
' GetProperties lays these out as a grid subcategory and hands that same subcategory to
' CardinalNumbers, which nests its own rows beneath it. WriteProperties wraps the General section
' and the CardinalNumbers section in one MultipleOpsFraction element. ReadProperties finds that
' element by name and namespace, picks the position-th one when several are stored, and reads both
' sections from its children. Writing and reading therefore have to keep the same element name,
' namespace and section names.
Imports VisualHint.SmartPropertyGrid
Imports System.ComponentModel
Imports System.Xml
Imports System.xml.XPath
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Properties.Editors
Imports ZallaLor.MathResourceStudio7.Properties.TypeConverters

Namespace Fractions

    Public Class MultipleOpsFraction
        Implements ICloneable

        ' support user denominator entry
        <Browsable(True), _
        Editor(GetType(EditorOperationsDenominators), GetType(System.Drawing.Design.UITypeEditor)), _
        TypeConverter(GetType(ConverterGeneric))> Public Property Denominators As String = "3|4|5|6|8"


        ''' <summary>
        ''' Both flags default to False; the two strings label the checkbox states.
        ''' </summary>
        <Browsable(True), PropertyValueDisplayedAs(New String() {"True", "False"})> Public Property CommonDenominators As Boolean
        <Browsable(True), PropertyValueDisplayedAs(New String() {"True", "False"})> Public Property LowestTerms As Boolean

        ' sign
        <Browsable(True), _
            PropertyValueDisplayedAs(New String() {"Positive", "Negative", "Mixed"})> _
        Public Property Sign As NumberSignEnumeration = Enumerations.NumberSignEnumeration.Positive

        ' cardinal numbers properties
        Public Property CardinalNumbers As New MultipleOpsCardinalNumberProperties

        Public Function Clone() As Object Implements System.ICloneable.Clone

            ' The copy gets its own CardinalNumbers instance. The other properties are value types
            ' or strings.
            Dim copy As MultipleOpsFraction = CType(MemberwiseClone(), MultipleOpsFraction)
            copy.CardinalNumbers = CType(CardinalNumbers.Clone(), MultipleOpsCardinalNumberProperties)

            Return copy

        End Function

        ' get property values
        Public Sub GetProperties(propGrid As PropertyGrid, categoryEnum As PropertyEnumerator, subcategoryName As String)

            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
            Dim newCategoryEnum As PropertyEnumerator = Nothing
            Dim propEnum As PropertyEnumerator = Nothing

            ' newCategoryEnum is the parent for every row below and for the CardinalNumbers
            ' subcategory appended at the end.
            newCategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

            ' Denominators is edited through the EditorOperationsDenominators editor named in its
            ' Editor attribute, as one pipe-separated string such as the default 3|4|5|6|8.
            propEnum = propGrid.AppendProperty(newCategoryEnum, 1, "Denominators", Me, "Denominators", "")
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propEnum.Property.Comment = "Sets the possible denominator values."

            propEnum = propGrid.AppendProperty(newCategoryEnum, 2, "Common Denominators", Me, "CommonDenominators", "")
            propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propEnum.Property.Value.Look = New PropertyCheckboxLook
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propEnum.Property.Comment = "Specifies whether denominators created with this fraction configuration are common."

            propEnum = propGrid.AppendProperty(newCategoryEnum, 2, "Lowest Terms", Me, "LowestTerms", "")
            propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propEnum.Property.Value.Look = New PropertyCheckboxLook
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propEnum.Property.Comment = "Specifies whether fractions are in lowest terms."

            propEnum = propGrid.AppendProperty(newCategoryEnum, 3, "Sign", Me, "Sign", "")
            propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            propEnum.Property.Value.Look = New PropertyRadioButtonLook
            ' The three sign labels give a height multiplier of 3, one row per radio button.
            propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propEnum.Property.Comment = "Sets the sign for the fractions."

            ' get cardinal properties
            CardinalNumbers.GetProperties(propGrid, newCategoryEnum, "Cardinal Numbers")

        End Sub

        ' write properties
        Public Function WriteProperties(writer As XmlWriter) As XmlWriter

            If writer Is Nothing = False Then

                ' ReadProperties searches for this exact name and namespace, so they must change
                ' together.
                writer.WriteStartElement("MultipleOpsFraction", "http://www.worksheetpublisher.example")

                writer = XmlUtilities.WriteProperties(writer, Me, "General")

                ' The cardinal section is written before the end element, so it becomes a child
                ' that ReadProperties can reach.
                writer = CardinalNumbers.WriteProperties(writer)

                writer.WriteEndElement()

            End If

            Return writer

        End Function

        ' read properties
        Public Function ReadProperties(iterator As System.Xml.XPath.XPathNodeIterator, Optional position As Integer = 1) As Boolean

            ' read property values
            Dim newIterator As XPathNodeIterator = iterator.Current.SelectDescendants("MultipleOpsFraction", "http://www.worksheetpublisher.example", True)
            ' The MultipleOpsFraction descendant at this position (1 for fraction 1, 2 for fraction 2) is read.
            For i As Integer = 1 To position
                ' The descendant search includes the context node itself. Each MoveNext advances
                ' one match, so position 2 takes two steps and lands on the second
                ' MultipleOpsFraction element in document order.
                newIterator.MoveNext()
            Next
            ' The same child-element iterator goes to both readers, which select their section by
            ' the names General and CardinalNumbers.
            newIterator = newIterator.Current.SelectChildren(XPathNodeType.Element)

            ' With no child elements, nothing is read and every property keeps its current value,
            ' yet True is still returned.
            If newIterator.Count > 0 Then

                XmlUtilities.ReadProperties(newIterator, Me, "General", False)

                ' read cardinal properties
                CardinalNumbers.ReadProperties(newIterator)

            End If

            Return True

        End Function

    End Class

End Namespace
