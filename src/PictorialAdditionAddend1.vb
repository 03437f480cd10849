' Holds a value range, 1 to 9 by default, and shows its low and high ends as two editable
' SmartPropertyGrid rows; there is no distribution setting. Clone returns an independent copy,
' since both fields are Integers.
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.Enumerations

Public Class PictorialAdditionAddend1
    Implements ICloneable
    Private _rangeHigh As Integer = 9
    Private _rangeLow As Integer = 1
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone
    End Function
    ''' <summary>
    ''' Limits here are 1 to 20, much tighter than the 0 to 9999 of the other range settings. The
    ''' setter itself stores any Integer.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 20)> Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 20)> Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    ''' <summary>
    ''' Appends one sub-category containing only the two range rows, each bound to this instance by
    ''' property name and tagged ExerciseSetGenerate.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim subCategoryEnum As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing

        'PictorialAdditionAddend1 sub-category
        subCategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)
        ' Uses the same 1 and 20 as the validators, formatted with N0, and must be kept in step
        ' with them.
        Dim myRange As String = (1).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & (20).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

        'range high
        propEnum = propGrid.AppendProperty(subCategoryEnum, 1, "Range High", Me, "RangeHigh", "")
        propEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & myRange
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        'range low
        propEnum = propGrid.AppendProperty(subCategoryEnum, 1, "Range Low", Me, "RangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & myRange
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    End Sub

End Class
