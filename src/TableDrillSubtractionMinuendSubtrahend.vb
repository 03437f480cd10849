''' <summary>
''' Hold the settings for the two operands of a table subtraction drill, the minuend and the
''' subtrahend, and expose them for editing in a SmartPropertyGrid. Both classes have the same
''' shape: a low bound, a high bound and an order, each with a default value, plus grid attributes
''' that limit the ranges to -999 through 999. GetProperties adds a subcategory to the grid and
''' binds each property to it by name. Every property is tagged ExerciseSetGenerate. Clone returns a
''' shallow copy, which is enough because every field is a value type.
''' </summary>
Public Class TableDrillSubtractionMinuend
    Implements ICloneable

    Public Sub New()

    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function

    ''' <summary>
    ''' With the default ranges, minuend 10 to 18 and subtrahend 1 to 9, the smallest difference is
    ''' 10 - 9 = 1 and the largest is 18 - 1 = 17. So the defaults never produce a negative or zero
    ''' answer.
    ''' </summary>
    Private _rangeHigh As Integer = 18
    ''' <summary>
    ''' The setters accept any value. The -999 to 999 limit comes only from the grid validator, and
    ''' nothing here checks that RangeLow stays at or below RangeHigh.
    ''' </summary>
    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -999, 999)>
    Public Property RangeHigh As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    Private _rangeLow As Integer = 10
    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -999, 999)>
    Public Property RangeLow As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    Private _order As Enumerations.OrderEnumeration = Enumerations.OrderEnumeration.Random
    ''' <summary>
    ''' These are the labels the grid shows for the Order values.
    ''' </summary>
    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Random", "Ascending", "Descending")>
    Public Property Order As Enumerations.OrderEnumeration
        Get
            Return _order
        End Get
        Set(ByVal value As Enumerations.OrderEnumeration)
            _order = value
        End Set
    End Property

    ''' <summary>
    ''' Throws if there is no grid. The name strings passed to AppendProperty ("RangeHigh",
    ''' "RangeLow", "Order") must match the property names exactly, so renaming a property means
    ''' changing its string here too.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, ByVal subcategoryName As String)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim ts1 As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim ts2 As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        ts1 = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        ' The text follows the current culture's number format with no decimals. Under an English
        ' culture it reads "-999 to 999".
        Dim Caption As String = (-999).ToString("N0", Globalization.CultureInfo.CurrentCulture) & " to " & (999).ToString("N0", Globalization.CultureInfo.CurrentCulture)
        ts2 = propGrid.AppendProperty(ts1, 1, "Range High", Me, "RangeHigh", "")
        ' Only the minuend's help text warns that its range must sit above the subtrahend's range
        ' to avoid negative answers.
        ts2.Property.Comment = "Sets the high end of the value range. Valid values: " & Caption & ". To avoid negative answers, the range for the minuend must be higher than the range for the subtrahend."
        ts2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        ts2 = propGrid.AppendProperty(ts1, 1, "Range Low", Me, "RangeLow", "")
        ts2.Property.Comment = "Sets the low end of the value range. Valid values: " & Caption & ". To avoid negative answers, the range for the minuend must be higher than the range for the subtrahend."
        ts2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        ts2 = propGrid.AppendProperty(ts1, 1, "Order", Me, "Order", "")
        ' The registered "list" feel makes the grid offer Order as a choice from its listed
        ' values.
        ts2.Property.Feel = propGrid.GetRegisteredFeel("list")
        ts2.Property.Comment = "Sets the order of the generated numbers."
        ts2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
    End Sub

End Class

''' <summary>
''' Mirrors the minuend class. It differs only in its default range, 1 to 9, and in help text that
''' leaves out the minuend warning.
''' </summary>
Public Class TableDrillSubtractionSubtrahend
    Implements ICloneable

    Public Sub New()

    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function

    ''' <summary>
    ''' A high default of 9 against the minuend's low default of 10 keeps every default difference
    ''' at 1 or more.
    ''' </summary>
    Private _rangeHigh As Integer = 9
    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -999, 999)>
    Public Property RangeHigh As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    Private _rangeLow As Integer = 1
    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -999, 999)>
    Public Property RangeLow As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    Private _order As Enumerations.OrderEnumeration = Enumerations.OrderEnumeration.Random
    <System.ComponentModel.Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Random", "Ascending", "Descending")>
    Public Property Order As Enumerations.OrderEnumeration
        Get
            Return _order
        End Get
        Set(ByVal value As Enumerations.OrderEnumeration)
            _order = value
        End Set
    End Property

    ''' <summary>
    ''' Performs the same steps as the minuend's GetProperties, so a change to one usually belongs
    ''' in both.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, ByVal subcategoryName As String)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim ts1 As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim ts2 As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        ts1 = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        Dim Caption As String = (-999).ToString("N0", Globalization.CultureInfo.CurrentCulture) & " to " & (999).ToString("N0", Globalization.CultureInfo.CurrentCulture)
        ts2 = propGrid.AppendProperty(ts1, 1, "Range High", Me, "RangeHigh", "")
        ts2.Property.Comment = "Sets the high end of the value range. Valid values: " & Caption

        ts2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        ts2 = propGrid.AppendProperty(ts1, 1, "Range Low", Me, "RangeLow", "")
        ts2.Property.Comment = "Sets the low end of the value range. Valid values: " & Caption

        ts2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        ts2 = propGrid.AppendProperty(ts1, 1, "Order", Me, "Order", "")
        ' Order is again chosen from a list rather than typed.
        ts2.Property.Feel = propGrid.GetRegisteredFeel("list")
        ts2.Property.Comment = "Sets the order of the generated numbers."
        ts2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
    End Sub

End Class
