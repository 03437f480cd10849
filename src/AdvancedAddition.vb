''' <summary>
''' Builds, adjusts and saves a worksheet of two-number addition exercises. GenerateNewData fills
''' NumberSet with one two-number group per exercise, using the ranges and distributions in Addend1
''' and Addend2. CreateExercises then wraps each group in an AdvancedAdditionExercise and computes
''' its solution. SetRounding, SetDecimalPlaces and SetFormatting rework the same groups, and they
''' rely on Numbers(0) being addend 1 and Numbers(1) being addend 2. Settings and exercises go to
''' XML in a fixed section order that the Read methods follow, and Clone copies NumberSet and both
''' addend objects so a copy can be edited on its own.
''' </summary>
Public Class AdvancedAddition
    Inherits AdvancedOperations

#Region " Properties "

#Region " Properties: New "

    ''' <summary>
    ''' Settings for the first number of every group (Numbers(0)); GenerateNewData reads its range
    ''' and distribution, SetRounding reads Round, and Clone replaces this instance with a copy.
    ''' </summary>
    Private _addend1 As New Addend1Properties

    Public Property Addend1() As Addend1Properties
        Get
            Return _addend1
        End Get
        Set(ByVal value As Addend1Properties)
            _addend1 = value
        End Set
    End Property

    ''' <summary>
    ''' Settings for the second number of every group (Numbers(1)), used in the same places as
    ''' _addend1.
    ''' </summary>
    Private _addend2 As New Addend2Properties

    Public Property Addend2() As Addend2Properties
        Get
            Return _addend2
        End Get
        Set(ByVal value As Addend2Properties)
            _addend2 = value
        End Set
    End Property

    ''' <summary>
    ''' Decimals is kept as text and handed to MyMath.Utilities.GetDecimalPlaces in
    ''' SetDecimalPlaces; the Integer default 0 is converted to a String here. It is ignored
    ''' whenever Currency is True.
    ''' </summary>
    Private _decimals As String = 0

    <ComponentModel.Browsable(True)> _
    <ComponentModel.TypeConverterAttribute(GetType(Properties.TypeConverters.ConverterGeneric))> _
    <ComponentModel.Editor(GetType(Properties.Editors.EditorDecimals), GetType(Drawing.Design.UITypeEditor))> _
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal value As String)
            _decimals = value
        End Set
    End Property

    ''' <summary>
    ''' When True, SetDecimalPlaces forces two places, SetFormatting applies currency formatting,
    ''' and GetProperties disables the Decimals row.
    ''' </summary>
    Private _currency As Boolean

    <ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
    Public Property Currency() As Boolean
        Get
            Return _currency
        End Get
        Set(ByVal value As Boolean)
            _currency = value
        End Set
    End Property

#End Region

#End Region

#Region "SmartPropertyGrid"

    ''' <summary>
    ''' Lays out the grid: base secondary properties supply the category, this class appends
    ''' Currency and Decimals, each addend appends its own subcategory, and GetFinalProperties
    ''' finishes the grid. Currency and Decimals carry ExerciseSetUpdate, while the addend ranges
    ''' carry ExerciseSetGenerate.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)

        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim category As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim pe As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        'Get primary and secondary properties.
        category = GetSecondaryProperties(propGrid)

        'Append this class's properties.

        'Currency
        pe = propGrid.AppendProperty(category, 6, "Currency", Me, "Currency", "")
        ' A checkbox feel together with a checkbox look makes the Boolean show as a tick box
        ' rather than as text.
        pe.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pe.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        pe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        pe.Property.Comment = "Determines whether exercises are formatted as currency."

        'Decimals
        pe = propGrid.AppendProperty(category, 8001, "Decimals", Me, "Decimals", "")
        pe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        pe.Property.Comment = "Sets the number of decimal places in each number."
        ' Currency is checked only while the grid is built, so the Decimals row stays as it was
        ' set here until GetProperties runs again.
        If Currency = True Then
            propGrid.EnableProperty(pe, False)
        End If

        'Addend1
        Addend1.GetProperties(propGrid, category, "Addend 1")

        'Addend2
        Addend2.GetProperties(propGrid, category, "Addend 2")


        'Get rest of properties.
        GetFinalProperties(propGrid)

    End Sub

#End Region

#Region " Constructors "

    ''' <summary>
    ''' ElementName must be set first: GetSetReferenceIsActive looks it up, and WriteElement uses it
    ''' as the XML element name.
    ''' </summary>
    Public Sub New()
        ElementName = "AdvancedAddition"
        Name = "Advanced Addition"
        IsActiveActivity = FormWorkspace.GetSetReferenceIsActive(ElementName)
        Instructions.Text = My.Resources.InstructionsAddition
        Title.Text = Name
        HasAnswerBank = True
    End Sub

#End Region

#Region " MultipledExercise "

    ''' <summary>
    ''' Clears NumberSet and adds NumberOfExercises groups of two blank Numbers.
    ''' GenerateNumberPairs2 then fills their values and returns how many duplicates it made. With
    ''' NumberOfExercises at 0, the loop runs 0 To -1 and creates no groups.
    ''' </summary>
    Public Overrides Sub GenerateNewData()

        'Create elements.
        NumberSet.Groups.Clear()
        For e = 0 To NumberOfExercises - 1
            'Create number groups and add elements.
            Dim numbergroup As New MyMath.NumberGroup
            Dim number As MyMath.Number
            'Add number 1.
            number = New MyMath.Number
            numbergroup.Numbers.Add(number)
            'Add number 2.
            number = New MyMath.Number
            numbergroup.Numbers.Add(number)
            'Add number group to NumberSet.
            NumberSet.Groups.Add(numbergroup)
        Next

        'Add values to elements.
        'Must use phantom number groups variables each time so with new spiraling algorithm.
        DuplicateCount = NumberSet.GenerateNumberPairs2(Addend1.RangeLow, Addend1.RangeHigh, Addend1.Distribution, Addend2.RangeLow, Addend2.RangeHigh, Addend2.Distribution)
        ' ShowDuplicates is only ever switched on here; a later run with no duplicates leaves it
        ' as it was.
        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds Items from scratch with one exercise per group. ExerciseIndex equals the group's
    ''' position, so EditItem can update the answer bank entry at that same index.
    ''' </summary>
    Public Overrides Sub CreateExercises()

        'Clear list.
        Items.Clear()

        'Create exercises.
        For counter As Integer = 0 To NumberSet.Groups.Count - 1
            Dim exercise As New AdvancedAdditionExercise(NumberSet.Groups(counter))
            exercise.CalculateSolution()
            exercise.ExerciseIndex = counter
            Items.Add(exercise)
        Next

    End Sub

#End Region

#Region " SubmittedProperties "

    ''' <summary>
    ''' Assigns decimal places to every number. Vertical layout takes one entry per group from the
    ''' array, so both addends share the same places; horizontal layout takes one entry per number.
    ''' With 3 groups, vertical reads three entries and horizontal reads six.
    ''' </summary>
    Public Overrides Sub SetDecimalPlaces()

        Dim unGroup As MyMath.NumberGroup
        Dim num As MyMath.Number
        Dim places As Integer
        Dim decimalArray() As Integer = MyMath.Utilities.GetDecimalPlaces(Me.Decimals, 100)

        ' Currency wins outright: every number gets 2 places, and the method returns before
        ' VerticalOrientation is touched.
        If Currency = True Then
            For Each unGroup In NumberSet.Groups
                For Each num In unGroup.Numbers
                    num.DecimalPlaces = 2
                Next
            Next
            Exit Sub
        End If

        If Orientation = Enumerations.OrientationEnumeration.Vertical Then
            For Each unGroup In NumberSet.Groups
                unGroup.VerticalOrientation = True
                ' GetDecimalCounter is called once per group here, so each entry chosen applies to
                ' both numbers in that group.
                places = decimalArray(MyMath.Utilities.GetDecimalCounter())
                For Each num In unGroup.Numbers
                    num.DecimalPlaces = places
                Next
            Next
        Else
            For Each unGroup In NumberSet.Groups
                unGroup.VerticalOrientation = False
                For Each num In unGroup.Numbers
                    ' Here GetDecimalCounter is called once per number, so the two addends of one
                    ' group can get different places.
                    num.DecimalPlaces = decimalArray(MyMath.Utilities.GetDecimalCounter())
                Next
            Next
        End If

    End Sub

    ''' <summary>
    ''' ModifiedValue is always recomputed from GeneratedValue, so turning Round off restores the
    ''' generated value instead of keeping an earlier rounded one. Index 0 follows Addend1.Round and
    ''' index 1 follows Addend2.Round.
    ''' </summary>
    Public Overrides Sub SetRounding()

        Dim unGroup As MyMath.NumberGroup
        For Each unGroup In NumberSet.Groups
            If Addend1.Round = True Then
                unGroup.Numbers(0).ModifiedValue = MyMath.Utilities.RoundToHighestValue(unGroup.Numbers(0).GeneratedValue)
                unGroup.Numbers(0).Rounded = True
            Else
                unGroup.Numbers(0).ModifiedValue = unGroup.Numbers(0).GeneratedValue
                unGroup.Numbers(0).Rounded = False
            End If
            If Addend2.Round = True Then
                unGroup.Numbers(1).ModifiedValue = MyMath.Utilities.RoundToHighestValue(unGroup.Numbers(1).GeneratedValue)
                unGroup.Numbers(1).Rounded = True
            Else
                unGroup.Numbers(1).ModifiedValue = unGroup.Numbers(1).GeneratedValue
                unGroup.Numbers(1).Rounded = False
            End If
        Next

    End Sub


    ''' <summary>
    ''' Padding is switched on for both numbers in every case. With Currency off, neither number
    ''' gets the currency flag; with Currency on, the next loop decides per layout.
    ''' </summary>
    Public Overrides Sub SetFormatting()

        Dim nuGroup As MyMath.NumberGroup

        'Normal Formatting.
        If Not Currency Then
            For Each nuGroup In NumberSet.Groups
                nuGroup.Numbers(0).DecimalPadding = True
                nuGroup.Numbers(0).Currency = False
                nuGroup.Numbers(0).SetDecimalFormatting()
                nuGroup.Numbers(1).DecimalPadding = True
                nuGroup.Numbers(1).Currency = False
                nuGroup.Numbers(1).SetDecimalFormatting()
            Next
            Exit Sub
        End If

        'Currency.
        For Each nuGroup In NumberSet.Groups
            nuGroup.Numbers(0).DecimalPadding = True
            nuGroup.Numbers(0).Currency = True
            nuGroup.Numbers(0).SetDecimalFormatting()
            ' In vertical layout only the first addend carries the currency flag; in horizontal
            ' layout both addends do.
            If Orientation = Enumerations.OrientationEnumeration.Vertical Then
                nuGroup.Numbers(1).DecimalPadding = True
                nuGroup.Numbers(1).Currency = False
                nuGroup.Numbers(1).SetDecimalFormatting()
            Else
                nuGroup.Numbers(1).DecimalPadding = True
                nuGroup.Numbers(1).Currency = True
                nuGroup.Numbers(1).SetDecimalFormatting()
            End If
        Next

    End Sub

#End Region

#Region " WriteElement, WriteOptions "

    ''' <summary>
    ''' Writes one element named ElementName containing the General, Addend1 and Addend2 property
    ''' sections, then base data, then an Exercises wrapper holding each item's XML. ReadElement
    ''' expects this same order. The typed loop requires every entry in Items to be an
    ''' AdvancedAdditionExercise, which is what CreateExercises adds.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter

        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        'Write start of element identifier.
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        'Write properties:
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'Write properties.
        XmlUtilities.WriteProperties(writer, Addend1, "Addend1")
        XmlUtilities.WriteProperties(writer, Addend2, "Addend2")

        'Write base properties.
        writer = MyBase.WriteElement(writer)

        'Write exercises.
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        For Each item As AdvancedAdditionExercise In Items
            writer = item.WriteXml(writer)
        Next 'item
        writer.WriteEndElement()

        'Write end of element identifier.
        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' Writes the same settings sections as WriteElement, with no enclosing element and no
    ''' exercises, so ReadOptions restores settings only.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter

        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        'Write properties.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'Write properties.
        XmlUtilities.WriteProperties(writer, Addend1, "Addend1")
        XmlUtilities.WriteProperties(writer, Addend2, "Addend2")

        'Write base properties.
        writer = MyBase.WriteOptions(writer)

        Return writer

    End Function

    ''' <summary>
    ''' Restores the settings sections and base data, then rebuilds number groups from the Exercises
    ''' element. Each child element of Exercises becomes one NumberGroup, and each of its child
    ''' elements becomes one Number. A Nothing iterator makes the whole method do nothing.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing = False Then

            'Read properties.
            XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")

            'Read properties.
            XmlUtilities.ReadProperties(iterator, Addend1, "Addend1", "Addend1Properties")
            XmlUtilities.ReadProperties(iterator, Addend2, "Addend2", "Addend2Properties")

            'Read base properties.
            MyBase.ReadElement(iterator)

            'Read exercises.
            Dim itrExercises As System.Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
            ' MoveNext positions the iterator on the first Exercises descendant; SelectChildren
            ' then lists that element's exercise elements.
            itrExercises.MoveNext()
            itrExercises = itrExercises.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
            If itrExercises.Count > 0 Then
                While itrExercises.MoveNext()
                    Dim itrNumbers As System.Xml.XPath.XPathNodeIterator
                    Dim numberGroup As New MyMath.NumberGroup
                    itrNumbers = itrExercises.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                    While itrNumbers.MoveNext()
                        Dim number As New MyMath.Number
                        ' The attribute order matters: the first attribute is parsed as the
                        ' generated value and the second as decimal places. Both use the invariant
                        ' culture, so text such as "1234" reads the same in every locale, and a
                        ' non-numeric value throws.
                        itrNumbers.Current.MoveToFirstAttribute()
                        number.GeneratedValue = Long.Parse(itrNumbers.Current.Value, Globalization.CultureInfo.InvariantCulture)
                        itrNumbers.Current.MoveToNextAttribute()
                        number.DecimalPlaces = Integer.Parse(itrNumbers.Current.Value, Globalization.CultureInfo.InvariantCulture)
                        numberGroup.Numbers.Add(number)
                        ' This moves the navigator back from the attribute to its element before
                        ' the loop advances to the next number.
                        itrNumbers.Current.MoveToParent()
                    End While
                    ' Each rebuilt group is added to NumberSet.Groups in document order, so the
                    ' group positions match the order the exercises were written in.
                    NumberSet.Groups.Add(numberGroup)
                End While
            End If

        End If

    End Sub

    ''' <summary>
    ''' Mirrors WriteOptions, reading General, Addend1 and Addend2 and then base options. A Nothing
    ''' iterator skips everything.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing = False Then

            'Read properties.
            XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")

            'Read properties.
            XmlUtilities.ReadProperties(iterator, Addend1, "Addend1", "Addend1Properties")
            XmlUtilities.ReadProperties(iterator, Addend2, "Addend2", "Addend2Properties")

            'Read base properties.
            MyBase.ReadOptions(iterator)
        End If
    End Sub

#End Region

#Region " ContextMenuStrip "

    ''' <summary>
    ''' Returns True only when the item is an AdvancedAdditionExercise whose Edit succeeds. In that
    ''' case the new formatted solution replaces the answer bank entry at the exercise's
    ''' ExerciseIndex. Any other item, a cancelled edit or Nothing returns False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean

        If item Is Nothing = False Then
            'Edit
            If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
                Dim exercise As AdvancedAdditionExercise = TryCast(item, AdvancedAdditionExercise)
                If exercise Is Nothing = False Then
                    If exercise.Edit() = True Then
                        AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.NumberGroup.Solution.FormattedValue)
                        Return True
                    End If
                End If
            End If
        End If

        Return False

    End Function

#End Region

#Region " Cloneable "

    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares reference fields, so NumberSet and both addend objects are
        ' replaced with copies before the base Clone overload handles the rest.
        Dim newItem As AdvancedAddition = CType(MemberwiseClone(), AdvancedAddition)
        newItem.NumberSet = DirectCast(Me.NumberSet.Clone, MyMath.NumberSet)
        newItem.Addend1 = Me.Addend1.Clone
        newItem.Addend2 = Me.Addend2.Clone
        newItem = Clone(newItem)
        Return newItem
    End Function

#End Region

End Class

''' <summary>
''' Holds the range, distribution and rounding settings for the first addend and adds them to a grid
''' subcategory.
''' </summary>
Public Class Addend1Properties
    Implements ICloneable

#Region " Constructors "

    Public Sub New()

    End Sub

#End Region

    Public Function Clone() As Object Implements ICloneable.Clone
        ' Every field is a Long, an enum or a Boolean, so a memberwise copy is fully independent
        ' of the original.
        Return MemberwiseClone()
    End Function

#Region " Properties "

    ''' <summary>
    ''' The defaults, low 10 and high 99, give two-digit addends until they are changed.
    ''' </summary>
    Private _rangeHigh As Long = 99

    ''' <summary>
    ''' These validator bounds are the same ±9999999999999999 that GetProperties shows in the row
    ''' text.
    ''' </summary>
    <ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -9999999999999999, 9999999999999999)> _
    Public Property RangeHigh() As Long
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Long)
            _rangeHigh = value
        End Set
    End Property

    Private _rangeLow As Long = 10

    <ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -9999999999999999, 9999999999999999)> _
    Public Property RangeLow() As Long
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Long)
            _rangeLow = value
        End Set
    End Property

    ''' <summary>
    ''' The distribution chosen here is passed to GenerateNumberPairs2 along with this object's
    ''' range.
    ''' </summary>
    Private _distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Normal

    <ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Normal", "Balanced")> _
    Public Property Distribution() As Enumerations.DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As Enumerations.DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    ''' <summary>
    ''' When True, SetRounding stores RoundToHighestValue of the generated value in ModifiedValue
    ''' for Numbers(0).
    ''' </summary>
    Private _round As Boolean

    <ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
    Public Property Round() As Boolean
        Get
            Return _round
        End Get
        Set(ByVal value As Boolean)
            _round = value
        End Set
    End Property

#End Region

#Region "SmartPropertyGrid"

    ''' <summary>
    ''' Adds a subcategory under categoryEnum with the four settings. The range and distribution
    ''' rows are tagged ExerciseSetGenerate and Round is tagged ExerciseSetUpdate. The "N0" format
    ''' uses the current culture, so in en-US the text reads "-9,999,999,999,999,999 to
    ''' 9,999,999,999,999,999".
    ''' </summary>
    Public Overloads Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, ByVal subcategoryName As String)

        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim category As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim pe As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim minMaxRange As String

        category = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)
        minMaxRange = CLng(-9999999999999999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & CLng(9999999999999999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

        'Range High
        pe = propGrid.AppendProperty(category, 1, "Range High", Me, "RangeHigh", "")
        pe.Property.Comment = "Sets the high end of the value range. Valid values: " & minMaxRange
        pe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        'Range Low
        pe = propGrid.AppendProperty(category, 1, "Range Low", Me, "RangeLow", "")
        pe.Property.Comment = "Sets the low end of the value range. Valid values: " & minMaxRange
        pe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        'distribution 
        pe = propGrid.AppendProperty(category, 3, "Distribution", Me, "Distribution", "")
        pe.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        pe.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        ' The row height is set to the number of displayed values, two here from "Normal" and
        ' "Balanced", so every radio button fits.
        pe.Property.HeightMultiplier = pe.Property.Value.GetDisplayedValues.Length
        pe.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        pe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        'Round 
        pe = propGrid.AppendProperty(category, 2, "Round", Me, "Round", "")
        pe.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pe.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        pe.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        pe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate

    End Sub

#End Region

End Class

''' <summary>
''' Holds the same settings as Addend1Properties, but applied to the second number of each group,
''' Numbers(1).
''' </summary>
Public Class Addend2Properties
    Implements ICloneable

#Region " Constructors "

    Public Sub New()

    End Sub

#End Region

    Public Function Clone() As Object Implements ICloneable.Clone
        ' As with Addend1Properties, every field is a value type, so MemberwiseClone yields an
        ' independent copy.
        Return MemberwiseClone()
    End Function

#Region " Properties "

    ''' <summary>
    ''' The defaults match the first addend, 10 to 99, so both numbers start as two-digit values.
    ''' </summary>
    Private _rangeHigh As Long = 99

    <ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -9999999999999999, 9999999999999999)> _
    Public Property RangeHigh() As Long
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Long)
            _rangeHigh = value
        End Set
    End Property

    Private _rangeLow As Long = 10

    <ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), -9999999999999999, 9999999999999999)> _
    Public Property RangeLow() As Long
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Long)
            _rangeLow = value
        End Set
    End Property

    Private _distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Normal

    <ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Normal", "Balanced")> _
    Public Property Distribution() As Enumerations.DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As Enumerations.DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    ''' <summary>
    ''' When True, SetRounding rounds Numbers(1) from its generated value; when False, the generated
    ''' value is copied back unchanged.
    ''' </summary>
    Private _round As Boolean

    <ComponentModel.Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
    Public Property Round() As Boolean
        Get
            Return _round
        End Get
        Set(ByVal value As Boolean)
            _round = value
        End Set
    End Property

#End Region

#Region "SmartPropertyGrid"

    ''' <summary>
    ''' Builds the same grid subcategory layout as Addend1Properties.GetProperties, with the same
    ''' tags and the same culture-formatted range text, bound to this object's properties.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, ByVal subcategoryName As String)

        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim category As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim pe As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim minMaxRange As String

        category = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)
        minMaxRange = CLng(-9999999999999999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & CLng(9999999999999999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

        'Range High
        pe = propGrid.AppendProperty(category, 1, "Range High", Me, "RangeHigh", "")
        pe.Property.Comment = "Sets the high end of the value range. Valid values: " & minMaxRange
        pe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        'Range Low
        pe = propGrid.AppendProperty(category, 1, "Range Low", Me, "RangeLow", "")
        pe.Property.Comment = "Sets the low end of the value range. Valid values: " & minMaxRange
        pe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        'distribution 
        pe = propGrid.AppendProperty(category, 3, "Distribution", Me, "Distribution", "")
        pe.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        pe.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        ' As for the first addend, the height multiplier equals the count of displayed
        ' distribution values.
        pe.Property.HeightMultiplier = pe.Property.Value.GetDisplayedValues.Length
        pe.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        pe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        'Round 
        pe = propGrid.AppendProperty(category, 2, "Round", Me, "Round", "")
        pe.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pe.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        pe.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        pe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate

    End Sub

#End Region

End Class
