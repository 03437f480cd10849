' Holds four regrouping choices, one each for the ones, tens, hundreds and thousands columns, and
' all of them default to No. GetProperties publishes them to a SmartPropertyGrid as a subcategory
' of radio-button rows bound to this instance, so edits in the grid land in these properties.
' Clone gives an independent copy of the settings.
Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio7.Enumerations

Public Class BasicAdditionRegroupingProperties
    Implements System.ICloneable

#Region "Constructor"
    Public Sub New()

    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' A shallow copy is enough because every field is an enumeration value, so the copy shares
        ' no state with the original.
        Dim c As BasicAdditionRegroupingProperties = Me.MemberwiseClone
        Return c
    End Function
#End Region

#Region "Properties"

    ''' <summary>
    ''' Backing field for the ones column. Like the other three fields, it stays No until the grid
    ''' or a caller sets it.
    ''' </summary>
    Private _regrouping1 As RegroupingEnumeration = RegroupingEnumeration.No
    <Browsable(True)> _
    Public Property Regrouping1() As RegroupingEnumeration
        Get
            Return _regrouping1
        End Get
        Set(ByVal value As RegroupingEnumeration)
            _regrouping1 = value
        End Set
    End Property

    Private _regrouping10 As RegroupingEnumeration = RegroupingEnumeration.No
    <Browsable(True)> _
    Public Property Regrouping10() As RegroupingEnumeration
        Get
            Return _regrouping10
        End Get
        Set(ByVal value As RegroupingEnumeration)
            _regrouping10 = value
        End Set
    End Property

    Private _regrouping100 As RegroupingEnumeration = RegroupingEnumeration.No
    <Browsable(True)> _
    Public Property Regrouping100() As RegroupingEnumeration
        Get
            Return _regrouping100
        End Get
        Set(ByVal value As RegroupingEnumeration)
            _regrouping100 = value
        End Set
    End Property

    Private _regrouping1000 As RegroupingEnumeration = RegroupingEnumeration.No
    <Browsable(True)> _
    Public Property Regrouping1000() As RegroupingEnumeration
        Get
            Return _regrouping1000
        End Get
        Set(ByVal value As RegroupingEnumeration)
            _regrouping1000 = value
        End Set
    End Property

#End Region

#Region "GetProperties"
    Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, ByVal subcategoryName As String)
        ' The null check runs before anything is appended, so a failed call leaves the grid
        ' unchanged.
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim subcat As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim e As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        subcat = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        ' Each row binds by passing this instance and the property name as a string, so renaming a
        ' property means changing its matching string here.
        e = propGrid.AppendProperty(subcat, 3, "Regrouping on 1s", Me, "Regrouping1", "")
        e.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        e.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        ' Row height follows the number of choices the value displays, so every radio button stays
        ' visible. For example, an enumeration showing three values gives a row three lines tall.
        e.Property.HeightMultiplier = e.Property.Value.GetDisplayedValues().Length
        e.Property.Comment = "Specifies regrouping for the ones column where regrouping is possible. May override range settings for addends."
        e.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ' The tens, hundreds and thousands rows repeat the same setup and differ only in label,
        ' bound property and comment text.
        e = propGrid.AppendProperty(subcat, 3, "Regrouping on 10s", Me, "Regrouping10", "")
        e.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        e.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        e.Property.HeightMultiplier = e.Property.Value.GetDisplayedValues().Length
        e.Property.Comment = "Specifies regrouping for the tens column where regrouping is possible. May override range settings for addends."
        e.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        e = propGrid.AppendProperty(subcat, 3, "Regrouping on 100s", Me, "Regrouping100", "")
        e.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        e.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        e.Property.HeightMultiplier = e.Property.Value.GetDisplayedValues().Length
        e.Property.Comment = "Specifies regrouping for the hundreds column where regrouping is possible. May override range settings for addends."
        e.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        e = propGrid.AppendProperty(subcat, 3, "Regrouping on 1000s", Me, "Regrouping1000", "")
        e.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        e.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        e.Property.HeightMultiplier = e.Property.Value.GetDisplayedValues().Length
        e.Property.Comment = "Specifies regrouping for the thousands column where regrouping is possible. May override range settings for addends."
        e.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

    End Sub
#End Region

End Class
