' Holds the optional limits on the sums of pictorial addition exercises and shows them in a
' SmartPropertyGrid. Limit is a flag that switches the limits on, and MinimumSum and MaximumSum
' hold the bounds. GetProperties adds all three to a caller-supplied category, bound to this
' instance by property name. Every row is tagged ExerciseSetGenerate, and the grid comments say
' these limits may override the addend settings.
Imports System.ComponentModel

Public Class PictorialAdditionLimitSums
    Implements ICloneable

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' MemberwiseClone copies the boolean and the two integers, so the clone can be changed
        ' without affecting the original.
        Return CType(Me.MemberwiseClone(), PictorialAdditionLimitSums)
    End Function

    ''' <summary>
    ''' Passing empty strings to PropertyValueDisplayedAs leaves the checkbox without text labels
    ''' for the true and false values.
    ''' </summary>
    <Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
 Public Property Limit() As Boolean
        Get
            Return _limit
        End Get
        Set(ByVal value As Boolean)
            _limit = value
        End Set
    End Property
    ''' <summary>
    ''' This flag has no initializer, so it starts as False and the sum limits are off until the
    ''' flag is turned on.
    ''' </summary>
    Private _limit As Boolean


    <Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 20)> _
Public Property MinimumSum() As Integer
        Get
            Return _sumMinimum
        End Get
        Set(ByVal value As Integer)
            _sumMinimum = value
        End Set
    End Property
    ''' <summary>
    ''' The defaults of 1 and 20 cover the whole validator range, so turning on the limits without
    ''' changing them allows every sum from 1 to 20.
    ''' </summary>
    Private _sumMinimum As Integer = 1


    <Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 20)> _
    Public Property MaximumSum() As Integer
        Get
            Return _sumMaximum
        End Get
        Set(ByVal value As Integer)
            _sumMaximum = value
        End Set
    End Property
    Private _sumMaximum As Integer = 20

    ''' <summary>
    ''' Throws ArgumentNullException when propGrid is Nothing, before anything is added to the grid.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, ByVal subcategoryName As String)

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim subcategoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        subcategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        'all of the properties
        Dim p As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        p = propGrid.AppendProperty(subcategoryEnum, 2, "Apply Limits", Me, "Limit", "")
        ' The registered "checkbox" feel and the checkbox look together show this boolean as a
        ' clickable box in place of a text value.
        p.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        p.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        p.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        p.Property.Comment = "Specifies whether sums are limited based on the selected minimum and maximum. May override settings for addends."

        ' The string "MinimumSum" must match the property name exactly, or the row will not bind
        ' to it.
        p = propGrid.AppendProperty(subcategoryEnum, 1, "Minimum Sum", Me, "MinimumSum", "")
        p.Property.Comment = "Limits sums to the selected minimum. May override settings for addends."
        p.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        p = propGrid.AppendProperty(subcategoryEnum, 1, "Maximum Sum", Me, "MaximumSum", "")
        p.Property.Comment = "Limits sums to the selected maximum. May override settings for addends."
        p.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
    End Sub

End Class
