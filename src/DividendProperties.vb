Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Globalization
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Properties.Editors
Imports ZallaLor.MathResourceStudio7.Properties.TypeConverters
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Range, distribution, decimal and rounding settings for the dividend. Defaults are 100 to
''' 999, Normal distribution, "0" decimals and no rounding.
''' </summary>
Public Class DividendProperties : Implements ICloneable
    Private _rangeHigh As Long = 999
    Private _rangeLow As Long = 100
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
    ''' <summary>
    ''' Decimals is kept as text, starting as "0" from CStr(0); its editor and converter work on
    ''' this string.
    ''' </summary>
    Private _decimals As String = CStr(0)
    Private _round As Boolean

    ''' <summary>
    ''' A shallow copy is enough: every field is a Long, an enum, a Boolean or an immutable String,
    ''' so the copy shares nothing mutable.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function

    ''' <summary>
    ''' The validator bounds grid entries to ±9,999,999,999,999; the setter itself stores any Long
    ''' and does not compare it with RangeLow.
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

    ''' <summary>
    ''' Same bounds as RangeHigh; a RangeLow above RangeHigh is not rejected here.
    ''' </summary>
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

    ''' <summary>
    ''' Shows the distribution under the labels Normal and Balanced; their count sets the radio
    ''' list's height in GetProperties.
    ''' </summary>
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
    ''' Edited through EditorDecimals and converted by ConverterGeneric, both working on the string
    ''' value.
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
    ''' Adds a subcategory named subcategoryName under categoryEnum and appends the five settings to
    ''' it; range and distribution are tagged ExerciseSetGenerate, decimals and rounding
    ''' ExerciseSetUpdate.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String, ByVal isCurrency As Boolean)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim subcategoryEnum As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing

        subcategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        ' Builds the range hint from the validator's bounds in the current culture; under en-US it
        ' reads "-9,999,999,999,999 to 9,999,999,999,999", and both range comments use it.
        Dim topText As String = (-9999999999999L).ToString("N0", CultureInfo.CurrentCulture) + " to " + _
            9999999999999L.ToString("N0", CultureInfo.CurrentCulture)

        ' Each AppendProperty binds a grid row to a property of this object by name, so the name
        ' strings must match the property names exactly.
        propEnum = propGrid.AppendProperty(subcategoryEnum, 1, _
            "Range High", Me, "RangeHigh", "")
        propEnum.Property.Comment = "Sets the high end of the value range. " + "Valid values: " + topText
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subcategoryEnum, 1, _
            "Range Low", Me, "RangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. " + "Valid values: " + topText
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subcategoryEnum, 3, _
            "Distribution", Me, "Distribution", "")
        ' Distribution is shown as radio buttons rather than a drop-down.
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New PropertyRadioButtonLook
        ' One row of height per displayed value, two here for Normal and Balanced, so every option
        ' stays visible.
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues().Length
        propEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution " + _
            "of values across the selected range."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subcategoryEnum, 8003, _
            "Decimals", Me, "Decimals", "")
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        propEnum.Property.Comment = "Sets the number of decimal places in each number."
        ' For currency, the decimals row stays visible but cannot be edited.
        If isCurrency Then propGrid.EnableProperty(propEnum, False)

        ' Round appears as a checkbox row; in its comment's example, 289 becoming 200, only the
        ' leading digit is kept.
        propEnum = propGrid.AppendProperty(subcategoryEnum, 2, _
             "Round", Me, "Round", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New PropertyCheckboxLook
        propEnum.Property.Comment = _
            "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
    End Sub

End Class

''' <summary>
''' Range, distribution, decimal and rounding settings for the divisor. Defaults are 2 to 9,
''' Normal distribution, "0" decimals and no rounding.
''' </summary>
Public Class DivisorProperties : Implements ICloneable
    Private _rangeHigh As Long = 9
    Private _rangeLow As Long = 2
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
    ''' <summary>
    ''' As for the dividend, the decimal count is text starting at "0".
    ''' </summary>
    Private _decimals As String = CStr(0)
    Private _round As Boolean

    ''' <summary>
    ''' A shallow copy is enough for the same reason as in DividendProperties: no field holds a
    ''' mutable object.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function

    ''' <summary>
    ''' Grid bounds are ±99,999, far narrower than the dividend's; the setter accepts any Long.
    ''' </summary>
    <Browsable(True)> _
        <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-99999L, 99999L})> _
    Public Property RangeHigh() As Long
        Get
            Return Me._rangeHigh
        End Get
        Set(ByVal value As Long)
            Me._rangeHigh = value
        End Set
    End Property

    ''' <summary>
    ''' No check against RangeHigh happens here; the validator limits each end on its own.
    ''' </summary>
    <Browsable(True)> _
        <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-99999L, 99999L})> _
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
    ''' Appends the same rows as the dividend's GetProperties, but there is no currency flag, so
    ''' Decimals is never disabled for the divisor.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim subcategoryEnum As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing

        subcategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        ' The literals here are Integers rather than Longs, which is enough for ±99,999; under
        ' en-US the hint reads "-99,999 to 99,999".
        Dim topText As String = (-99999).ToString("N0", CultureInfo.CurrentCulture) + " to " + _
            99999.ToString("N0", CultureInfo.CurrentCulture)

        propEnum = propGrid.AppendProperty(subcategoryEnum, 1, _
            "Range High", Me, "RangeHigh", "")
        propEnum.Property.Comment = "Sets the high end of the value range. " + "Valid values: " + topText
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subcategoryEnum, 1, _
            "Range Low", Me, "RangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. " + "Valid values: " + topText
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subcategoryEnum, 3, _
            "Distribution", Me, "Distribution", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New PropertyRadioButtonLook
        ' Gives Distribution the same two-row height as the dividend's.
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues().Length
        propEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution " + _
            "of values across the selected range."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ' Tagged ExerciseSetUpdate rather than ExerciseSetGenerate, like Round below.
        propEnum = propGrid.AppendProperty(subcategoryEnum, 1, _
            "Decimals", Me, "Decimals", "")
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        propEnum.Property.Comment = "Sets the number of decimal places in each number."

        propEnum = propGrid.AppendProperty(subcategoryEnum, 2, _
             "Round", Me, "Round", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New PropertyCheckboxLook
        propEnum.Property.Comment = _
            "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
    End Sub

End Class
