' Holds the settings for a subtraction exercise: the minuend's range and distribution, the
' subtrahend's range and distribution, and optional limits on the difference. Each class keeps its
' values in private fields with defaults and copies itself with Clone. Each class also publishes
' its settings to a SmartPropertyGrid through GetProperties, which adds one subcategory under the
' given category and appends one row per setting. Each row is bound to this object and a property
' name given as a string, so renaming a property means updating that string too. Every row gets
' the ExerciseSetGenerate tag.
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports VisualHint.SmartPropertyGrid

Public Class BasicSubtractionMinuend

	Implements ICloneable

	''' <summary>
	''' MemberwiseClone copies each field, so the copy's ranges and distribution can be changed
	''' without affecting this instance.
	''' </summary>
	Public Function Clone() As Object Implements ICloneable.Clone
		Return Me.MemberwiseClone()
	End Function

	''' <summary>
	''' The default minuend range is 1 to 18, and the validator allows 0 to 99999. The setters store
	''' any value they are given; bounds come only from the validator attributes.
	''' </summary>
	Private _rangeHigh As Integer = 18
	<System.ComponentModel.Browsable(True)>
	<PropertyValidator(GetType(PropertyValidatorMinMax), 0, 99999)>
	Public Property RangeHigh() As Integer
		Get
			Return Me._rangeHigh
		End Get
		Set
			Me._rangeHigh = Value
		End Set
	End Property

	Private _rangeLow As Integer = 1
	<System.ComponentModel.Browsable(True)>
	<PropertyValidator(GetType(PropertyValidatorMinMax), 0, 99999)>
	Public Property RangeLow() As Integer
		Get
			Return Me._rangeLow
		End Get
		Set
			Me._rangeLow = Value
		End Set
	End Property

	''' <summary>
	''' PropertyValueDisplayedAs gives the grid the labels "Normal" and "Balanced" for the
	''' enumeration's values.
	''' </summary>
	Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
	<System.ComponentModel.Browsable(True)>
	<PropertyValueDisplayedAs("Normal", "Balanced")>
	Public Property Distribution() As DistributionEnumeration
		Get
			Return Me._distribution
		End Get
		Set
			Me._distribution = Value
		End Set
	End Property

	''' <summary>
	''' Throws if propGrid is Nothing before anything is appended. categoryEnum is passed straight
	''' to AppendSubCategory, and the three rows are added beneath the new subcategory in the order
	''' they appear below.
	''' </summary>
	Public Sub GetProperties(propGrid As PropertyGrid, categoryEnum As PropertyEnumerator, subcategoryName As String)
		If (propGrid Is Nothing) Then
			Throw New ArgumentNullException("propGrid")
		End If

		Dim propEnum1 As PropertyEnumerator = Nothing
		Dim propEnum2 As PropertyEnumerator = Nothing

		propEnum1 = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

		' Builds the help text from the same bounds as the validator attributes, formatted with N0
		' in the current culture (for example "0 to 99,999" under en-US). If the attribute bounds
		' change, change this text to match.
		Dim valueRange As String = 0.ToString("N0", Globalization.CultureInfo.CurrentCulture) _
			& " to " & 99999.ToString("N0", Globalization.CultureInfo.CurrentCulture)

		' Range High
		propEnum2 = propGrid.AppendProperty(propEnum1, 1, "Range High", Me, "RangeHigh", "")
		propEnum2.Property.Comment = "Sets the high end of the value range. Valid values: " + valueRange
		' Both range rows and the distribution row get the same tag value.
		propEnum2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		' Range Low
		propEnum2 = propGrid.AppendProperty(propEnum1, 1, "Range Low", Me, "RangeLow", "")
		propEnum2.Property.Comment = "Sets the low end of the value range. Valid values: " + valueRange
		propEnum2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		' Distribution
		propEnum2 = propGrid.AppendProperty(propEnum1, 3, "Distribution", Me, "Distribution", "")
		' Shows the distribution as a group of radio buttons, one per displayed value, instead of
		' a drop-down.
		propEnum2.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		propEnum2.Property.Value.Look = New PropertyRadioButtonLook()
		' Sets the row height from the number of displayed values. With the two labels "Normal"
		' and "Balanced", the row is two lines tall, so each radio button gets its own line.
		propEnum2.Property.HeightMultiplier =
			propEnum2.Property.Value.GetDisplayedValues().Length
		propEnum2.Property.Comment = "Determines whether numbers have a normal or " _
			& "balanced distribution of values across the selected range."
		propEnum2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

	End Sub

End Class

Public Class BasicSubtractionSubtrahend

	Implements ICloneable

	Public Function Clone() As Object Implements ICloneable.Clone
		Return Me.MemberwiseClone()
	End Function

	''' <summary>
	''' The default subtrahend range is 1 to 9, with a validator cap of 9999, lower than the
	''' minuend's cap of 99999.
	''' </summary>
	Private _rangeHigh As Integer = 9
	<System.ComponentModel.Browsable(True)>
	<PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)>
	Public Property RangeHigh() As Integer
		Get
			Return Me._rangeHigh
		End Get
		Set
			Me._rangeHigh = Value
		End Set
	End Property

	Private _rangeLow As Integer = 1
	<System.ComponentModel.Browsable(True)>
	<PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)>
	Public Property RangeLow() As Integer
		Get
			Return Me._rangeLow
		End Get
		Set
			Me._rangeLow = Value
		End Set
	End Property

	Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
	<System.ComponentModel.Browsable(True)>
	<PropertyValueDisplayedAs("Normal", "Balanced")>
	Public Property Distribution() As DistributionEnumeration
		Get
			Return Me._distribution
		End Get
		Set
			Me._distribution = Value
		End Set
	End Property

	''' <summary>
	''' Same layout as the minuend version; only the bounds in the help text differ.
	''' </summary>
	Public Sub GetProperties(propGrid As PropertyGrid, categoryEnum As PropertyEnumerator, subcategoryName As String)
		If (propGrid Is Nothing) Then
			Throw New ArgumentNullException("propGrid")
		End If

		Dim propEnum1 As PropertyEnumerator = Nothing
		Dim propEnum2 As PropertyEnumerator = Nothing

		propEnum1 = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

		' Gives "0 to 9,999" under en-US, matching the 0 to 9999 validator on both range
		' properties.
		Dim valueRange As String = 0.ToString("N0", Globalization.CultureInfo.CurrentCulture) _
			& " to " & 9999.ToString("N0", Globalization.CultureInfo.CurrentCulture)

		' Range High
		propEnum2 = propGrid.AppendProperty(propEnum1, 1, "Range High", Me, "RangeHigh", "")
		propEnum2.Property.Comment = "Sets the high end of the value range. Valid values: " + valueRange
		propEnum2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		' Range Low
		propEnum2 = propGrid.AppendProperty(propEnum1, 1, "Range Low", Me, "RangeLow", "")
		propEnum2.Property.Comment = "Sets the low end of the value range. Valid values: " + valueRange
		propEnum2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		' Distribution
		propEnum2 = propGrid.AppendProperty(propEnum1, 3, "Distribution", Me, "Distribution", "")
		propEnum2.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
		propEnum2.Property.Value.Look = New PropertyRadioButtonLook()
		propEnum2.Property.HeightMultiplier =
			propEnum2.Property.Value.GetDisplayedValues().Length
		propEnum2.Property.Comment = "Determines whether numbers have a normal or " _
			& "balanced distribution of values across the selected range."
		propEnum2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

	End Sub

End Class

Public Class LimitDifferencesProperties

	Implements ICloneable

	Public Function Clone() As Object Implements ICloneable.Clone
		Return Me.MemberwiseClone()
	End Function

	''' <summary>
	''' Limit starts as False, so difference limits are off unless the user turns them on.
	''' </summary>
	Private _limit As Boolean
	<System.ComponentModel.Browsable(True)>
	<PropertyValueDisplayedAs("", "")>
	Public Property Limit() As Boolean
		Get
			Return Me._limit
		End Get
		Set
			Me._limit = Value
		End Set
	End Property

	''' <summary>
	''' The default difference bounds of 1 and 9 match the subtrahend's default range. The setters
	''' do not check that the minimum is no larger than the maximum.
	''' </summary>
	Private _minimumDifference As Integer = 1
	<System.ComponentModel.Browsable(True)>
	<PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)>
	Public Property MinimumDifference() As Integer
		Get
			Return Me._minimumDifference
		End Get
		Set
			Me._minimumDifference = Value
		End Set
	End Property

	Private _maximumDifference As Integer = 9
	<System.ComponentModel.Browsable(True)>
	<PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)>
	Public Property MaximumDifference() As Integer
		Get
			Return Me._maximumDifference
		End Get
		Set
			Me._maximumDifference = Value
		End Set
	End Property

	Public Sub GetProperties(propGrid As PropertyGrid, categoryEnum As PropertyEnumerator, subcategoryName As String)
		If (propGrid Is Nothing) Then
			Throw New ArgumentNullException("propGrid")
		End If

		Dim propEnum1 As PropertyEnumerator = Nothing
		Dim propEnum2 As PropertyEnumerator = Nothing

		' Appends the three rows under one new subcategory, with the on/off switch first.
		propEnum1 = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

		' Limit Differences
		propEnum2 = propGrid.AppendProperty(propEnum1, 2, "Apply Limits", Me, "Limit", "")
		' Shows the Boolean as a checkbox, using the registered "checkbox" feel and a matching
		' look.
		propEnum2.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		propEnum2.Property.Value.Look = New PropertyCheckboxLook()
		propEnum2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
		' This text describes overriding the subtrahend setting. Nothing in this class does that;
		' the class only stores the flag and bounds.
		propEnum2.Property.Comment = "Specifies whether differences are limited " _
		  & "based on the selected minimum and maximum. If the settings for " _
		  & "the minuend and subtrahend do not allow for the limited differences " _
		  & "the setting for the subtrahend will be overridden to ensure the limited differences."

		' Minimum Difference
		propEnum2 = propGrid.AppendProperty(propEnum1, 1, "Minimum Difference", Me, "MinimumDifference", "")
		propEnum2.Property.Comment = "Limits differences to the selected minimum. " _
		  & "If the settings for the minuend and subtrahend do not allow for " _
		  & "the limited differences the setting for the subtrahend will be overridden " _
		  & "to ensure the limited differences."
		propEnum2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

		' Maximum Difference
		propEnum2 = propGrid.AppendProperty(propEnum1, 1, "Maximum Difference", Me, "MaximumDifference", "")
		propEnum2.Property.Comment = "Limits differences to the selected maximum. " _
		  & "If the settings for the minuend and subtrahend do not allow for " _
		  & "the limited differences the setting for the subtrahend will be overridden " _
		  & "to ensure the limited differences."
		propEnum2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

	End Sub

End Class
