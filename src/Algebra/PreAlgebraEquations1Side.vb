' Builds a worksheet set of one-sided equations from random value sets, using the chosen
' operations, number range, decimal mode and variable side. Each value set is then given a
' variable letter and a solution, and is wrapped in an exercise at the same index.
' ExerciseSetGenerate runs these steps in a fixed order: new data, solutions, exercises,
' structure. After a file is opened, ReadElement has already filled the value sets, and
' SetupAfterOpen only rebuilds the exercises and their layout from them. Shuffle keeps ValueSets
' and Items in step position by position, and the XML methods write and read the settings together
' with the value sets.
#Region " Option Statements "

Option Strict On
Option Explicit On
Option Infer Off

#End Region 'Option Statements

#Region " Imports Statements "

Imports System.ComponentModel
Imports System.Xml

Imports ZallaLor.MathResourceStudio7.MyCollections

#End Region 'Imports Statements

Namespace Algebra

    Public Class PreAlgebraEquations1Side
        Inherits DocData.ExerciseSet

#Region " Private Class Members "

        ''' <summary>
        ''' Source data for the exercises: CreateExercises hands entry i to exercise i.
        ''' GenerateNewData clears and refills it, while ReadElement appends to it.
        ''' </summary>
        Private _valueSets As New TCollection(Of PreAlgebraEquations1SideValueSet)

        ''' <summary>
        ''' Treated as a set of flags: GetSelectedOperations tests each operation bit separately, so
        ''' several operations can be selected at once.
        ''' </summary>
        Private _operations As OperationEnumerations = OperationEnumerations.Addition
        ''' <summary>
        ''' For Left or Right, GenerateNewData stores the enum's integer value on each value set.
        ''' Mixed instead picks 0 or 1 at random for each value set.
        ''' </summary>
        Private _variableSide As PreAlgebraVariableSideEnumeration = PreAlgebraVariableSideEnumeration.Left
        ''' <summary>
        ''' Inclusive upper bound for the random numbers; GenerateNewData passes RangeHigh + 1 to
        ''' Random.Next because its upper bound is exclusive.
        ''' </summary>
        Private _rangeHigh As Integer = 9
        ''' <summary>
        ''' Inclusive lower bound; before use, GenerateNewData passes it through CheckMinValue
        ''' together with the high bound.
        ''' </summary>
        Private _rangeLow As Integer = 1
        ''' <summary>
        ''' The numeric value of None or Decimals is used directly as the decimal mode, and only
        ''' mode 1 scales the numbers by 0.1. Mixed picks 0 or 1 for each attempt.
        ''' </summary>
        Private _decimals As DecimalsEnumeration = DecimalsEnumeration.None
        ''' <summary>
        ''' A list of letters separated by "|". CalculateSolutions splits it and picks one letter at
        ''' random for each value set.
        ''' </summary>
        Private _variableLetters As String = "y"

#End Region 'Private Class Members

#Region " Public Properties "

        ''' <summary>
        ''' Returns the live collection itself, so changes made by callers reach the data that
        ''' CreateExercises and the XML methods use.
        ''' </summary>
        Public ReadOnly Property ValueSets As TCollection(Of PreAlgebraEquations1SideValueSet)
            Get
                Return _valueSets
            End Get
        End Property

#End Region 'Public Properties

#Region " Public Exercise Set Properties "

        ''' <summary>
        ''' Shown as a checkbox list in GetProperties, so the user can tick several operations,
        ''' which are combined into one flags value.
        ''' </summary>
        <Browsable(True)>
        <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Addition",
                                                               "Subtraction",
                                                               "Multiplication",
                                                               "Division",
                                                               "Multiplication and Addition",
                                                               "Multiplication and Subtraction")>
        Public Property Operations As OperationEnumerations
            Get
                Return _operations
            End Get
            Set(value As OperationEnumerations)
                _operations = value
            End Set
        End Property

        <Browsable(True)>
        <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Left",
                                                               "Right",
                                                               "Mixed")>
        Public Property VariableSide As PreAlgebraVariableSideEnumeration
            Get
                Return _variableSide
            End Get
            Set(value As PreAlgebraVariableSideEnumeration)
                _variableSide = value
            End Set
        End Property

        ''' <summary>
        ''' The validator limits of -999 and 999 are repeated as MinAllowedValue and MaxAllowedValue
        ''' in GetProperties; change both together.
        ''' </summary>
        <Browsable(True)>
        <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax),
                                                        -999,
                                                        999)>
        Public Property RangeHigh As Integer
            Get
                Return _rangeHigh
            End Get
            Set(value As Integer)
                _rangeHigh = value
            End Set
        End Property

        <Browsable(True)>
        <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax),
                                                        -999,
                                                        999)>
        Public Property RangeLow As Integer
            Get
                Return _rangeLow
            End Get
            Set(value As Integer)
                _rangeLow = value
            End Set
        End Property

        <Browsable(True)>
        <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("None",
                                                               "Decimals",
                                                               "Mixed")>
        Public Property Decimals As DecimalsEnumeration
            Get
                Return _decimals
            End Get
            Set(value As DecimalsEnumeration)
                _decimals = value
            End Set
        End Property

        ''' <summary>
        ''' Unlike the other settings, this one is tagged ExerciseSetUpdate in GetProperties.
        ''' ExerciseSetUpdate only recalculates solutions, which re-picks the letters without
        ''' drawing new numbers.
        ''' </summary>
        <Browsable(True)>
        <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
        <Editor(GetType(Properties.Editors.EditorVariableLetters), GetType(Drawing.Design.UITypeEditor))>
        Public Property VariableLetters As String
            Get
                Return _variableLetters
            End Get
            Set(value As String)
                _variableLetters = value
            End Set
        End Property

#End Region 'Public Exercise Set Properties

#Region " Public Overridden Methods "

        ''' <summary>
        ''' Adds this set's rows between the rows from GetInitialProperties and GetFinalProperties,
        ''' so they appear after the common settings and before the closing ones.
        ''' </summary>
        Public Overrides Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            If propGrid Is Nothing Then
                Throw New ArgumentNullException(NameOf(propGrid))
            End If

            Dim enumerator As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
            Dim propEnumerator As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

            enumerator = GetInitialProperties(propGrid)

            propEnumerator = propGrid.AppendProperty(enumerator,
                                                     2,
                                                     "Operations",
                                                     Me,
                                                     "Operations",
                                                     "")
            propEnumerator.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propEnumerator.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook()
            ' The row height is multiplied by the number of displayed choices, six here, so each
            ' checkbox gets its own line.
            propEnumerator.Property.HeightMultiplier = propEnumerator.Property.Value.GetDisplayedValues().Length
            propEnumerator.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            ' The note in this text matches GetSelectedOperations, which falls back to addition
            ' when no flag is set.
            propEnumerator.Property.Comment = "Sets the operations for the exercise set. " &
                                                "NOTE: If no operation is selected, the activity will default to addition."

            propEnumerator = propGrid.AppendProperty(enumerator,
                                                     1,
                                                     "Variable Side",
                                                     Me,
                                                     "VariableSide",
                                                     "")
            propEnumerator.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            propEnumerator.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook()
            propEnumerator.Property.HeightMultiplier = propEnumerator.Property.Value.GetDisplayedValues().Length
            propEnumerator.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            propEnumerator.Property.Comment = "Sets the side the variable appears on."

            ' These bounds only build the help text; they must match the PropertyValidatorMinMax
            ' limits on RangeHigh and RangeLow.
            Dim MinAllowedValue As Integer = -999
            Dim MaxAllowedValue As Integer = 999
            ' With format "N0" and the current culture, this produces text such as "-999 to 999.",
            ' which is added to both range comments.
            Dim allowedRange As String = MinAllowedValue.ToString("N0", Globalization.CultureInfo.CurrentCulture) &
                                         " to " &
                                         MaxAllowedValue.ToString("N0", Globalization.CultureInfo.CurrentCulture) &
                                         "."

            propEnumerator = propGrid.AppendProperty(enumerator,
                                                     1,
                                                     "Number Range High",
                                                     Me,
                                                     "RangeHigh",
                                                     "")
            propEnumerator.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            propEnumerator.Property.Comment = "Sets the high end of the number value range. " &
                                                "Valid values: " & allowedRange &
                                                " The values for minuends and dividends may be greater than the selected range."

            propEnumerator = propGrid.AppendProperty(enumerator,
                                                     1,
                                                     "Number Range Low",
                                                     Me,
                                                     "RangeLow",
                                                     "")
            propEnumerator.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            propEnumerator.Property.Comment = "Sets the low end of the number value range. " &
                                                "Valid values: " & allowedRange &
                                                " The values for minuends and dividends may be greater than the selected range."

            propEnumerator = propGrid.AppendProperty(enumerator,
                                                     1,
                                                     "Decimals",
                                                     Me,
                                                     "Decimals",
                                                     "")
            propEnumerator.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            propEnumerator.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook()
            propEnumerator.Property.HeightMultiplier = propEnumerator.Property.Value.GetDisplayedValues().Length
            propEnumerator.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            propEnumerator.Property.Comment = "Sets whether numbers include decimal values."

            propEnumerator = propGrid.AppendProperty(enumerator,
                                                     1,
                                                     "Variable Letters",
                                                     Me,
                                                     "VariableLetters",
                                                     "")
            ' This is the only row tagged ExerciseSetUpdate, so changing the letters does not
            ' regenerate the numbers.
            propEnumerator.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
            propEnumerator.Property.Comment = "Sets the letters to represent the variables."

            Me.GetFinalProperties(propGrid)
        End Sub

        Public Sub New()
            MyBase.New()

            ' WriteElement uses ElementName as the XML element name for this set.
            Me.ElementName = "Algebra.PreAlgebraEquations1Side"

            Me.Name = "Pre-Algebra Equations (One Side)"
            Me.Instructions.Text = "Solve for the variable."
            Me.Title.Text = Me.Name
            ' Turns on the answer bank; EditItem updates its entries by ExerciseIndex.
            Me.HasAnswerBank = True
        End Sub

        ''' <summary>
        ''' The order matters: solutions need value sets, exercises wrap those value sets, and
        ''' CreateStructure needs the exercises. The base call comes last.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            Me.GenerateNewData()
            Me.CalculateSolutions()
            Me.CreateExercises()
            Me.CreateStructure()

            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' No new data or solutions are produced here. The exercises are rebuilt from the value
        ''' sets as ReadElement loaded them, and then laid out.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(width As Integer)
            Me.CreateExercises()
            Me.CreateStructure()
            Me.RefreshStructure()

            MyBase.SetupAfterOpen(width)
        End Sub

        ''' <summary>
        ''' The base refresh runs first, and then the labels and lines are reformatted from the
        ''' current appearance settings.
        ''' </summary>
        Public Overrides Sub Refresh()
            MyBase.Refresh()

            Me.RefreshStructure()
        End Sub

        ''' <summary>
        ''' Only re-picks the variable letters and recomputes the solutions; the numbers and
        ''' operations stay as they are.
        ''' </summary>
        Public Overrides Sub ExerciseSetUpdate()
            Me.CalculateSolutions()

            MyBase.ExerciseSetUpdate()
        End Sub

        Public Overrides Sub GenerateNewData()
            Dim valueSet As PreAlgebraEquations1SideValueSet
            Dim rangeLow As Integer = Me.RangeLow
            Dim rangeHigh As Integer = Me.RangeHigh
            Dim i As Integer
            Dim decimalMode As Integer
            Dim wholeNumber As Decimal
            Dim variable As Decimal
            Dim factor As Decimal
            Dim selectedOperations As New ArrayList

            ' GetSelectedOperations adds "addition" when no flag is set, so the list holds at
            ' least one entry.
            selectedOperations = Me.GetSelectedOperations()

            If selectedOperations.Count = 0 Then
                Return
            End If

            Dim index As Integer
            Dim operation As String = String.Empty

            'Validate the Numbers in Range properties before starting
            rangeLow = MyMath.Utilities.CheckMinValue(rangeLow, rangeHigh)

            ' Cleared first so that IsDuplicate only compares against value sets made in this run,
            ' and so that DuplicateCount counts this run only.
            Me._valueSets.Clear()
            Me.DuplicateCount = 0

            ' Each exercise gets up to 1001 attempts (i from 0 to 1000). If attempt 1000 is still
            ' a duplicate, it is kept anyway and counted; i then becomes 1001 and the loop ends.
            For j As Integer = 0 To Me.NumberOfExercises - 1
                i = 0
                Do
                    'Create a new value set
                    valueSet = New PreAlgebraEquations1SideValueSet

                    'Get the operation
                    index = FormWorkspace.MyRandom.Next(0, selectedOperations.Count)
                    ' Each selected operation is equally likely, since the index is drawn
                    ' uniformly over the list.
                    operation = selectedOperations(index).ToString

                    'Get the numbers
                    wholeNumber = CType(FormWorkspace.MyRandom.Next(rangeLow, rangeHigh + 1), Decimal)
                    ' The three numbers are drawn independently; for the default range of 1 to 9,
                    ' each is an integer from 1 to 9.
                    variable = CType(FormWorkspace.MyRandom.Next(rangeLow, rangeHigh + 1), Decimal)
                    factor = CType(FormWorkspace.MyRandom.Next(rangeLow, rangeHigh + 1), Decimal)

                    ' In Mixed mode a new choice is made on every attempt, so one set can contain
                    ' both whole-number and decimal exercises.
                    If Me.Decimals = DecimalsEnumeration.Mixed Then
                        decimalMode = FormWorkspace.MyRandom.Next(0, 2)
                    Else
                        decimalMode = CType(Me.Decimals, Integer)
                    End If

                    ' Mode 1 divides all three numbers by ten. For example, with a range of 1 to
                    ' 9, a drawn 7 becomes 0.7, so the values run from 0.1 to 0.9.
                    If decimalMode = 1 Then
                        wholeNumber = CType(wholeNumber * 0.1, Decimal)
                        variable = CType(variable * 0.1, Decimal)
                        factor = CType(factor * 0.1, Decimal)
                    End If

                    ' The side is drawn on every attempt for Mixed; otherwise it copies the
                    ' set-wide choice.
                    If Me.VariableSide = PreAlgebraVariableSideEnumeration.Mixed Then
                        valueSet.VariableSide = FormWorkspace.MyRandom.Next(0, 2)
                    Else
                        valueSet.VariableSide = CType(Me.VariableSide, Integer)
                    End If

                    'Assign the values
                    valueSet.VariableLetter = "y"
                    ' The letter assigned just above is replaced when CalculateSolutions picks
                    ' from VariableLetters.
                    valueSet.Operation = operation
                    valueSet.Number = wholeNumber
                    valueSet.Variable = variable
                    valueSet.Factor = factor

                    'Add the value set if it isn't a duplicate
                    'Otherwise, loop again
                    If Me.IsDuplicate(valueSet) = False Then
                        'Add the value set
                        Me._valueSets.Add(valueSet)
                        ' Leaves the attempt loop for this exercise as soon as a value set that is
                        ' not a duplicate has been stored.
                        Exit Do
                    ElseIf i = 1000 Then
                        ' The last attempt is accepted even if it is a duplicate. This guarantees
                        ' NumberOfExercises value sets, and the count records how many repeats
                        ' there are.
                        Me._valueSets.Add(valueSet)
                        Me.DuplicateCount += 1
                    End If

                    'Increment the counter and check again
                    i += 1
                Loop While i <= 1000
            Next '(j) number of exercises

            ' Turned on only when at least one duplicate was accepted; the flag is not cleared
            ' here when the count is zero.
            If Me.DuplicateCount > 0 Then
                Me.ShowDuplicates = True
            End If
        End Sub

        ''' <summary>
        ''' Two value sets count as duplicates when Number and Variable both match. Operation,
        ''' Factor and side are ignored, so 3 and 5 under addition repeats 3 and 5 under
        ''' multiplication. Each check scans every stored set.
        ''' </summary>
        Private Shadows Function IsDuplicate(ByVal valueSet As PreAlgebraEquations1SideValueSet) As Boolean
            For i As Integer = 0 To Me._valueSets.Count - 1
                If (Me._valueSets(i).Number = valueSet.Number And
                     Me._valueSets(i).Variable = valueSet.Variable) = True Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Turns the Operations flags into string keys, one for each set bit. For example, Addition
        ''' plus Subtraction gives "addition" and "subtraction". The order of the list does not bias
        ''' the uniform random pick.
        ''' </summary>
        Private Function GetSelectedOperations() As ArrayList
            Dim selectedOperations As New ArrayList

            If (Me.Operations And OperationEnumerations.Addition) = OperationEnumerations.Addition Then
                selectedOperations.Add("addition")
            End If

            If (Me.Operations And OperationEnumerations.Division) = OperationEnumerations.Division Then
                selectedOperations.Add("division")
            End If

            If (Me.Operations And OperationEnumerations.Multiplication) = OperationEnumerations.Multiplication Then
                selectedOperations.Add("multiplication")
            End If

            If (Me.Operations And OperationEnumerations.MultiplicationAddition) = OperationEnumerations.MultiplicationAddition Then
                selectedOperations.Add("multiplicationAddition")
            End If

            If (Me.Operations And OperationEnumerations.MultiplicationSubtraction) = OperationEnumerations.MultiplicationSubtraction Then
                selectedOperations.Add("multiplicationSubtraction")
            End If

            If (Me.Operations And OperationEnumerations.Subtraction) = OperationEnumerations.Subtraction Then
                selectedOperations.Add("subtraction")
            End If

            ' Guarantees at least one operation, matching the note shown in the property grid.
            If selectedOperations.Count = 0 Then
                selectedOperations.Add("addition")
            End If

            Return selectedOperations
        End Function

        ''' <summary>
        ''' For example, "x|y|z" splits into three letters, and each value set independently gets
        ''' one of them at random before its solution is calculated.
        ''' </summary>
        Private Sub CalculateSolutions()
            Dim delimiter As Char
            Dim variableList As String
            Dim variables() As String
            Dim index As Integer
            Dim count As Integer

            delimiter = "|"c

            variableList = Me.VariableLetters
            variables = variableList.Split(delimiter)

            count = variables.Length

            For Each valueSet As PreAlgebraEquations1SideValueSet In Me.ValueSets
                ' Random.Next(count) returns 0 to count - 1, so the index always falls inside the
                ' split array.
                index = FormWorkspace.MyRandom.Next(count)
                valueSet.VariableLetter = variables(index)

                valueSet.CalculateSolution()
            Next
        End Sub

        ''' <summary>
        ''' Rebuilds Items from scratch: one exercise for each value set, with ExerciseIndex set to
        ''' its position. EditItem later uses that index to find the answer-bank entry.
        ''' </summary>
        Public Sub CreateExercises()
            Dim exercise As PreAlgebraEquations1SideExercise

            Me.Items.Clear()

            For i As Integer = 0 To Me.ValueSets.Count - 1
                exercise = New PreAlgebraEquations1SideExercise(Me.ValueSets(i)) With {
                    .ExerciseIndex = i
                }

                Me.Items.Add(exercise)
            Next
        End Sub

        ''' <summary>
        ''' Each exercise recreates its empty labels and lines. This must run before
        ''' RefreshStructure, which fills and sizes them.
        ''' </summary>
        Public Sub CreateStructure()
            For Each e As Items.Exercise In Me.Items
                e.CreateStructure()
            Next
        End Sub

        ''' <summary>
        ''' The first pass sets fonts, colours and text so that each label measures itself. The
        ''' second pass then sums those sizes and applies the answer-line settings. Every item must
        ''' be this set's exercise type, because For Each casts each one.
        ''' </summary>
        Public Sub RefreshStructure()
            Dim currencyAlignmentFactor As Integer = Me.AcquireCurrencyAlignmentFactor()

            For Each exercise As PreAlgebraEquations1SideExercise In Me.Items
                exercise.CurrencyAlignmentFactor = currencyAlignmentFactor

                exercise.RefreshStructureFormat(Me.Appearance.MyFont,
                                          Me.Appearance.MyColor,
                                          Me.Appearance.MyKeyColor)

                exercise.RefreshExerciseNumber(Me.Numbering.MyFont,
                                               Me.Numbering.MyColor)
            Next

            For Each exercise As PreAlgebraEquations1SideExercise In Me.Items
                exercise.CalculateDimensions()
                exercise.SetAnswerLineOptions(Me.Appearance.AnswerLines)
            Next
        End Sub

        ''' <summary>
        ''' Both lists are reordered with the same scrambled indexes, so exercise i still pairs with
        ''' value set i. The old entries are cleared only after the new order has been built from
        ''' them.
        ''' </summary>
        Public Overrides Sub Shuffle()
            Dim valueSets As New TCollection(Of PreAlgebraEquations1SideValueSet)
            Dim exercises As New Items.ItemCollection

            ' The same scrambled positions are used for both lists, so Items must hold at least as
            ' many entries as ValueSets.
            Dim indexes As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(Me.ValueSets.Count)

            For i As Integer = 0 To Me.ValueSets.Count - 1
                valueSets.Add(Me.ValueSets(indexes(i)))
                exercises.Add(CType(Me.Items(indexes(i)), Items.Exercise))
            Next

            Me.ValueSets.Clear()
            Me.Items.Clear()

            For Each valueSet As PreAlgebraEquations1SideValueSet In valueSets
                Me.ValueSets.Add(valueSet)
            Next

            For Each exercise As Items.Exercise In exercises
                Me.Items.Add(exercise)
            Next
        End Sub

        Public Overrides Function WriteElement(writer As XmlWriter) As XmlWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException(NameOf(writer))
            End If

            ' Opens the element that ReadElement later reads back: the settings, then the base
            ' content, then the ValueSets wrapper.
            writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

            'Set attributes
            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            'Write base class
            writer = MyBase.WriteElement(writer)

            ' Each value set writes its own element inside this wrapper; ReadElement reads the
            ' wrapper's child elements back in the same order.
            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")

            For Each valueSet As PreAlgebraEquations1SideValueSet In Me.ValueSets
                writer = valueSet.WriteXml(writer)
            Next

            ' The first call closes ValueSets and the second closes the set's own element,
            ' matching the two start elements.
            writer.WriteEndElement()

            writer.WriteEndElement()

            Return writer
        End Function

        ''' <summary>
        ''' Writes only the settings and the base options, without value sets, so saved options can
        ''' be reapplied to produce new data.
        ''' </summary>
        Public Overrides Function WriteOptions(writer As XmlWriter) As XmlWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException(NameOf(writer))
            End If

            'Set attributes
            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            'Write base class
            writer = MyBase.WriteOptions(writer)

            Return writer
        End Function

        ''' <summary>
        ''' Reads the settings and base content, then finds the first ValueSets element. Each of its
        ''' child elements becomes a new value set, appended to ValueSets in document order.
        ''' </summary>
        Public Overrides Sub ReadElement(iterator As Xml.XPath.XPathNodeIterator)
            If iterator Is Nothing Then Return

            'Read attributes
            XmlUtilities.ReadProperties(iterator, Me, "General", False)

            'Read base class
            MyBase.ReadElement(iterator)

            'Read ValueSets
            Dim childIterator As System.Xml.XPath.XPathNodeIterator
            Dim grandChildIterator As System.Xml.XPath.XPathNodeIterator

            childIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            childIterator.MoveNext()
            ' Moves from the wrapper itself to its child elements, one for each saved value set.
            childIterator = childIterator.Current.SelectChildren(XPath.XPathNodeType.Element)

            If childIterator.Count > 0 Then
                Dim valueSet As PreAlgebraEquations1SideValueSet

                While childIterator.MoveNext
                    valueSet = New PreAlgebraEquations1SideValueSet
                    ' Each value set reads its fields from its own child elements.
                    grandChildIterator = childIterator.Current.SelectChildren(XPath.XPathNodeType.Element)

                    'Read the value set
                    valueSet.ReadXml(grandChildIterator)

                    Me.ValueSets.Add(valueSet)
                End While
            End If
        End Sub

        ''' <summary>
        ''' Reads only the settings and base options, the counterpart of WriteOptions; the value
        ''' sets are left unchanged.
        ''' </summary>
        Public Overrides Sub ReadOptions(iterator As Xml.XPath.XPathNodeIterator)
            If iterator Is Nothing Then Return

            'Read attributes
            XmlUtilities.ReadProperties(iterator, Me, "General", False)

            'Read base class
            MyBase.ReadOptions(iterator)
        End Sub

        ''' <summary>
        ''' Returns True only when the item is this set's exercise type and its Edit reports a
        ''' change. In that case the answer-bank entry at ExerciseIndex is replaced with the
        ''' exercise's answer text.
        ''' </summary>
        Public Overrides Function EditItem(item As Items.Item) As Boolean
            If item Is Nothing Then
                Return False
            End If

            If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
                Dim exercise As PreAlgebraEquations1SideExercise = TryCast(item, PreAlgebraEquations1SideExercise)

                If exercise Is Nothing = False Then
                    If exercise.Edit() Then
                        'Update answer bank
                        Me.AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex,
                                                       exercise.AcquireStringSolution)
                        Return True
                    End If
                End If
            End If

            Return False
        End Function

        Public Overrides Function Clone() As Object
            ' MemberwiseClone would make the copy share _valueSets, so the next line gives it the
            ' collection returned by ValueSets.Clone before the base Clone overload finishes the
            ' copy.
            Dim newObject As PreAlgebraEquations1Side = CType(Me.MemberwiseClone(), PreAlgebraEquations1Side)
            newObject._valueSets = CType(Me.ValueSets.Clone(), TCollection(Of PreAlgebraEquations1SideValueSet))

            newObject = CType(Me.Clone(newObject), PreAlgebraEquations1Side)

            Return newObject
        End Function

#End Region 'Public Overridden Methods

    End Class

End Namespace
