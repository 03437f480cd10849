' Keeps the value range and distribution used to generate the numbers of a make-sum exercise set,
' with defaults of 1 to 9 and Normal. GetProperties turns these into one sub-category of
' SmartPropertyGrid rows bound to this instance by property name, so grid edits land in the
' setters. Clone returns an independent copy because the fields are two Integers and an
' enumeration value.
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.Enumerations

Public Class MakeSumProperties
    Implements ICloneable
    Private _rangeHigh As Integer = 9
    Private _rangeLow As Integer = 1
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone
    End Function
    ''' <summary>
    ''' The grid is limited to 0 to 9999 by this attribute; the setter accepts any Integer, and
    ''' nothing here keeps RangeLow below RangeHigh.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)> Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)> Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property
    <Browsable(True), PropertyValueDisplayedAs("Normal", "Balanced")> Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    ''' <summary>
    ''' Appends a sub-category under categoryEnum, then three rows. The strings passed as property
    ''' names must match the declarations above for the bindings to refer to them.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim subCategoryEnum As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing

        'MakeSum sub-category
        subCategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)
        ' Built from the same 0 and 9999 as the validator attributes and formatted with N0 in the
        ' current culture, so a US English user reads "0 to 9,999". Edit both places together.
        Dim myRange As String = (0).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & (9999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

        'range high
        propEnum = propGrid.AppendProperty(subCategoryEnum, 1, "Range High", Me, "RangeHigh", "")
        propEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & myRange
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        'range low
        propEnum = propGrid.AppendProperty(subCategoryEnum, 1, "Range Low", Me, "RangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & myRange
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        'distribution
        propEnum = propGrid.AppendProperty(subCategoryEnum, 3, "Distribution", Me, "Distribution", "")
        ' Radio buttons replace a drop-down here. HeightMultiplier is set to the count of
        ' displayed values, giving each distribution choice its own line in the grid.
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New PropertyRadioButtonLook()
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
        propEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    End Sub

End Class
