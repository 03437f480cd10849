' Holds the range limits and number order used when generating divisor values, mirroring the
' dividend settings with a narrower range. Its constructor gives defaults. GetProperties adds a
' subcategory to a SmartPropertyGrid and binds three rows by name to RangeHigh, RangeLow and Order
' on this instance. The validator attributes limit grid edits of the range to -99 to 99, and the
' setters themselves accept any integer. Clone yields an independent copy since all fields are
' value types.
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Stores the values related to the divisor.
''' </summary>
Public Class TableDrillDivisionDivisor
   Implements ICloneable

#Region "Fields"

   Private _rangeHigh As Integer
   Private _rangeLow As Integer
   Private _order As Enumerations.OrderEnumeration

#End Region

#Region "Constructors"

   Public Sub New()
      ' The default range is 1 to 9, within the -99 to 99 validator bounds.
      _rangeHigh = 9
      _rangeLow = 1
      _order = Enumerations.OrderEnumeration.Random
   End Sub

#End Region

#Region "Methods"
#Region "Public"

   ''' <summary>
   ''' Creates a copy.
   ''' </summary>
   ''' <returns></returns>
   Public Function Clone() As Object Implements ICloneable.Clone
      ' All fields are value types, so this shallow copy shares nothing with the source.
      Return MemberwiseClone()
   End Function

   Public Sub GetProperties(propGrid As PropertyGrid, categoryEnum As PropertyEnumerator, subcategoryName As String)
      If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

      Dim subCatEnum As PropertyEnumerator = Nothing
      Dim propEnum As PropertyEnumerator = Nothing

      subCatEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

      Dim range As String = (-99).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " &
                            99.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

      ' Property names are passed as strings, and the grid resolves them on this instance.
      propEnum = propGrid.AppendProperty(subCatEnum, 1, "Range High", Me, "RangeHigh", "")
      propEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & range
      propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

      propEnum = propGrid.AppendProperty(subCatEnum, 1, "Range Low", Me, "RangeLow", "")
      propEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & range
      propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

      propEnum = propGrid.AppendProperty(subCatEnum, 1, "Order", Me, "Order", "")
      ' The drop-down labels come from PropertyValueDisplayedAs on Order below.
      propEnum.Property.Feel = propGrid.GetRegisteredFeel("list")
      propEnum.Property.Comment = "Sets the order of the generated numbers."
      propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
   End Sub

#End Region
#End Region

#Region "Properties"

   ''' <summary>
   ''' Grid edits outside -99 to 99 are rejected by this validator, and direct assignments are not
   ''' checked.
   ''' </summary>
   <Browsable(True),
PropertyValidator(GetType(PropertyValidatorMinMax), -99, 99)>
   Public Property RangeHigh As Integer
      Get
         Return _rangeHigh
      End Get
      Set(value As Integer)
         _rangeHigh = value
      End Set
   End Property

   <Browsable(True),
PropertyValidator(GetType(PropertyValidatorMinMax), -99, 99)>
   Public Property RangeLow As Integer
      Get
         Return _rangeLow
      End Get
      Set(value As Integer)
         _rangeLow = value
      End Set
   End Property

   ''' <summary>
   ''' The three display strings label the enum values shown in the grid's list.
   ''' </summary>
   <Browsable(True),
    PropertyValueDisplayedAs(New String() {"Random", "Ascending", "Descending"})>
   Public Property Order As Enumerations.OrderEnumeration
      Get
         Return _order
      End Get
      Set(value As Enumerations.OrderEnumeration)
         _order = value
      End Set
   End Property
#End Region
End Class
