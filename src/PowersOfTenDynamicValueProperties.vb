' Holds the value-range settings for one set of exercise numbers and shows them in a
' SmartPropertyGrid. GetProperties appends a subcategory whose rows bind by name to this
' instance's properties, except Currency, which binds to the parent object. Range, distribution
' and decimals rows carry the ExerciseSetGenerate tag, while Currency and Round carry
' ExerciseSetUpdate, so the grid's consumer can tell the two kinds of edit apart. Clone gives an
' independent copy because every field is a value type or an immutable String.
Imports VisualHint.SmartPropertyGrid

Public Class PowersOfTenDynamicValueProperties
	Implements ICloneable

#Region "Public properties"
	''' <summary>
	''' The validator limits both range ends to ±9999999999999, and GetProperties repeats the same
	''' bounds in its comment text, so changing one means changing the other.
	''' </summary>
	<System.ComponentModel.Browsable(True),
	PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-9999999999999L, 9999999999999L})>
	Public Property RangeHigh As Long = 99

	<System.ComponentModel.Browsable(True),
	PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-9999999999999L, 9999999999999L})>
	Public Property RangeLow As Long = 10

	''' <summary>
	''' The labels follow the enumeration order, Normal then Balanced, and their count also sets the
	''' height of the Distribution row.
	''' </summary>
	<System.ComponentModel.Browsable(True),
	PropertyValueDisplayedAs(New String() {"Normal", "Balanced"})>
	Public Property Distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Normal

	<System.ComponentModel.Browsable(True),
	System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)),
	System.ComponentModel.Editor(GetType(Properties.Editors.EditorDecimals), GetType(System.Drawing.Design.UITypeEditor))>
	Public Property Decimals() As String = 0

	''' <summary>
	''' Both labels are empty, which leaves the checkbox with no text beside it.
	''' </summary>
	<System.ComponentModel.Browsable(True),
	PropertyValueDisplayedAs(New String() {"", ""})>
	Public Property Round As Boolean
#End Region

#Region "Public methods"
	Public Function Clone() As Object Implements ICloneable.Clone
		Return MemberwiseClone()
	End Function

	''' <summary>
	''' Each AppendProperty call binds a row to the given object through a property name string, so
	''' renaming a property needs the matching string changed here.
	''' </summary>
	Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String, myParent As AdvancedMultiplicationPowers)
		If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

		Dim valueRangeSubcategoryEnum As PropertyEnumerator = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)
		Dim propertyEnum As PropertyEnumerator

		' With en-US culture this reads "-9,999,999,999,999 to 9,999,999,999,999", and the
		' separators follow the user's culture.
		Dim valueRangeRestriction As String = (-9999999999999L).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & 9999999999999L.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

		propertyEnum = propGrid.AppendProperty(valueRangeSubcategoryEnum, 1, "Range High", Me, "RangeHigh", "")
		With propertyEnum.Property
			.Comment = "Sets the high end of the value range. Valid values: " & valueRangeRestriction
			.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
		End With

		propertyEnum = propGrid.AppendProperty(valueRangeSubcategoryEnum, 1, "Range Low", Me, "RangeLow", "")
		With propertyEnum.Property
			.Comment = "Sets the low end of the value range. Valid values: " & valueRangeRestriction
			.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
		End With

		propertyEnum = propGrid.AppendProperty(valueRangeSubcategoryEnum, 3, "Distribution", Me, "Distribution", "")
		With propertyEnum.Property
			.Feel = propGrid.GetRegisteredFeel("radiobutton")
			.Value.Look = New PropertyRadioButtonLook
			' Two displayed values make the row two lines tall, one line per radio button.
			.HeightMultiplier = .Value.GetDisplayedValues().Length
			.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
			.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
		End With

		propertyEnum = propGrid.AppendProperty(valueRangeSubcategoryEnum, 8001, "Decimals", Me, "Decimals", "")
		With propertyEnum.Property
			.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
			.Comment = "Sets the number of decimal places in each number."
		End With

		' Currency is read only while the grid is built, so Decimals keeps this enabled state
		' until GetProperties runs again. The check comes before the Currency row is appended so
		' that propertyEnum still points at the Decimals row.
		If myParent.Currency Then

			propGrid.EnableProperty(propertyEnum, False)
		End If

		' Bound to myParent rather than Me, so this row edits the parent's Currency setting
		' instead of a field of this class.
		propertyEnum = propGrid.AppendProperty(valueRangeSubcategoryEnum, 6, "Currency", myParent, "Currency", "")
		With propertyEnum.Property
			.Feel = propGrid.GetRegisteredFeel("checkbox")
			.Value.Look = New PropertyCheckboxLook
			.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
			.Comment = "Determines whether numbers are formatted as currency."
		End With

		propertyEnum = propGrid.AppendProperty(valueRangeSubcategoryEnum, 2, "Round", Me, "Round", "")
		With propertyEnum.Property
			.Feel = propGrid.GetRegisteredFeel("checkbox")
			.Value.Look = New PropertyCheckboxLook
			.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
			.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
		End With
	End Sub
#End Region
End Class
