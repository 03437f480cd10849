''' <summary>
''' Two settings holders keep the value range, distribution choice and rounding flag for the
''' dividend and for the divisor of remainder exercises. A caller makes or clones an instance and
''' then calls GetProperties to publish it into a SmartPropertyGrid. Each grid row is bound back to
''' this object by property name, so edits in the grid land in the private fields. The two classes
''' differ only in their default ranges and the bounds their validators allow. Round is tagged
''' differently from the other three rows.
''' </summary>
Public Class RemaindersDividendProperties
    Implements ICloneable

    ''' <summary>
    ''' The defaults give three-digit dividends, 100 to 999. Neither setter checks that RangeLow
    ''' stays at or below RangeHigh, so any pair of Long values is accepted.
    ''' </summary>
    Private _rangeHigh As Long = 999
    Private _rangeLow As Long = 100
    Private _distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Normal
    Private _round As Boolean


    ''' <summary>
    ''' MemberwiseClone copies all four fields, and each is a value type (Long, enum, Boolean), so
    ''' the clone shares no state with the source.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return MemberwiseClone()
    End Function

    ''' <summary>
    ''' The MinMax validator limits grid edits to plus or minus 9,999,999,999,999. The setter itself
    ''' has no check, so code that assigns RangeHigh directly is not bounded.
    ''' </summary>
    <ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -9999999999999L, 9999999999999L)>
    Public Property RangeHigh As Long
        Get
            Return _rangeHigh
        End Get
        Set(value As Long)
            _rangeHigh = value
        End Set
    End Property

    <ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -9999999999999L, 9999999999999L)>
    Public Property RangeLow As Long
        Get
            Return _rangeLow
        End Get
        Set(value As Long)
            _rangeLow = value
        End Set
    End Property


    ''' <summary>
    ''' The grid shows the two enum values with the labels "Normal" and "Balanced".
    ''' </summary>
    <ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Normal", "Balanced")>
    Public Property Distribution As Enumerations.DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(value As Enumerations.DistributionEnumeration)
            _distribution = value
        End Set
    End Property


    <ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")>
    Public Property Round As Boolean
        Get
            Return _round
        End Get
        Set(value As Boolean)
            _round = value
        End Set
    End Property

    ''' <summary>
    ''' Appends a subcategory under categoryEnum and then four rows bound to Me by the strings
    ''' "RangeHigh", "RangeLow", "Distribution" and "Round". Renaming a property therefore means
    ''' updating the matching string here. A null propGrid is rejected before anything is appended.
    ''' </summary>
    Public Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, subcategoryName As String)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim subCatEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim propEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        subCatEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        ' The help text repeats the validator's literal bounds and is not read from the attribute,
        ' so both must be kept in step. With N0 in an en-US culture this yields
        ' "-9,999,999,999,999 to 9,999,999,999,999".
        Dim rangeString As String = (-9999999999999L).ToString("N0", Globalization.CultureInfo.CurrentCulture) & " to " & 9999999999999L.ToString("N0", Globalization.CultureInfo.CurrentCulture)

        propEnum = propGrid.AppendProperty(subCatEnum, 1, "Range High", Me, "RangeHigh", "")
        propEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeString
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subCatEnum, 1, "Range Low", Me, "RangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeString
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        ' The row height is set to the number of displayed values. With the two labels "Normal"
        ' and "Balanced" that is 2, so both radio buttons are visible.
        propEnum = propGrid.AppendProperty(subCatEnum, 3, "Distribution", Me, "Distribution", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook()
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues().Length
        propEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        ' Round is the only row tagged ExerciseSetUpdate; the three range and distribution rows
        ' carry ExerciseSetGenerate.
        propEnum = propGrid.AppendProperty(subCatEnum, 2, "Round", Me, "Round", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook()
        propEnum.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate

    End Sub

End Class

''' <summary>
''' Holds the same four settings for the divisor and builds the same grid layout. Only the default
''' range (10 to 99) and the validator bounds (plus or minus 99,999) differ.
''' </summary>
Public Class RemaindersDivisorProperties
    Implements ICloneable

    Private _rangeHigh As Long = 99
    Private _rangeLow As Long = 10
    Private _distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Normal
    Private _round As Boolean


    ''' <summary>
    ''' All fields are value types, so the memberwise copy is fully independent of the original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return MemberwiseClone()
    End Function

    ''' <summary>
    ''' The grid accepts plus or minus 99,999 here. Direct assignment in code skips this limit, as
    ''' with the dividend class.
    ''' </summary>
    <ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -99999L, 99999L)>
    Public Property RangeHigh As Long
        Get
            Return _rangeHigh
        End Get
        Set(value As Long)
            _rangeHigh = value
        End Set
    End Property


    <ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -99999L, 99999L)>
    Public Property RangeLow As Long
        Get
            Return _rangeLow
        End Get
        Set(value As Long)
            _rangeLow = value
        End Set
    End Property

    <ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Normal", "Balanced")>
    Public Property Distribution As Enumerations.DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(value As Enumerations.DistributionEnumeration)
            _distribution = value
        End Set
    End Property


    <ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")>
    Public Property Round As Boolean
        Get
            Return _round
        End Get
        Set(value As Boolean)
            _round = value
        End Set
    End Property

    ''' <summary>
    ''' Mirrors the dividend version row for row. Only the range text differs, because it carries
    ''' this class's smaller bounds.
    ''' </summary>
    Public Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, subcategoryName As String)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim subCatEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim propEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        subCatEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        ' These literals are Integer rather than Long, which is enough for the 99,999 bound. In an
        ' en-US culture the text reads "-99,999 to 99,999".
        Dim rangeString As String = (-99999).ToString("N0", Globalization.CultureInfo.CurrentCulture) & " to " & 99999.ToString("N0", Globalization.CultureInfo.CurrentCulture)

        propEnum = propGrid.AppendProperty(subCatEnum, 1, "Range High", Me, "RangeHigh", "")
        propEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeString
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subCatEnum, 1, "Range Low", Me, "RangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeString
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subCatEnum, 3, "Distribution", Me, "Distribution", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook()
        ' The two distribution labels give a height multiplier of 2.
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues().Length
        propEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subCatEnum, 2, "Round", Me, "Round", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook()
        propEnum.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        ' As in the dividend class, Round gets ExerciseSetUpdate while the other rows get
        ' ExerciseSetGenerate.
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate

    End Sub
End Class
