' Keeps the cardinal-number settings used when fractions are generated: whether they are used,
' whether values show as mixed numbers or improper fractions, and the 1 to 99 value range.
' GetProperties exposes these fields as a subcategory of a SmartPropertyGrid, binding each row to
' this instance by property name so that edits land here directly. WriteProperties and
' ReadProperties persist the same fields through XmlUtilities under the section name
' CardinalNumbers, so both names must stay identical.
Imports VisualHint.SmartPropertyGrid
Imports System.ComponentModel
Imports System.Xml
Imports System.xml.XPath
Imports ZallaLor.MathResourceStudio7.Enumerations

Namespace Fractions

    Public Class MultipleOpsCardinalNumberProperties
        Implements ICloneable

        <Browsable(True), _
        PropertyValueDisplayedAs(New String() {"True", "False"})> Public Property UseCardinalNumbers As Boolean

        ''' <summary>
        ''' The two labels are shown as the radio-button choices; the default is MixedNumber.
        ''' </summary>
        <Browsable(True), _
        PropertyValueDisplayedAs(New String() {"Mixed Number", "Improper Fraction"})> Public Property DisplayAs As FractionStyleEnumeration = FractionStyleEnumeration.MixedNumber
        ''' <summary>
        ''' PropertyValidatorMinMax limits grid entry to 1 through 99; the defaults give a range of
        ''' 1 to 9.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {1, 99})> Public Property RangeHigh As Int32 = 9
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {1, 99})> Public Property RangeLow As Int32 = 1

        Public Function Clone() As Object Implements System.ICloneable.Clone

            ' Every field is a Boolean, enum or Int32 value, so the memberwise copy is fully
            ' independent of the object it was copied from.
            Dim copy As MultipleOpsCardinalNumberProperties = CType(MemberwiseClone(), MultipleOpsCardinalNumberProperties)

            Return copy

        End Function

        ' get property values
        Public Sub GetProperties(propGrid As PropertyGrid, categoryEnum As PropertyEnumerator, subcategoryName As String)

            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
            Dim newCategoryEnum As PropertyEnumerator = Nothing
            Dim propEnum As PropertyEnumerator = Nothing

            newCategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

            ' Each row binds to this object by the property-name string, so renaming a property
            ' means changing that string too.
            propEnum = propGrid.AppendProperty(newCategoryEnum, 2, "Use Cardinal Numbers", Me, "UseCardinalNumbers", "")
            propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propEnum.Property.Value.Look = New PropertyCheckboxLook
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propEnum.Property.Comment = "Specifies whether cardinal numbers are used to generate mixed numbers."

            propEnum = propGrid.AppendProperty(newCategoryEnum, 3, "Display As", Me, "DisplayAs", "")
            propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            propEnum.Property.Value.Look = New PropertyRadioButtonLook
            ' The height is one row per displayed value, so the two DisplayAs labels give a
            ' multiplier of 2.
            propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propEnum.Property.Comment = "Determines whether cardinal number values are displayed as mixed numbers or improper fractions."

            propEnum = propGrid.AppendProperty(newCategoryEnum, 1, "Range High", Me, "RangeHigh", "")
            propEnum.Property.Comment = "Sets the high end of the value range. Valid values: 1 to 99."
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propEnum = propGrid.AppendProperty(newCategoryEnum, 1, "Range Low", Me, "RangeLow", "")
            propEnum.Property.Comment = "Sets the low end of the value range. Valid values: 1 to 99."
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        End Sub

        ' write properties
        Public Function WriteProperties(writer As XmlWriter) As XmlWriter

            ' With a Nothing writer, nothing is written and Nothing is returned.
            If writer Is Nothing = False Then

                writer = XmlUtilities.WriteProperties(writer, Me, "CardinalNumbers")

            End If

            Return writer

        End Function

        ' read properties
        Public Function ReadProperties(iterator As XPathNodeIterator) As Boolean

            ' read property values
            XmlUtilities.ReadProperties(iterator, Me, "CardinalNumbers", False)

            ' Returns True on every path, whatever the read found.
            Return True

        End Function

    End Class

End Namespace
