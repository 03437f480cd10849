' Holds the second addend's range and distribution, used by BasicAddition for the second number of
' each pair. It follows the same pattern as the first addend's settings: default range 1 to 9, a
' member-wise Clone, and three grid rows tagged ExerciseSetGenerate. The allowed range here is 0
' to 9999 instead of 0 to 99999.
Option Explicit On
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports VisualHint.SmartPropertyGrid

Public Class BasicAdditionAddend2
    Implements ICloneable

#Region " Member Declarations "

    ''' <summary>
    ''' The setters accept any Integer; only the grid validator enforces 0 to 9999, and RangeLow may
    ''' be set above RangeHigh.
    ''' </summary>
    Private _rangeHigh As Integer = 9
    Private _rangeLow As Integer = 1
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal

#End Region

#Region " Method:  Clone "

    ''' <summary>
    ''' Every field is a value type, so a member-wise copy fully separates the clone from the
    ''' original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim addend As BasicAdditionAddend2

        addend = DirectCast(MyBase.MemberwiseClone, BasicAdditionAddend2)

        Return addend
    End Function

#End Region

#Region " Properties "

    <System.ComponentModel.Browsable(True), _
        PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal Value As Integer)
            _rangeHigh = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(True), _
        PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal Value As Integer)
            _rangeLow = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(True), _
        PropertyValueDisplayedAs("Normal", "Balanced")> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal Value As DistributionEnumeration)
            _distribution = Value
        End Set
    End Property

#End Region

#Region " Method:  GetProperties "

    ''' <summary>
    ''' The range text in the comments is built from the same 0 and 9999 bounds that the validator
    ''' attributes declare, so the two must be changed together.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, _
                ByVal subcategoryName As String)
        Dim subcategoryEnum As PropertyEnumerator = Nothing
        Dim propertyEnum As PropertyEnumerator = Nothing
        Dim rangeText As String

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        subcategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)
        rangeText = 0.ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & _
            " to " & 9999.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        propertyEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Range High", Me, "RangeHigh", "")
        propertyEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeText
        propertyEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propertyEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Range Low", Me, "RangeLow", "")
        propertyEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeText
        propertyEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propertyEnum = propGrid.AppendProperty(subcategoryEnum, 3, "Distribution", Me, "Distribution", "")
        propertyEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propertyEnum.Property.Value.Look = New PropertyRadioButtonLook
        ' The height follows the number of displayed distribution values, so both radio buttons
        ' fit in the row.
        propertyEnum.Property.HeightMultiplier = propertyEnum.Property.Value.GetDisplayedValues.Length
        propertyEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        propertyEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    End Sub

#End Region

End Class
