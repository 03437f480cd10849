' Holds the inclusive range for the second addend of a pictorial addition exercise and exposes it
' for editing in a SmartPropertyGrid. RangeHigh and RangeLow read and write two private integers,
' and GetProperties adds both to a caller-supplied grid category. The grid binds each row to this
' instance by property name, so edits in the grid write straight into these fields.
Imports System.ComponentModel

Public Class PictorialAdditionAddend2
    Implements ICloneable

#Region "Properties"
    ''' <summary>
    ''' The defaults of 9 and 1 both fall inside the 1 to 20 bounds that the validators enforce.
    ''' </summary>
    Private _rangeHigh As Integer = 9
    Private _rangeLow As Integer = 1
#End Region

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' MemberwiseClone copies the two integer fields, so changes to the clone's range do not
        ' affect the original.
        Return CType(Me.MemberwiseClone(), PictorialAdditionAddend2)
    End Function

    <Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 20)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    <Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 20)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    ''' <summary>
    ''' Adds a subcategory under categoryEnum and appends one row for each range end, both bound to
    ''' this object.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, ByVal subcategoryName As String)

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim subcategoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing


        subcategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        'all of the properties
        Dim p As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        Dim message As String
        ' Builds "1 to 20" in the current culture to match the validator bounds; N0 formats
        ' without decimals.
        message = (1).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & _
            (20).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

        ' The string "RangeHigh" must match the property name, or the row will not bind to it.
        p = propGrid.AppendProperty(subcategoryEnum, 1, "Range High", Me, "RangeHigh", "")
        p.Property.Comment = "Sets the high end of the value range. Valid values: " & message
        p.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        p = propGrid.AppendProperty(subcategoryEnum, 1, "Range Low", Me, "RangeLow", "")
        p.Property.Comment = "Sets the low end of the value range. Valid values: " & message
        p.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

    End Sub

End Class
