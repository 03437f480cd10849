' Holds the subtrahend's settings: a value range (100 to 999 by default) and a Normal or Balanced
' distribution. BasicSubtractionRegrouping reads them when it generates pairs. It also adds them
' to a property grid as a named subcategory under the category it is given.
Option Strict On
Option Explicit On
Imports VisualHint.SmartPropertyGrid

Public Class BasicSubtractionRegroupingSubtrahend
    Implements ICloneable
    ''' <summary>
    ''' The validator attributes limit both ends to 0 through 9999 in the grid; the generator passes
    ''' the pair through NumberSet.CheckMinValue before use, and the first digit of RangeHigh also
    ''' bounds a replaced leading subtrahend digit.
    ''' </summary>
    Private _rangeHigh As Integer = 999
    Private _rangeLow As Integer = 100
    Private _distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Normal


    ''' <summary>
    ''' A shallow copy is enough because all three fields are value types, so the clone shares no
    ''' state with the original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return MemberwiseClone()
    End Function

    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 9999)>
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 9999)>
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute({"Normal", "Balanced"})>
    Public Property Distribution() As Enumerations.DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As Enumerations.DistributionEnumeration)
            _distribution = value
        End Set
    End Property
    ''' <summary>
    ''' Adds a subcategory named by the caller under categoryEnum, so the same code serves any
    ''' parent category; propGrid must not be Nothing.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim secondaryEnum As PropertyEnumerator = Nothing
        Dim append As PropertyEnumerator = Nothing
        secondaryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)


        ' The limits shown in the comment text are formatted for the current culture, e.g. 0 to
        ' 9,999 under English (United States), matching the validator's 0 to 9999.
        Dim v1 As String = 0.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        Dim v2 As String = 9999.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
        Dim rangeValues As String = v1 & " to " & v2
        append = propGrid.AppendProperty(secondaryEnum, 1, "Range High", Me, "RangeHigh", "")
        append.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeValues
        append.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        append = propGrid.AppendProperty(secondaryEnum, 1, "Range Low", Me, "RangeLow", "")
        append.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeValues
        append.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        append = propGrid.AppendProperty(secondaryEnum, 3, "Distribution", Me, "Distribution", "")
        append.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        append.Property.Value.Look = New PropertyRadioButtonLook()
        ' Row height follows the count of displayed values, so both distribution choices show as
        ' radio buttons at once.
        append.Property.HeightMultiplier = append.Property.Value.GetDisplayedValues.Length
        append.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        append.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

    End Sub

End Class
