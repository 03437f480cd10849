' Holds the range and distribution for the second addend and lists them in the property grid the
' same way as the first addend, but with limits of 0 to 9999. Its help texts warn that regrouping
' settings can override these values, because the worksheet rewrites the drawn digits column by
' column and redraws when the result leaves the range.
Imports System.Globalization
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.Enumerations

Public Class BasicAdditionRegroupingAddend2
    Implements ICloneable

    ''' <summary>
    ''' Defaults of 100 to 999 match the first addend, so the default exercises are three-digit plus
    ''' three-digit sums.
    ''' </summary>
    Private _rangeHigh As Integer = 999
    Private _rangeLow As Integer = 100
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal

    ''' <summary>
    ''' Every field is a value type, so MemberwiseClone gives a fully separate copy.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim addend As BasicAdditionRegroupingAddend2
        addend = CType(Me.MemberwiseClone, BasicAdditionRegroupingAddend2)
        Return addend
    End Function

    ''' <summary>
    ''' The grid accepts 0 to 9999. ApplyRegrouping also reads the first digit of this value when it
    ''' redraws a leading second-addend digit that came out as 0.
    ''' </summary>
    <System.ComponentModel.Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True), _
    PropertyValueDisplayedAs("Normal", "Balanced")> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)
        If propGrid Is Nothing Then
            Throw New System.ArgumentNullException("propGrid")
        End If

        Dim subCategory1Enum As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing

        subCategory1Enum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)
        Dim rangeText As String
        ' These limits must match the validator attributes above; current-culture grouping shows
        ' them as, for example, "0 to 9,999".
        rangeText = 0.ToString("N0", CultureInfo.CurrentCulture) & " to " & 9999.ToString("N0", CultureInfo.CurrentCulture)

        propEnum = propGrid.AppendProperty(subCategory1Enum, 1, "Range High", Me, "RangeHigh", "")
        propEnum.Property.Comment = "Sets the high end of the value range. Values may be overridden by regrouping settings. Valid values: " & rangeText
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subCategory1Enum, 1, "Range Low", Me, "RangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. Values may be overridden by regrouping settings. Valid values: " & rangeText
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subCategory1Enum, 3, "Distribution", Me, "Distribution", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New PropertyRadioButtonLook
        ' The row height matches the two displayed choices, so each radio button gets a line.
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues().Length
        propEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range. Values may be overridden by regrouping settings."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    End Sub

End Class
