' Holds the switch for limiting sums and the minimum and maximum allowed sum. BasicAddition reads
' Limit to choose between drawing the addends freely and drawing pairs whose sum stays in range,
' and it also uses MaximumSum to clamp both addend ranges. GetProperties shows the switch as a
' checkbox and the two bounds as plain rows; Clone is a member-wise copy.
Option Explicit On
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports VisualHint.SmartPropertyGrid

Public Class BasicAdditionLimitSums
    Implements ICloneable

#Region " Member Declarations "

    ''' <summary>
    ''' Limit starts as False, so by default sums are not restricted, and the 1 to 20 bounds only
    ''' take effect once it is switched on.
    ''' </summary>
    Private _limit As Boolean
    Private _sumMinimum As Integer = 1
    Private _sumMaximum As Integer = 20

#End Region

#Region " Method:  Clone "

    ''' <summary>
    ''' All three fields are value types, so the member-wise copy shares nothing with the original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim limitSums As BasicAdditionLimitSums

        limitSums = DirectCast(MyBase.MemberwiseClone, BasicAdditionLimitSums)

        Return limitSums
    End Function

#End Region

#Region " Properties "

    <System.ComponentModel.Browsable(True), _
        PropertyValueDisplayedAs("", "")> _
    Public Property Limit() As Boolean
        Get
            Return _limit
        End Get
        Set(ByVal Value As Boolean)
            _limit = Value
        End Set
    End Property

    ''' <summary>
    ''' The grid validator keeps the value within 0 to 9999; nothing here keeps MinimumSum at or
    ''' below MaximumSum.
    ''' </summary>
    <System.ComponentModel.Browsable(True), _
        PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)> _
    Public Property MinimumSum() As Integer
        Get
            Return _sumMinimum
        End Get
        Set(ByVal Value As Integer)
            _sumMinimum = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(True), _
        PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)> _
    Public Property MaximumSum() As Integer
        Get
            Return _sumMaximum
        End Get
        Set(ByVal Value As Integer)
            _sumMaximum = Value
        End Set
    End Property

#End Region

#Region " Method:  GetProperties "

    ''' <summary>
    ''' All three rows carry the ExerciseSetGenerate tag, because changing the limits changes how
    ''' pairs are drawn; the checkbox feel and look make Limit appear as a tick box.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, _
                ByVal subcategoryName As String)
        Dim subcategoryEnum As PropertyEnumerator = Nothing
        Dim propertyEnum As PropertyEnumerator = Nothing

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        subcategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)
        propertyEnum = propGrid.AppendProperty(subcategoryEnum, 2, "Apply Limits", Me, "Limit", "")
        propertyEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propertyEnum.Property.Value.Look = New PropertyCheckboxLook
        propertyEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propertyEnum.Property.Comment = "Specifies whether sums are limited based on the selected minimum and maximum. May override settings for addends."
        propertyEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Minimum Sum", Me, "MinimumSum", "")
        propertyEnum.Property.Comment = "Limits sums to the selected minimum. May override settings for addends."
        propertyEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propertyEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Maximum Sum", Me, "MaximumSum", "")
        propertyEnum.Property.Comment = "Limits sums to the selected maximum. May override settings for addends."
        propertyEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    End Sub

#End Region

End Class
