Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.Enumerations

''' <summary>
''' Holds the factor range and distribution shown in the property grid.
''' </summary>
Public Class BasicMultiplicationConstantFactor2
    'Decorator class for use with PropertyGrid

    Implements ICloneable

    ''' <summary>
    ''' Defaults give factors from 1 to 9 with a normal distribution.
    ''' </summary>
    Private _rangeHigh As Integer = 9
    Private _rangeLow As Integer = 1
    Private _distribution As Enumerations.DistributionEnumeration = DistributionEnumeration.Normal

    Public Function Clone() As Object Implements ICloneable.Clone

        Dim obj As BasicMultiplicationConstantFactor2

        ' A shallow copy is complete here because every field is an Integer or an enumeration.
        obj = MemberwiseClone()

        Return obj

    End Function

    'Constructor
    Public Sub New()

    End Sub

    ''' <summary>
    ''' The 0 and 999 bounds are repeated as literals in the range text built in GetProperties;
    ''' change both together.
    ''' </summary>
    <System.ComponentModel.Browsable(True)>
    <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), 0, 999)>
    Public Property RangeHigh As Integer
        Get
            Return _rangeHigh
        End Get
        Set(value As Integer)
            _rangeHigh = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), 0, 999)>
    Public Property RangeLow As Integer
        Get
            Return _rangeLow
        End Get
        Set(value As Integer)
            _rangeLow = value
        End Set
    End Property

    ''' <summary>
    ''' The two labels also set the row height in GetProperties, one line per choice.
    ''' </summary>
    <System.ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAs("Normal", "Balanced")>
    Public Property Distribution As Enumerations.DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(value As Enumerations.DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    ''' <summary>
    ''' Rows bind to this instance by property-name strings, so renaming a property needs the
    ''' matching string changed.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As Global.VisualHint.SmartPropertyGrid.PropertyEnumerator, ByVal subcategoryName As String)
        'Use reflection to get individual properties of this class
        'For each enumerator (propEnum), you must pair it to its corresponding property name on this class
        'For each property that is discovered on this class, add one row to the PropGrid at the current
        '	enumerator (propEnum) position.

        Dim subcategoryEnum As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing
        Dim rangeStr As String

        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        'Add subcategory to PropGrid (it is similar to adding a category but it is indented a bit more than a category)
        subcategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        'Format for comment parameter uses comma format (See "N0" parameter in ToString)
        rangeStr = 0.ToString("N0", System.Globalization.CultureInfo.CurrentCulture) +
                                                                        " to " + 999.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

        'Under the subcategory on the prop grid (level 1), generate 
        'each property (which is on level 1 under the subcategory) for this level in the class
        'Level 1 is similar to the category in private grade level property implementations.

        propEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Range High", Me, "RangeHigh", "")
        ' With N0 in the current culture the text reads "0 to 999"; a bound of 1000 would gain a
        ' group separator, such as "1,000".
        propEnum.Property.Comment = "Sets the high end of the value range. Valid values: " + rangeStr
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Range Low", Me, "RangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. Valid values: " + rangeStr
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'Radio button example: select from a group of alternatives
        propEnum = propGrid.AppendProperty(subcategoryEnum, 3, "Distribution", Me, "Distribution", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New PropertyRadioButtonLook
        ' Two displayed values, so the radio row is two lines tall.
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
        propEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate


    End Sub

End Class
