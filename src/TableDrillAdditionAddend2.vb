''' <summary>
''' Keeps a low bound of 1, a high bound of 9 and a Random order by default, and shows them on a
''' SmartPropertyGrid for editing. GetProperties binds grid rows to this instance by property name,
''' so an edit in the grid writes straight through the matching setter. Clone returns a memberwise
''' copy that can be edited on its own.
''' </summary>
Public Class TableDrillAdditionAddend2

Implements System.ICloneable

    Private _rangeHigh As Integer = 9
    Private _rangeLow As Integer = 1
    Private _order As Enumerations.OrderEnumeration = Enumerations.OrderEnumeration.Random

    ''' <summary>
    ''' A shallow copy is enough because the class holds only the two Integer bounds and the order
    ''' value.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function

    ''' <summary>
    ''' The grid enforces -999 to 999 through this attribute, but a direct assignment from code is
    ''' not limited.
    ''' </summary>
    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -999, 999)>
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -999, 999)>
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    ''' <summary>
    ''' The grid shows the order values as Random, Ascending and Descending, together with the list
    ''' feel set in GetProperties.
    ''' </summary>
    <System.ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs(New String() {"Random", "Ascending", "Descending"})>
    Public Property Order() As Enumerations.OrderEnumeration
        Get
            Return _order
        End Get
        Set(ByVal value As Enumerations.OrderEnumeration)
            _order = value
        End Set
    End Property


    ''' <summary>
    ''' Creates a subcategory named subcategoryName under categoryEnum and then appends the three
    ''' bound rows, each tagged ExerciseSetGenerate.
    ''' </summary>
    Public Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid,
                             categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator,
                             subcategoryName As String)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim subcat As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim propEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        subcat = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        ' Uses the current culture's number format, so the range in the help text uses local digit
        ' grouping and signs.
        Dim strRange As String = CInt(-999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " &
                                 CInt(999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

        propEnum = propGrid.AppendProperty(subcat, 1, "Range High", Me, "RangeHigh", "")
        propEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & strRange
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subcat, 1, "Range Low", Me, "RangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & strRange
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subcat, 1, "Order", Me, "Order", "")
        ' The list feel turns the Order row into a drop-down of the labels given by the attribute.
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("list")
        propEnum.Property.Comment = "Sets the order of the generated numbers."
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

    End Sub

End Class
