Imports VisualHint.SmartPropertyGrid
Imports System.Xml.XPath
Imports System.IO
Imports System.Globalization
Imports System.Xml
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.Enumerations
Namespace Fractions
Public Class MultiplicationXWholeNumbers
    Inherits ZallaLor.MathResourceStudio7.DocData.ExerciseSet
    Private _valueSets As New TCollection(Of MultiplicationXWholeNumbersValueSet)
    Public ReadOnly Property ValueSets() As TCollection(Of MultiplicationXWholeNumbersValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    Private _task As MultiplicationTaskEnumeration = MultiplicationTaskEnumeration.FractionsOfWholeNumbers
    <System.ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAs("Fractions of Whole Numbers", "Whole Numbers by Fractions", "Mixed")>
    Public Property Task() As MultiplicationTaskEnumeration
        Get
            Return _task
        End Get
        Set(ByVal Value As MultiplicationTaskEnumeration)
            _task = Value
        End Set
    End Property

    ''' <summary>
    ''' Entries are separated by "|". Each must be at least 1 for the numerator draw to work.
    ''' </summary>
    Private _denominators As String = "3|4|5|6|8"
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.TypeConverter(GetType(ZallaLor.MathResourceStudio7.Properties.TypeConverters.ConverterGeneric))>
    <System.ComponentModel.Editor(GetType(ZallaLor.MathResourceStudio7.Properties.Editors.EditorDenominators), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property Denominators() As String
        Get
            Return _denominators
        End Get
        Set(ByVal Value As String)
            _denominators = Value
        End Set
    End Property

    Private _rangeHigh As Integer = 9
    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99999)>
    Public Property RangeHigh() As Integer
        Get

            Return _rangeHigh
        End Get
        Set(ByVal Value As Integer)
            _rangeHigh = Value
        End Set
    End Property

    Private _rangeLow As Integer = 1
    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99999)>
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal Value As Integer)
            _rangeLow = Value

        End Set
    End Property
    Private _rounding As RoundingEnumerations
    <System.ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAs("Tens (10)", "Hundreds (100)", "Thousands (1000)", "Ten Thousands (10000)")>
    Public Property Rounding() As RoundingEnumerations
        Get
            Return _rounding
        End Get
        Set(ByVal Value As RoundingEnumerations)
            _rounding = Value
        End Set
    End Property


    Private _noRemainders As Boolean
    <System.ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAs("", "")>
    Public Property NoRemainders() As Boolean
        Get
            Return _noRemainders
        End Get
        Set(ByVal Value As Boolean)
            _noRemainders = Value
        End Set
    End Property

    ''' <summary>
    ''' Write Option Properties to the PropertyGrid
    ''' </summary>
    ''' <param name="propGrid"></param>
    ''' <remarks></remarks>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        'PropertyEnumerator
        Dim pe1 As PropertyEnumerator = Nothing
        Dim pe2 As PropertyEnumerator = Nothing
        Dim pe3 As PropertyEnumerator = Nothing

        'Call GetIntialProperties to get Custom Name and Custom Instructions
        pe1 = GetInitialProperties(propGrid)

        'Task, Hint, No. of Values
        pe2 = propGrid.AppendProperty(pe1, 3, "Task", Me, "Task", "")
        'Set the property feel to radiobutton
        pe2.[Property].Feel = propGrid.GetRegisteredFeel("radiobutton")
        'Set the property value look to a radiobutton look
        pe2.[Property].Value.Look = New PropertyRadioButtonLook()
        'Display the property with the correct height
        pe2.[Property].HeightMultiplier = pe2.[Property].Value.GetDisplayedValues().Length
        ' Properties tagged ExerciseSetGenerate are the ones that affect generated data.
        pe2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pe2.Property.Comment = "Sets the task for this activity."

        'Denominators
        pe2 = propGrid.AppendProperty(pe1, 1, "Denominators", Me, "Denominators", "")
        pe2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pe2.Property.Comment = "Sets the possible denominator values."

        'Set up comment text to identify upper and lower range values
        Dim valueRangeText As String = (1).ToString("N0", CultureInfo.CurrentCulture) _
            & " to " & (99999).ToString("N0", CultureInfo.CurrentCulture)

        'Range high, low, no remainders
        pe2 = propGrid.AppendSubCategory(pe1, 1, "Cardinal Numbers")
        pe3 = propGrid.AppendProperty(pe2, 1, "Range High", Me, "RangeHigh", "")
        pe3.Property.Comment = "Sets the high end of the value range. Valid values: " & valueRangeText
        pe3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        pe3 = propGrid.AppendProperty(pe2, 1, "Range Low", Me, "RangeLow", "")
        pe3.Property.Comment = "Sets the low end of the value range. Valid values: " & valueRangeText
        pe3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'Round
        pe3 = propGrid.AppendProperty(pe2, 2, "Round To", Me, "Rounding", "")
        pe3.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pe3.Property.Value.Look = New PropertyCheckboxLook()
        ' The row height is set to the number of displayed values so every rounding checkbox is
        ' visible.
        pe3.Property.HeightMultiplier = pe3.Property.Value.GetDisplayedValues().Length
        pe3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pe3.Property.Comment = "Selects the place value to round the whole numbers to. NOTE: If No Remainders is selected rounding will be overridden by the no remainders parameter where conflicts exist."

        'No Remainders
        pe2 = propGrid.AppendProperty(pe1, 2, "No Remainders", Me, "NoRemainders", "")
        pe2.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pe2.Property.Value.Look = New PropertyCheckboxLook()
        pe2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pe2.Property.Comment = "Ensures no fractional remainders in answers. NOTE: If selected, the no remainders parameter will override any rounding selections where conflicts exist."

        'Finally call GetFinalProperties to get Extra Spacing and Automatic Refresh Option
        GetFinalProperties(propGrid)
    End Sub

    Sub New()
        'Assign ElementName
        Me.ElementName = "Fractions.MultiplicationXWholeNumbers"
        'Name
        Me.Name = "Multiplication with Whole Numbers"
        Me.Instructions.Text = "Multiply."
        'SetTitle
        Me.Title.Text = Me.Name
        'SetAnswerBank
        Me.HasAnswerBank = True
    End Sub

    ''' <summary>
    ''' Generate new data for the ExerciseSet after NumberOfExercises and IncludeSolution
    ''' properties have been set.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub ExerciseSetGenerate()
        'GenerateNewData values
        GenerateNewData()
        'Update ValueSets that will be saved in the Saved Data File
        UpdateValueSets()
        'Create Exercise, ExerciseItems and store them in the collection of Items for the ExerciseSet
        CreateExercises()
        'Calculate the structure of each Exercise with proper formatting
        CreateStructure()
        'Finally
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Only solutions are recalculated here. The value sets themselves are kept, unlike in
    ''' ExerciseSetGenerate.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        'Update ValueSets that will be saved in the Saved Data File
        UpdateValueSets()
        'Finally
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Setup the exerciseset after opening a DataFile
    ''' </summary>
    ''' <param name="width">The width of the ExerciseSet</param>
    ''' <remarks></remarks>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        'Create Exercise, ExerciseItems and store them in the collection of Items for the ExerciseSet
        CreateExercises()
        'Calculate the structure of each Exercise with proper formatting
        CreateStructure()
        'Refresh the Structure based on the current Appearance, Numbering
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        'Refresh the Structure based on the current Appearance, Numbering
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' Generates new data for the fractions by whole numbers exerciseset.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub GenerateNewData()
        'Step 1 - Evaluate Shared Properties

        'Create a new ValueSet
        Dim valueSet As MultiplicationXWholeNumbersValueSet
        Dim denominator, numerator, fractionWhole, wholeNumerator, wholeDenominator, wholeNumber As Integer
        Dim fraction1, fraction2 As Fraction
        Dim valueSetTask As Integer

        'Step 2 - Evaluate Specific E's Properties 

        'GetSelected Rounding values for arrayRounding
        Dim arrayRounding As New ArrayList
        arrayRounding = GetSelectedRoundingArray()

        Dim denominators() As Integer = MyMath.Utilities.GetRandomIntegerArray(Me.Denominators, 200)
        Dim cardinalNumberRangeLow As Integer = RangeLow
        Dim cardinalNumberRangeHigh As Integer = RangeHigh
        cardinalNumberRangeLow = MyMath.Utilities.CheckMinValue(cardinalNumberRangeLow, cardinalNumberRangeHigh)

        'Clear the ValueSets
        ValueSets.Clear()

        ' The count is reset for each generation. ShowDuplicates is only ever set to True here and
        ' is never cleared by this method.
        Me.DuplicateCount = 0
        Dim dupe As Boolean
        For i As Integer = 0 To NumberOfExercises - 1

            Dim j As Integer = 0
            ' Each exercise gets up to 1001 attempts, with j running from 0 to 1000. On the last
            ' attempt a duplicate is accepted anyway and counted, so the loop always adds exactly
            ' one value set per exercise.
            Do While j <= 1000
                Select Case Task
                    Case MultiplicationTaskEnumeration.FractionsOfWholeNumbers
                        valueSetTask = 0

                    Case MultiplicationTaskEnumeration.WholeNumbersXFractions
                        valueSetTask = 1

                    Case MultiplicationTaskEnumeration.Mixed
                        ' Next(2) returns 0 or 1, so Mixed picks either order with equal chance
                        ' per attempt.
                        valueSetTask = FormWorkspace.MyRandom.Next(2)

                End Select

                'Determine the denominators
                denominator = denominators(MyMath.Utilities.GetRandomCounter200())
                ' The upper bound of Random.Next is exclusive, so the numerator is 1 to
                ' denominator - 1 and the fraction is always proper. For denominator 8 this gives
                ' 1/8 to 7/8. A denominator of 1 yields 1/1, and a denominator below 1 makes
                ' Random.Next throw.
                numerator = FormWorkspace.MyRandom.Next(1, denominator)
                fractionWhole = 0
                fraction1 = New Fraction(CLng(numerator), CLng(denominator), CLng(fractionWhole))

                wholeNumerator = 0
                wholeDenominator = 0
                If NoRemainders Then
                    ' Next(low, high + 1) makes RangeHigh inclusive. The validator caps RangeHigh
                    ' at 99999, so the + 1 cannot overflow.
                    wholeNumber = FormWorkspace.MyRandom.Next(cardinalNumberRangeLow, cardinalNumberRangeHigh + 1)
                    ' Raising the value to at least the denominator keeps the truncation below
                    ' from producing 0. With range 1 to 9 and denominator 8, a draw of 5 becomes
                    ' 8, giving 3/8 of 8 = 3.
                    If wholeNumber < denominator Then wholeNumber = denominator
                    If arrayRounding.Count > 0 Then
                        ' Values of 9 or less are never rounded. This keeps single-digit whole
                        ' numbers from rounding to 0.
                        If wholeNumber > 9 Then wholeNumber = GetRoundedValue(wholeNumber, arrayRounding)
                    End If
                    ' Integer division drops the whole number to the nearest multiple of the
                    ' denominator at or below it, so the product has no fractional remainder. For
                    ' example, with denominator 6 and 20 drawn, 20 \ 6 = 3 and 3 * 6 = 18, so 5/6
                    ' of 18 is 15. This runs after rounding, so it can undo a rounded value: 1200
                    ' with denominator 7 becomes 1197. That is why the grid notes say No
                    ' Remainders overrides rounding.
                    wholeNumber = (wholeNumber \ denominator) * denominator
                Else
                    wholeNumber = FormWorkspace.MyRandom.Next(cardinalNumberRangeLow, cardinalNumberRangeHigh + 1)
                    If arrayRounding.Count > 0 Then
                        If wholeNumber > 9 Then wholeNumber = GetRoundedValue(wholeNumber, arrayRounding)
                    End If
                End If
                ' The whole number travels as a fraction whose first two arguments are 0 and whose
                ' third argument holds the value.
                fraction2 = New Fraction(CLng(wholeNumerator), CLng(wholeDenominator), CLng(wholeNumber))

                'check for dupes
                For k As Integer = 0 To i - 1
                    If (valueSetTask = 0 And fraction1 = ValueSets(k).Fraction1 And fraction2 = ValueSets(k).Fraction2) Or (valueSetTask <> 0 And fraction2 = ValueSets(k).Fraction1 And fraction1 = ValueSets(k).Fraction2) Then
                        dupe = True
                        Exit For
                    Else
                        dupe = False
                    End If
                Next

                'It is not a duplicate (dupe equals false)
                If Not dupe Then
                    valueSet = New MultiplicationXWholeNumbersValueSet()
                    'swap fractions if required
                    If valueSetTask = 0 Then
                        valueSet.Fraction1 = fraction1
                        valueSet.Fraction2 = fraction2
                    Else
                        valueSet.Fraction1 = fraction2
                        valueSet.Fraction2 = fraction1
                    End If
                    valueSet.Task = valueSetTask
                    'Add Valueset to ValueSets
                    ValueSets.Add(valueSet)
                    Exit Do
                ElseIf j = 1000 Then
                    valueSet = New MultiplicationXWholeNumbersValueSet()
                    'swap fractions if required
                    If valueSetTask = 0 Then
                        valueSet.Fraction1 = fraction1
                        valueSet.Fraction2 = fraction2
                    Else
                        valueSet.Fraction1 = fraction2
                        valueSet.Fraction2 = fraction1
                    End If
                    valueSet.Task = valueSetTask
                    'Add Duplicate Valueset to ValueSets
                    ValueSets.Add(valueSet)
                    'Increment the duplicate count
                    DuplicateCount += 1
                    Exit Do

                End If

                j += 1
            Loop
        Next

        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' Each set bit of Rounding adds one code. Bit 1 adds 1, bit 2 adds 2, bit 4 adds 3 and bit 8
    ''' adds 4. For example, Rounding = 5 gives {1, 3}, and 0 gives an empty list, which turns
    ''' rounding off. Only values 0 to 15 are mapped.
    ''' </summary>
    Private Function GetSelectedRoundingArray() As ArrayList
        Dim arrayListRounding As New ArrayList
        Dim i As Integer = CInt(Rounding)
        Select Case i
            Case 1, 3, 5, 7, 9, 11, 13, 15
                arrayListRounding.Add(1)
        End Select
        Select Case i
            Case 2, 3, 6, 7, 10, 11, 14, 15
                arrayListRounding.Add(2)
        End Select
        Select Case i
            Case 4, 5, 6, 7, 12, 13, 14, 15
                arrayListRounding.Add(3)
        End Select
        Select Case i
            Case 8, 9, 10, 11, 12, 13, 14, 15
                arrayListRounding.Add(4)
        End Select
        Return arrayListRounding
    End Function

    ''' <summary>
    ''' One of the selected codes is picked for each value, so a set with several place values mixes
    ''' them across exercises. Both callers check Count &gt; 0 first, so arrayRounding is never
    ''' empty here.
    ''' </summary>
    Private Function GetRoundedValue(ByVal value As Integer, ByVal arrayRounding As ArrayList) As Integer
        'Random r
        Dim r As Integer = MyMath.Utilities.GetRandomInteger(0, arrayRounding.Count)
        Dim returnValue As Integer
        Select Case CInt(arrayRounding(r))
            Case 1
                returnValue = CInt(MyMath.Utilities.RoundMidPointAwayFromZero(CDec(value), -2))
            Case 2
                returnValue = CInt(MyMath.Utilities.RoundMidPointAwayFromZero(CDec(value), -3))
            Case 3
                returnValue = CInt(MyMath.Utilities.RoundMidPointAwayFromZero(CDec(value), -4))
            Case 4
                returnValue = CInt(MyMath.Utilities.RoundMidPointAwayFromZero(CDec(value), -5))
        End Select
        Return returnValue
    End Function

    ''' <summary>
    ''' Update Value Sets to Apply New Evaluation to Answers
    ''' </summary>
    ''' <remarks>This method is used when a single value set has been changed.</remarks>
    Private Sub UpdateValueSets()
        For Each valueSet As MultiplicationXWholeNumbersValueSet In ValueSets
            'Calculate Solutions for ValueSet
            valueSet.CalculateSolution()
        Next
    End Sub

    ''' <summary>
    ''' Create and Assign Exercises to Item Collection
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CreateExercises()
        'Clear entire ItemCollection 
        Me.Items.Clear()

        Dim exerciseItem As MultiplicationXWholeNumbersExercise
        For i As Integer = 0 To ValueSets.Count - 1
            'Create the Exercise 
            exerciseItem = New MultiplicationXWholeNumbersExercise(ValueSets(i))
            exerciseItem.ExerciseIndex = i
            'Add the Exercise item to the Items Collection.
            Me.Items.Add(exerciseItem)
        Next
    End Sub

    ''' <summary>
    ''' Create the ExerciseItem Structure for All exercises in the ExerciseSet
    ''' </summary>
    ''' <remarks>
    ''' This Sub is called after the ExerciseSet is created from new or opened from a Data file.
    ''' </remarks>
    Private Sub CreateStructure()
        'Create all of the Exercise ExerciseItem data structure
        For Each exercise As Exercise In Me.Items
            exercise.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Refresh the Structure with New Formatting Data
    ''' </summary>
    ''' <remarks>
    ''' This Sub is called after the User changes a formatting Smart Property Grid Property Value.
    ''' </remarks>
    Private Sub RefreshStructure()
        Dim e As MultiplicationXWholeNumbersExercise

        Dim thisFont As Font = Appearance.MyFont
        ' The subscript font is 70% of the exercise font, so a 12 pt font gives 8.4 pt. It is
        ' created for each refresh and disposed at the end.
        Dim subSize As Single = CSng(thisFont.Size * 0.7)
        Dim subscriptFont As New Font(thisFont.FontFamily, subSize, thisFont.Style)

        ' Formatting and numbering are applied to every exercise before answer line widths are
        ' measured in SetAnswerLines.
        For Each e In Me.Items
            e.RefreshStructureFormat(thisFont, subscriptFont, Appearance.MyColor, Appearance.MyKeyColor)
            e.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        SetAnswerLines()
        ' Dimensions are calculated only after every exercise has received the shared answer line
        ' width.
        For Each e In Me.Items
            e.CalculateDimensions()
        Next
        subscriptFont.Dispose()
    End Sub

    ''' <summary>
    ''' All exercises get the widest answer label width so their answer lines are the same length.
    ''' With no items the width stays 0.
    ''' </summary>
    Private Sub SetAnswerLines()
        Dim e As Exercise
        Dim maxAnswerLineWidth As Integer
        For Each e In Me.Items
            Dim newWidth As Integer = e.AcquireAnswerLabelWidth()
            If newWidth > maxAnswerLineWidth Then maxAnswerLineWidth = newWidth
        Next

        For Each e In Me.Items
            e.AnswerLineWidth = maxAnswerLineWidth
            e.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub

    ''' <summary>
    ''' Scrambles ValueSets
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Shuffle()
        'Create New ValueSets Array
        Dim scrambledValueSets As New TCollection(Of MultiplicationXWholeNumbersValueSet)
        Dim scrambledItems As New ItemCollection
        ' The same permutation orders both collections, so Items(i) still belongs to ValueSets(i)
        ' after the shuffle.
        Dim a As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

        'Add Items by random look up of the original index
        For i As Integer = 0 To ValueSets.Count - 1
            scrambledValueSets.Add(ValueSets(a(i)))
            scrambledItems.Add(Me.Items(a(i)))
        Next

        'Empty ValueSets
        ValueSets.Clear()
        Me.Items.Clear()

        'Add ValueSets
        For Each valueSet As MultiplicationXWholeNumbersValueSet In scrambledValueSets
            ValueSets.Add(valueSet)
        Next
        For Each exercise As Exercise In scrambledItems
            Me.Items.Add(exercise)
        Next
    End Sub
    ''' <summary>
    ''' Write Element Xml Data
    ''' </summary>
    ''' <param name="writer">The XmlWriter used to write to the data file.</param>
    ''' <remarks></remarks>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

        'Write Names of Properties to Xml File
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As MultiplicationXWholeNumbersValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Write Options Xml data
    ''' </summary>
    ''' <param name="writer">The XmlWriter used to write to the def file.</param>
    ''' <remarks></remarks>
    Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        'Write Names of Properties to XmlDef File
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

    ''' <summary>
    ''' Reads the Element ValueSets
    ''' </summary>
    ''' <param name="iterator">An XPathNodeIterator</param>
    ''' <remarks></remarks>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            'Read Options as Properties
            XmlUtilities.ReadProperties(iterator, Me, "General", False)
            'Read base data from base
            MyBase.ReadElement(iterator)
            'Read this object
            Dim childIterator As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            childIterator.MoveNext()
            childIterator = childIterator.Current.SelectChildren(XPathNodeType.Element)
            ' A ValueSets element with no children leaves the collection as it was.
            If childIterator.Count > 0 Then
                Do While (childIterator.MoveNext())
                    Dim valueSet As New MultiplicationXWholeNumbersValueSet
                    ' Each value set reads from its own child elements, in the order WriteXml
                    ' wrote them.
                    Dim grandChild As XPathNodeIterator = childIterator.Current.SelectChildren(XPathNodeType.Element)
                    valueSet.ReadXml(grandChild)
                    ValueSets.Add(valueSet)
                Loop
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads XPathNodeIterator Options Data
    ''' </summary>
    ''' <param name="iterator">The iterator used to read the data file</param>
    ''' <remarks></remarks>
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            'Read Options as Properties
            XmlUtilities.ReadProperties(iterator, Me, "General", False)

            MyBase.ReadOptions(iterator)

        End If
    End Sub

    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        'Capture the changes on OK click and change the exercise values accordingly.
        If item IsNot Nothing Then
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim exercise As MultiplicationXWholeNumbersExercise = TryCast(item, MultiplicationXWholeNumbersExercise)
                If exercise IsNot Nothing Then
                    'Allows the dialog to check for no solutions and not update settings
                    If exercise.Edit() Then
                        'Update the AnswerBank at the specific place for this exercise
                        AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireStringSolution())
                        Return True
                    End If
                End If
            End If
        End If
        ' The method returns False when the item is not this kind of exercise or when the edit
        ' dialog does not confirm a change.
        Return False
    End Function

    Public Overrides Function Clone() As Object
        Dim o As MultiplicationXWholeNumbers = CType(Me.MemberwiseClone(), MultiplicationXWholeNumbers)
        ' MemberwiseClone would leave both objects sharing one ValueSets collection. Replacing it
        ' with a clone lets the copy change its value sets independently.
        o._valueSets = CType(Me.ValueSets.Clone(), TCollection(Of MultiplicationXWholeNumbersValueSet))
        o = CType(Clone(o), MultiplicationXWholeNumbers)
        Return o
    End Function
End Class
End Namespace
