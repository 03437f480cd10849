' Holds the settings for the first number of each multiplication exercise: range, distribution,
' decimal places and rounding. It also adds them to a property grid as one subcategory. The
' validator bounds on both range properties and the valid-values text shown in the grid use the
' same limits, so they must change together. Clone is a field-by-field copy, which gives an
' independent object because every field is a value type or an immutable string.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Globalization
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Properties.Editors
Imports ZallaLor.MathResourceStudio7.Properties.TypeConverters
Imports VisualHint.SmartPropertyGrid

Public Class MultiplicandProperties : Implements ICloneable
    ''' <summary>
    ''' Defaults give numbers from 10 to 99 with normal distribution, zero decimals and no rounding.
    ''' </summary>
    Private _rangeHigh As Long = 99
    Private _rangeLow As Long = 10
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
    Private _decimals As String = CStr(0)
    Private _round As Boolean

    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function

    ''' <summary>
    ''' The grid rejects values beyond plus or minus 9,999,999,999,999, which is far narrower than
    ''' what Long allows.
    ''' </summary>
    <Browsable(True)> _
        <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-9999999999999L, 9999999999999L})> _
    Public Property RangeHigh() As Long
        Get
            Return Me._rangeHigh
        End Get
        Set(ByVal value As Long)
            Me._rangeHigh = value
        End Set
    End Property

    <Browsable(True)> _
        <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-9999999999999L, 9999999999999L})> _
    Public Property RangeLow() As Long
        Get
            Return Me._rangeLow
        End Get
        Set(ByVal value As Long)
            Me._rangeLow = value
        End Set
    End Property

    <Browsable(True)> _
    <PropertyValueDisplayedAs(New String() {"Normal", "Balanced"})> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return Me._distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            Me._distribution = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as a string and edited through a custom decimals editor. AdvancedMultiplication
    ''' expands it into per-number decimal counts.
    ''' </summary>
    <Browsable(True)> _
    <TypeConverter(GetType(ConverterGeneric))> _
    <Editor(GetType(EditorDecimals), GetType(UITypeEditor))> _
    Public Property Decimals() As String
        Get
            Return Me._decimals
        End Get
        Set(ByVal value As String)
            Me._decimals = value
        End Set
    End Property

    <PropertyValueDisplayedAs(New String() {"", ""})> _
    <Browsable(True)> _
    Public Property Round() As Boolean
        Get
            Return Me._round
        End Get
        Set(ByVal value As Boolean)
            Me._round = value
        End Set
    End Property

    ''' <summary>
    ''' Adds a subcategory under categoryEnum and binds each row to a property of this object by its
    ''' name string, so renaming a property means updating the matching string here.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String, ByVal isCurrency As Boolean)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        ' Create properties
        Dim subcategoryEnum As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing

        subcategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        ' Create tooltip
        Dim topText As String = (-9999999999999L).ToString("N0", CultureInfo.CurrentCulture) + " to " + _
            9999999999999L.ToString("N0", CultureInfo.CurrentCulture)

        ' Append primary properties
        propEnum = propGrid.AppendProperty(subcategoryEnum, 1, _
            "Range High", Me, "RangeHigh", "")
        ' topText shows the validator limits with thousands separators in the current culture, for
        ' example -9,999,999,999,999 to 9,999,999,999,999 under en-US.
        propEnum.Property.Comment = "Sets the high end of the value range. " + "Valid values: " + topText
        ' Range and distribution rows are tagged ExerciseSetGenerate, and Decimals and Round are
        ' tagged ExerciseSetUpdate. This matches AdvancedMultiplication, where only the first two
        ' feed GenerateNewData.
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subcategoryEnum, 1, _
            "Range Low", Me, "RangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. " + "Valid values: " + topText
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subcategoryEnum, 3, _
            "Distribution", Me, "Distribution", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New PropertyRadioButtonLook
        ' Sizes the row to the number of displayed choices, two here (Normal and Balanced), so
        ' both radio buttons fit.
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues().Length
        propEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution " + _
            "of values across the selected range."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subcategoryEnum, 8003, _
            "Decimals", Me, "Decimals", "")
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        propEnum.Property.Comment = "Sets the number of decimal places in each number."
        ' With currency on, the multiplicand's decimal places are fixed at 2, so this row would
        ' have no effect and is disabled.
        If isCurrency Then propGrid.EnableProperty(propEnum, False)

        propEnum = propGrid.AppendProperty(subcategoryEnum, 2, _
             "Round", Me, "Round", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New PropertyCheckboxLook
        propEnum.Property.Comment = _
            "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
    End Sub

End Class
