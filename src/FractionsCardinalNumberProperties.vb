' Holds the settings for building fractions from cardinal numbers: whether they are used, how
' results are displayed, and a low and high value range. GetProperties shows the four settings in
' a property grid under a new subcategory, binding each row to this instance by property name and
' tagging it ExerciseSetGenerate. WriteProperties and ReadProperties pass the whole object to
' XmlUtilities under the element name "CardinalNumbers", so both sides must keep that name for
' saved settings to load again.
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.Enumerations

Public Class FractionsCardinalNumberProperties
    Implements ICloneable

    ' Cardinal numbers (pure numbers can be used to generate mixed numbers and stand-alone fractions.
    Private _useCardinalNumbers As Boolean

    'Controls the way generated fractions are formatted.
    Private _displayAs As FractionStyleEnumerationExpanded = FractionStyleEnumerationExpanded.MixedNumber
    ''' <summary>
    ''' The default range is 1 to 9; nothing in this class requires RangeLow to be less than or
    ''' equal to RangeHigh.
    ''' </summary>
    Private _rangeHigh As Integer = 9
    Private _rangeLow As Integer = 1

#Region "ICloneable implementation"
    ''' <summary>
    ''' MemberwiseClone makes a shallow copy, which is fully independent here because every field is
    ''' a Boolean, an enum or an Integer.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function
#End Region
    <Browsable(True)>
    <PropertyValueDisplayedAs("False", "True")>
    Public Property UseCardinalNumbers() As Boolean
        Get
            Return _useCardinalNumbers
        End Get
        Set(ByVal Value As Boolean)
            _useCardinalNumbers = Value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValueDisplayedAs("Mixed Number", "Improper Fraction", "Stand Alone")>
    Public Property DisplayAs() As FractionStyleEnumerationExpanded
        Get
            Return _displayAs
        End Get
        Set(ByVal value As FractionStyleEnumerationExpanded)
            _displayAs = value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)>
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal Value As Integer)
            ' The 1 to 99 limit is applied by the grid's PropertyValidatorMinMax attribute, while
            ' this setter stores whatever value it is given.
            _rangeHigh = Value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)>
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal Value As Integer)
            _rangeLow = Value
        End Set
    End Property

#Region "Grid-related Methods"

    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)
        If propGrid Is Nothing Then Throw New System.ArgumentNullException("propGrid")
        Dim pRounding As PropertyEnumerator = Nothing
        Dim ph As PropertyEnumerator = Nothing
        ' All four rows below are appended under this subcategory, which becomes a child of the
        ' category the caller passes in.
        pRounding = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        'Cardinal number generation.
        ph = propGrid.AppendProperty(pRounding, 2, "Use Cardinal Numbers", Me, NameOf(UseCardinalNumbers), "")
        ph.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        ph.Property.Value.Look = New PropertyCheckboxLook()
        ph.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        ph.Property.Comment = "Specifies whether cardinal numbers are used to generate mixed numbers."

        'Display options.
        ph = propGrid.AppendProperty(pRounding, 3, "Display As", Me, NameOf(DisplayAs), "")
        ph.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        ph.Property.Value.Look = New PropertyRadioButtonLook()
        ' Sets the row height to the number of displayed values so every radio button is visible;
        ' the three labels on DisplayAs make the row three lines tall.
        ph.Property.HeightMultiplier = ph.Property.Value.GetDisplayedValues().Length
        ph.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        ph.Property.Comment = "Determines whether cardinal number values are displayed as mixed numbers or improper fractions."

        'Number range.
        ph = propGrid.AppendProperty(pRounding, 1, "Range High", Me, NameOf(RangeHigh), "")
        ph.Property.Comment = "Sets the high end of the value range. Valid values: 1 to 99."
        ph.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        ph = propGrid.AppendProperty(pRounding, 1, "Range Low", Me, NameOf(RangeLow), "")
        ph.Property.Comment = "Sets the low end of the value range. Valid values: 1 to 99."
        ph.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

    End Sub

#End Region
#Region "Files"
    Public Function WriteProperties(ByVal writer As XmlWriter) As XmlWriter
        If writer IsNot Nothing Then
            writer = XmlUtilities.WriteProperties(writer, Me, "CardinalNumbers")
        End If
        ' When the writer is Nothing, it is returned untouched and nothing is written.
        Return writer
    End Function

    Public Function ReadProperties(ByVal iterator As XPathNodeIterator) As Boolean
        ' Fills the fields from the iterator under the same "CardinalNumbers" name that
        ' WriteProperties uses; this method reports True whenever the call returns without
        ' throwing.
        XmlUtilities.ReadProperties(iterator, Me, "CardinalNumbers", False)
        Return True
    End Function

#End Region
End Class
