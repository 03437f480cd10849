''' <summary>
''' Holds a low/high value range and a Normal/Balanced distribution choice, and publishes them into
''' a SmartPropertyGrid. GetProperties adds a subcategory under the caller's category and binds
''' three rows to this instance by property name, so grid edits go straight into RangeHigh, RangeLow
''' and Distribution. Clone returns a shallow copy with the same three field values.
''' </summary>
Public Class BasicAdditionConstantAddend1
    Implements ICloneable

#Region "Private member variables"

    ''' <summary>
    ''' Defaults give a range of 1 to 9; the two bounds are set independently of each other.
    ''' </summary>
    Private _rangeHigh As Integer = 9
    Private _rangeLow As Integer = 1
    Private _distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Normal

#End Region

#Region "Clone method"

    ''' <summary>
    ''' MemberwiseClone copies all three fields, and the Integer bounds are copied by value, so
    ''' changing one copy's range leaves the other unchanged.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone

        Dim c As BasicAdditionConstantAddend1 = DirectCast(MemberwiseClone(), BasicAdditionConstantAddend1)

        Return c

    End Function

#End Region

#Region "Public Methods - GetProperties"

    ''' <summary>
    ''' Each row is bound to Me by the property name string, so those strings must match RangeHigh,
    ''' RangeLow and Distribution exactly.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, _
         ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, _
         ByVal subcategoryName As String)

        ' Purpose:
        ' Appends the current MathConstruct object's information to
        ' specified INSTANCE of the property grid.

        ' Throw error if the control is nothing.
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        ' Declare the different levels.
        Dim enumLevelOne As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim enumLevelTwo As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        ' Add the subcategory.
        enumLevelOne = propGrid.AppendSubCategory(categoryEnum, _
            1, subcategoryName)

        ' Declare a string containing the current valid values.
        Dim validValues As String = _
            (0).ToString("N0", Globalization.CultureInfo.CurrentCulture) & _
            " to " & _
            (99999).ToString("N0", Globalization.CultureInfo.CurrentCulture)

        ' Add the properties
        enumLevelTwo = propGrid.AppendProperty(enumLevelOne, 1, _
            "Range High", Me, "RangeHigh", "")

        ' The hint text reuses the 0 and 99999 from the validator attributes; with N0 in an en-US
        ' culture it reads "0 to 99,999", so a bound change must be made in both places.
        enumLevelTwo.Property.Comment = "Sets the high end of the value range. Valid values: " & validValues

        enumLevelTwo.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        enumLevelTwo = propGrid.AppendProperty(enumLevelOne, 1, "Range Low", Me, "RangeLow", "")

        enumLevelTwo.Property.Comment = "Sets the low end of the value range. Valid values: " & validValues

        enumLevelTwo.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate


        enumLevelTwo = propGrid.AppendProperty(enumLevelOne, 3, "Distribution", Me, "Distribution", "")

        enumLevelTwo.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")

        enumLevelTwo.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook

        ' GetDisplayedValues returns the two names from PropertyValueDisplayedAs, so the row is
        ' sized to 2 lines and grows if a name is added.
        enumLevelTwo.Property.HeightMultiplier = enumLevelTwo.Property.Value.GetDisplayedValues().Length
        'For the look to generate correctly, set HeightMultiplier to indicate the number of rows that the property occupies.

        enumLevelTwo.Property.Comment = "Determines whether numbers have a normal or balanced " & _
            "distribution of values across the selected range."

        enumLevelTwo.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

    End Sub

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' The min/max validator limits grid edits to 0 through 99999; the setter itself stores any
    ''' Integer it is given.
    ''' </summary>
    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 99999)> _
Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 99999)> _
Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Normal", "Balanced")> _
    Public Property Distribution() As Enumerations.DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As Enumerations.DistributionEnumeration)
            _distribution = value
        End Set
    End Property
#End Region

End Class
