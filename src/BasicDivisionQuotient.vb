''' <summary>
''' Holds the range and distribution settings used to draw quotients, and shows them as rows in a
''' property grid. All state is value-type fields, so the shallow MemberwiseClone in Clone gives a
''' fully independent copy. GetProperties binds each grid row to a property by its name as a string,
''' so renaming a property also requires changing the matching string there.
''' </summary>
Public Class BasicDivisionQuotient
    Implements ICloneable
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone
    End Function
#Region " Properties "
    ''' <summary>
    ''' The default upper bound is 9; with RangeLow's default of 1, a new instance draws quotients
    ''' from 1 through 9.
    ''' </summary>
    Private _rangeHigh As Integer = 9
    ''' <summary>
    ''' Unlike the divisor, the grid validator here accepts 0 through 999. A quotient of 0 is
    ''' therefore allowed and yields a dividend of 0.
    ''' </summary>
    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 999)>
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal Value As Integer)
            _rangeHigh = Value
        End Set
    End Property
    Private _rangeLow As Integer = 1
    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 999)>
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal Value As Integer)
            _rangeLow = Value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to Normal; the grid shows the two choices as Normal and Balanced.
    ''' </summary>
    Private _distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Normal
    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Normal", "Balanced")>
    Public Property Distribution() As Enumerations.DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal Value As Enumerations.DistributionEnumeration)
            _distribution = Value
        End Set
    End Property
#End Region
    Public Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, subcategoryName As String)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim enumSub As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim eProp As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        ' All three rows go into a new subcategory under categoryEnum, labelled with
        ' subcategoryName, for example Quotient.
        enumSub = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)
        ' Builds the limits text with current-culture digit grouping, for example "0 to 999". It
        ' repeats the validator bounds, so it must change whenever they do.
        Dim validRange As String = 0.ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & 999.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        eProp = propGrid.AppendProperty(enumSub, 1, "Range High", Me, "RangeHigh", "")
        eProp.Property.Comment = "Sets the high end of the value range. Valid values: " & validRange
        eProp.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        eProp = propGrid.AppendProperty(enumSub, 1, "Range Low", Me, "RangeLow", "")
        eProp.Property.Comment = "Sets the low end of the value range. Valid values: " & validRange
        eProp.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        eProp = propGrid.AppendProperty(enumSub, 3, "Distribution", Me, "Distribution", "")
        ' Shows Distribution as radio buttons, with the row height multiplied by the number of
        ' displayed values so each of the two options gets its own line.
        eProp.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        eProp.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        eProp.Property.HeightMultiplier = eProp.Property.Value.GetDisplayedValues.Length
        eProp.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        eProp.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
    End Sub
End Class
