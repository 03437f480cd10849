' Builds and lays out worksheets of two-sided pre-algebra equations, where each exercise shows an
' equation to solve and an answer key. PreAlgebraEquations2Sides draws random numbers for each
' exercise into value sets, gives each set a variable letter and a solution, wraps each set in a
' PreAlgebraEquations2SidesExercise, and then builds, formats and measures that exercise's labels
' and answer line. A full generate runs every step in that order. Reopening a saved set starts
' from the value sets read back from XML, and an update only reassigns letters and solutions. The
' value-set collection and the Items collection stay index-aligned, because each exercise stores
' its position in ExerciseIndex.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Expressions
Imports ZallaLor.MathResourceStudio7.Extensions
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Parsers
Imports ZallaLor.MathResourceStudio7.Properties.Common
Imports ZallaLor.MathResourceStudio7.Properties.Editors
Imports ZallaLor.MathResourceStudio7.Properties.TypeConverters
Imports VisualHint.SmartPropertyGrid

Namespace Algebra
''' <summary>
''' Owns the generation settings and the list of value sets, and keeps the exercises in Items in
''' step with that list.
''' </summary>
Public Class PreAlgebraEquations2Sides
    Inherits ExerciseSet

#Region " Private Data "
    ''' <summary>
    ''' One entry per exercise, in display order; Items is rebuilt from this list whenever the
    ''' exercises are recreated.
    ''' </summary>
    Private _valueSets As New TCollection(Of PreAlgebraEquations2SidesValueSet)
#End Region

#Region " Public Properties "
    Public ReadOnly Property ValueSets() As TCollection(Of PreAlgebraEquations2SidesValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' Levels is tested bit by bit in GetSelectedComplexityLevels, so several levels can be checked
    ''' at once and each exercise picks one of them at random.
    ''' </summary>
    <Browsable(True)>
    <PropertyValueDisplayedAs({"Level 1", "Level 2", "Level 3", "Level 4"})>
    Public Property Levels As EquationComplexityLevelEnumerations = EquationComplexityLevelEnumerations.Level1

    ''' <summary>
    ''' RangeHigh and RangeLow bound the random draws in GenerateNewData, and the validator keeps
    ''' both within -999 to 999.
    ''' </summary>
    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)>
    Public Property RangeHigh As Integer = 9

    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)>
    Public Property RangeLow As Integer = 2

    <Browsable(True)>
    <PropertyValueDisplayedAs({"None", "Decimals", "Mixed"})>
    Public Property Decimals As DecimalsEnumeration = DecimalsEnumeration.None

    ''' <summary>
    ''' Holds one or more letters separated by '|'; CalculateSolutions picks one at random for each
    ''' exercise.
    ''' </summary>
    <Browsable(True)>
    <TypeConverter(GetType(ConverterGeneric))>
    <Editor(GetType(EditorVariableLetters), GetType(UITypeEditor))>
    Public Property VariableLetters As String = "x"
#End Region

#Region " Public Methods "
    ''' <summary>
    ''' Adds the generation settings between the shared leading and trailing properties, so they
    ''' appear in the middle of the grid.
    ''' </summary>
    Public Overrides Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))

        Dim proEn As PropertyEnumerator = Nothing
        Dim proEnSub As PropertyEnumerator = Nothing

        'the initial properties are the activity, title and instructions
        proEn = GetInitialProperties(propGrid)

        'generation properties
        proEnSub = propGrid.AppendProperty(proEn, 2, "Complexity", Me, "Levels", "")
        ' Setting HeightMultiplier to the number of displayed values gives each option its own row
        ' in the checkbox or radio-button list.
        proEnSub.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        proEnSub.Property.Value.Look = New PropertyCheckboxLook()
        proEnSub.Property.HeightMultiplier = proEnSub.Property.Value.GetDisplayedValues().Length
        proEnSub.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        proEnSub.Property.Comment = "Sets the complexity of the equations. NOTE: If no complexity level is selected, the activity will default to level 1."

        ' The valid-range text is formatted in the current culture, so the thousands separator and
        ' minus sign follow the user's locale.
        Dim RangeMinMaxString As String = (-999).ToString("N0", Globalization.CultureInfo.CurrentCulture) & " to " & 999.ToString("N0", Globalization.CultureInfo.CurrentCulture) & "."
        proEnSub = propGrid.AppendProperty(proEn, 1, "Variable Range High", Me, "RangeHigh", "")
        proEnSub.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        proEnSub.Property.Comment = "Sets the high end of the variable value range. Valid values: " & RangeMinMaxString

        proEnSub = propGrid.AppendProperty(proEn, 1, "Variable Range Low", Me, "RangeLow", "")
        proEnSub.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        proEnSub.Property.Comment = "Sets the low end of the variable value range. Valid values: " & RangeMinMaxString

        proEnSub = propGrid.AppendProperty(proEn, 1, "Decimals", Me, "Decimals", "")
        proEnSub.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        proEnSub.Property.Value.Look = New PropertyRadioButtonLook()
        proEnSub.Property.HeightMultiplier = proEnSub.Property.Value.GetDisplayedValues().Length
        proEnSub.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        proEnSub.Property.Comment = "Sets whether numbers include decimal values."

        ' This is the only property here tagged ExerciseSetUpdate rather than ExerciseSetGenerate,
        ' which matches ExerciseSetUpdate recalculating letters and solutions without drawing new
        ' numbers.
        proEnSub = propGrid.AppendProperty(proEn, 1, "Variable Letters", Me, "VariableLetters", "")
        proEnSub.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        proEnSub.Property.Comment = "Sets the letters to represent the variables."

        'the final properties are the help file and key color
        GetFinalProperties(propGrid)

    End Sub

    ''' <summary>
    ''' Setting HasAnswerBank lets EditItem push an edited answer into AnswerBank at the exercise's
    ''' index.
    ''' </summary>
    Public Sub New()
        ElementName = "Algebra.PreAlgebraEquations2Sides"
        Name = "Pre-Algebra Equations (Two Sides)"
        Instructions.Text = "Solve for the variable."
        Title.Text = Name
        HasAnswerBank = True
    End Sub

    ''' <summary>
    ''' The order matters: solutions need the value sets, exercises wrap the value sets, and
    ''' structure needs the exercises before the base class continues.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CalculateSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' After loading, the value sets already exist, so only the exercises and their layout are
    ''' rebuilt; random data is not generated again.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' Keeps the current numbers and only re-picks each letter and recomputes each solution.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        CalculateSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Fills _valueSets with NumberOfExercises new value sets. Each draw retries while it matches
    ''' an earlier set, and after the retry limit the duplicate is kept and counted.
    ''' </summary>
    Public Overrides Sub GenerateNewData()

        Dim minNumber As Integer = RangeLow
        Dim maxNumber As Integer = RangeHigh
        Dim maxAttempts As Integer
        Dim number1, number2, variable As Decimal

        'factors 
        Dim factor1, factor2 As Integer

        'generate the complexity level
        Dim complexityLevels As List(Of Integer) = GetSelectedComplexityLevels()
        If complexityLevels.Count = 0 Then Exit Sub

        'check minimum value
        minNumber = Utilities.CheckMinValue(minNumber, maxNumber)

        'clear the value sets
        _valueSets.Clear()
        ' DuplicateCount counts the exercises that had to keep a duplicate; if it ends above zero,
        ' ShowDuplicates is set.
        DuplicateCount = 0

        'generate value set
        Dim valueSet As PreAlgebraEquations2SidesValueSet
        Dim i As Integer
        Dim complexityLevel As Integer
        Dim decimalMixed As Integer
        ' Counter j is declared implicitly by the loop, and each pass adds exactly one value set,
        ' either a unique one or a forced duplicate.
        For j = 0 To NumberOfExercises - 1

            'set the max attempts equal to zero
            maxAttempts = 0

            ' maxAttempts counts the duplicate draws. When the draw at count 1000 is also a
            ' duplicate, it is added anyway and the count goes to 1001, which ends the loop, so
            ' one exercise makes at most 1001 draws.
            Do

                'create new value set
                valueSet = New PreAlgebraEquations2SidesValueSet
                ' maxNumber may have been raised for factor2 on the previous draw, so it is reset
                ' here.
                maxNumber = RangeHigh

                'create new random numbers
                i = FormWorkspace.MyRandom.Next(0, complexityLevels.Count)
                complexityLevel = complexityLevels(i)
                ' Random.Next excludes its upper bound, so adding 1 makes RangeHigh itself
                ' reachable; with 2 to 9, the draw covers 2 through 9.
                number1 = FormWorkspace.MyRandom.Next(minNumber, maxNumber + 1)
                number2 = FormWorkspace.MyRandom.Next(minNumber, maxNumber + 1)
                variable = FormWorkspace.MyRandom.Next(minNumber, maxNumber + 1)

                'make sure the numbers aren't zero
                If number1 = 0 Then number1 = 1
                If number2 = 0 Then number2 = 1
                If variable = 0 Then variable = 1

                'generate factors
                factor1 = FormWorkspace.MyRandom.Next(minNumber, maxNumber)
                ' factor1 is drawn with maxNumber excluded, which leaves room above it for
                ' factor2. Mapping 0 or 1 to 2 and -1 to -2 keeps the factor's absolute value at 2
                ' or more.
                If factor1 = 0 OrElse factor1 = 1 Then factor1 = 2
                If factor1 = -1 Then factor1 = -2
                ' Mapping 0 or 1 to 2 can push factor1 above maxNumber. For example, the range 0
                ' to 1 draws 0 and turns it into 2. Raising maxNumber keeps the lower bound of the
                ' factor2 draw at or below its upper bound. maxNumber is set back to RangeHigh
                ' at the start of each draw.
                If factor1 > maxNumber Then maxNumber = factor1

                'to ensure that factor2 includes maxNumber, use maxValue + 1 
                If Utilities.IsNegative(factor1) Then
                    ' factor2 always lies strictly above factor1 and at most maxNumber; with
                    ' factor1 = 4 and RangeHigh 9, factor2 is between 5 and 9. When factor1 is
                    ' negative, a zero result becomes 1, which is still above factor1.
                    factor2 = FormWorkspace.MyRandom.Next(factor1 + 1, maxNumber + 1)
                    If factor2 = 0 Then factor2 = 1
                Else
                    factor2 = FormWorkspace.MyRandom.Next(factor1 + 1, maxNumber + 1)
                End If

                'generate decimals
                If Decimals = DecimalsEnumeration.Mixed Then
                    ' With Mixed, a fair coin (0 or 1) decides for each value set whether it uses
                    ' decimals.
                    decimalMixed = FormWorkspace.MyRandom.Next(0, 2)
                Else
                    decimalMixed = CInt(Decimals)
                End If

                'generate decimals
                If decimalMixed = 1 Then
                    ' Only number1 and variable are scaled, so a draw of 7 becomes 0.7 while
                    ' number2 and both factors stay whole numbers.
                    number1 *= 0.1
                    variable *= 0.1
                End If

                'save the values
                valueSet.VariableLetter = "x"
                ' The letter is only a placeholder at this point; CalculateSolutions replaces it
                ' with one chosen from VariableLetters.
                valueSet.ComplexityLevel = complexityLevel
                valueSet.Number1 = number1
                valueSet.Number2 = number2
                valueSet.Variable = variable
                valueSet.FactorLow = factor1
                valueSet.FactorHigh = factor2

                'check for duplicates, if there are none exit, otherwise keep trying
                If Not IsDuplicate(valueSet) Then
                    ' A unique set is kept and the do loop ends at once, moving on to the next
                    ' exercise.
                    _valueSets.Add(valueSet)
                    Exit Do
                Else
                    ' This test is reached only on the draw where the duplicate counter has
                    ' reached 1000, so exactly one forced duplicate is added for that exercise.
                    If maxAttempts = 1000 Then
                        _valueSets.Add(valueSet)
                        DuplicateCount += 1
                    End If
                    maxAttempts += 1
                End If

            Loop While maxAttempts <= 1000

        Next

        'set the show duplicates flag
        If DuplicateCount > 0 Then ShowDuplicates = True

    End Sub

    ''' <summary>
    ''' Two sets count as the same when their Number1 and Variable both match; Number2, the factors
    ''' and the complexity level are not compared.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As PreAlgebraEquations2SidesValueSet) As Boolean

        For i As Integer = 0 To _valueSets.Count - 1
            If _valueSets(i).Number1 = valueSet.Number1 And _valueSets(i).Variable = valueSet.Variable Then
                Return True
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Turns the Levels flags into a list of level numbers from 1 to 4; checking Level 2 and Level
    ''' 4 gives {2, 4}. The list is never empty, because 1 is added when nothing is checked.
    ''' </summary>
    Private Function GetSelectedComplexityLevels() As List(Of Integer)

        Dim selectedLevels As New List(Of Integer)

        'add each checked level
        If (Levels And EquationComplexityLevelEnumerations.Level1) = EquationComplexityLevelEnumerations.Level1 Then selectedLevels.Add(1)
        If (Levels And EquationComplexityLevelEnumerations.Level2) = EquationComplexityLevelEnumerations.Level2 Then selectedLevels.Add(2)
        If (Levels And EquationComplexityLevelEnumerations.Level3) = EquationComplexityLevelEnumerations.Level3 Then selectedLevels.Add(3)
        If (Levels And EquationComplexityLevelEnumerations.Level4) = EquationComplexityLevelEnumerations.Level4 Then selectedLevels.Add(4)

        'if no level is checked, the default is Level 1
        If selectedLevels.Count = 0 Then selectedLevels.Add(1)

        Return selectedLevels

    End Function

    ''' <summary>
    ''' For each value set, picks a random letter from VariableLetters and recalculates the
    ''' solution.
    ''' </summary>
    Private Sub CalculateSolutions()

        'send the variable letters to vLetter() with charactor | 
        Dim sep As Char = "|"c
        ' With "x|y|z" this gives three entries, and Next(n) picks an index from 0 to 2.
        Dim vLetters() As String = VariableLetters.Split(sep)

        'get the number of letters (length)
        Dim n As Integer = vLetters.Length

        'change each valueSet to a VariableLetter
        Dim i As Integer
        For Each valueSet As PreAlgebraEquations2SidesValueSet In ValueSets
            ' The letter is drawn per value set, so different exercises in the same set can use
            ' different letters.
            i = FormWorkspace.MyRandom.Next(n)
            valueSet.VariableLetter = vLetters(i)
            valueSet.CalculateSolution()
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds Items from ValueSets so that item i wraps value set i and knows its own index.
    ''' </summary>
    Public Sub CreateExercises()

        'clear the items
        Items.Clear()

        'create each exercise
        Dim i As Integer
        Dim exercise As PreAlgebraEquations2SidesExercise
        ' ExerciseIndex is the position that EditItem uses to update the matching answer-bank
        ' entry.
        For i = 0 To ValueSets.Count - 1
            exercise = New PreAlgebraEquations2SidesExercise(ValueSets(i))
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next

    End Sub

    ''' <summary>
    ''' Each exercise creates its own empty labels and answer line; they get text, fonts and sizes
    ''' later in RefreshStructure.
    ''' </summary>
    Public Sub CreateStructure()
        For Each exercise As Exercise In Items
            exercise.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Formatting must finish before measuring, because each label's size is calculated while its
    ''' text and font are applied.
    ''' </summary>
    Public Sub RefreshStructure()

        'refresh the currency alignment factor
        Dim currencyAlignmentFactor As Integer = AcquireCurrencyAlignmentFactor()

        'refresh the structure format
        For Each exercise As PreAlgebraEquations2SidesExercise In Items
            ' Every exercise gets the same currency alignment factor, obtained once for the whole
            ' set.
            exercise.CurrencyAlignmentFactor = currencyAlignmentFactor
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        'calculate dimensions
        For Each exercise As PreAlgebraEquations2SidesExercise In Items
            ' Answer-line options are applied after measuring so that line settings follow the
            ' current appearance choices.
            exercise.CalculateDimensions()
            exercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next

    End Sub

    ''' <summary>
    ''' Reorders value sets and exercises using one scrambled index list, so each exercise stays
    ''' paired with its own value set.
    ''' </summary>
    Public Overrides Sub Shuffle()

        'create new collections
        Dim scrambledValueSets As New TCollection(Of PreAlgebraEquations2SidesValueSet)
        Dim scrambledExercises As New ItemCollection
        ' n(i) is the old index of the item that moves to new position i.
        Dim n As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)

        'scramble the value sets
        Dim i As Integer
        ' Clones are taken before the collections are cleared, so the originals are not lost when
        ' ValueSets and Items are emptied.
        For i = 0 To ValueSets.Count - 1
            scrambledValueSets.Add(CType(ValueSets(n(i)).Clone, PreAlgebraEquations2SidesValueSet))
            scrambledExercises.Add(CType(Me.Items(n(i)).Clone, Exercise))
        Next

        'clear
        ValueSets.Clear()
        Items.Clear()

        'put the value sets and exercises back in with the new order
        For Each valueSet As PreAlgebraEquations2SidesValueSet In scrambledValueSets
            ValueSets.Add(CType(valueSet.Clone, PreAlgebraEquations2SidesValueSet))
        Next

        For Each exercise As Exercise In scrambledExercises
            Me.Items.Add(CType(exercise.Clone, Exercise))
        Next

        'rebuild the exercises on the reordered value sets
        CreateExercises()
        ' CreateExercises clears Items and wraps the reordered value sets again, which renumbers
        ' ExerciseIndex to match each exercise's new position.
        CreateStructure()
        RefreshStructure()

    End Sub

    ''' <summary>
    ''' Writes the general properties, then the base-class data, then a ValueSets element that holds
    ''' one child per value set; ReadElement expects this same layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As Xml.XmlWriter) As Xml.XmlWriter

        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

        'start element
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        'write properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'write the parent
        writer = MyBase.WriteElement(writer)

        'write value sets
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        ' Each value set writes itself and hands back the writer to continue with.
        For Each vs As PreAlgebraEquations2SidesValueSet In ValueSets
            writer = vs.WriteXml(writer)
        Next
        writer.WriteEndElement()

        'end element
        writer.WriteEndElement()

        Return writer

    End Function

    Public Overrides Function WriteOptions(writer As Xml.XmlWriter) As Xml.XmlWriter

        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

        'write properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'write the parent
        writer = MyBase.WriteOptions(writer)

        Return writer

    End Function

    ''' <summary>
    ''' Reads the general properties and base data, then turns each child element of the first
    ''' ValueSets descendant into a value set appended to ValueSets.
    ''' </summary>
    Public Overrides Sub ReadElement(iterator As XPathNodeIterator)

        If iterator IsNot Nothing Then

            'read properties
            XmlUtilities.ReadProperties(iterator, Me, "General", False)

            'read parent
            MyBase.ReadElement(iterator)

            'read value sets
            Dim descendant As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            ' The MoveNext result is not checked, so a ValueSets element is expected to be
            ' present.
            descendant.MoveNext()
            descendant = descendant.Current.SelectChildren(XPathNodeType.Element)
            ' Each element child of ValueSets is one saved value set, and its own child elements
            ' are passed to ReadXml.
            If descendant.Count > 0 Then
                Dim children As XPathNodeIterator
                Dim valueSet As PreAlgebraEquations2SidesValueSet
                While descendant.MoveNext()
                    valueSet = New PreAlgebraEquations2SidesValueSet
                    children = descendant.Current.SelectChildren(XPathNodeType.Element)
                    valueSet.ReadXml(children)
                    ValueSets.Add(valueSet)
                End While
            End If

        End If

    End Sub

    ''' <summary>
    ''' Reads only the settings that WriteOptions saved, without any value sets.
    ''' </summary>
    Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)

        If iterator IsNot Nothing Then

            'read properties
            XmlUtilities.ReadProperties(iterator, Me, "General", False)

            'read parent
            MyBase.ReadOptions(iterator)

        End If

    End Sub

    ''' <summary>
    ''' Returns True only when the item is one of this set's exercises and its editor reports a
    ''' change.
    ''' </summary>
    Public Overrides Function EditItem(item As Item) As Boolean

        If item IsNot Nothing Then
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim exercise As PreAlgebraEquations2SidesExercise = TryCast(item, PreAlgebraEquations2SidesExercise)
                If exercise IsNot Nothing Then
                    If exercise.Edit() Then
                        ' Keeps the answer bank in step with the edited exercise, using the index
                        ' that CreateExercises assigned.
                        AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireStringSolution())
                        Return True
                    End If
                End If
            End If
        End If

        Return False

    End Function

    ''' <summary>
    ''' MemberwiseClone would leave both objects sharing one value-set list, so the list is cloned
    ''' separately.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim cln As PreAlgebraEquations2Sides = CType(MemberwiseClone(), PreAlgebraEquations2Sides)
        cln._valueSets = CType(ValueSets.Clone(), TCollection(Of PreAlgebraEquations2SidesValueSet))
        ' The partially built copy is then passed to the Clone overload that takes an object,
        ' which continues the copy.
        cln = CType(Clone(cln), PreAlgebraEquations2Sides)
        Return cln
    End Function
#End Region

End Class

''' <summary>
''' Shows one equation as two side-by-side centered labels, the expression and its answer, with an
''' answer line under the answer label.
''' </summary>
Public Class PreAlgebraEquations2SidesExercise
    Inherits Exercise

#Region " Private Data "
    ''' <summary>
    ''' Labels and lines are looked up by the keys "expression" and "answer" given in
    ''' CreateStructure.
    ''' </summary>
    Private _labels As New XLabelCollection()
    Private _lines As New XLineCollection()
    Private _valueSet As New PreAlgebraEquations2SidesValueSet

#End Region

#Region " Constructors "
    ''' <summary>
    ''' The value set passed in here supplies the expression and answer text that this exercise
    ''' displays.
    ''' </summary>
    Public Sub New(ByVal valueSet As PreAlgebraEquations2SidesValueSet)
        _valueSet = valueSet
    End Sub
#End Region

#Region " Exercise Methods "
    ''' <summary>
    ''' Clearing first lets this method be called again without piling up duplicate labels or lines.
    ''' </summary>
    Public Overrides Sub CreateStructure()

        'clear
        _labels.Clear()
        _lines.Clear()

        'create expression labels
        Dim label As New XLabel()
        label.Alignment = StringAlignment.Center
        _labels.Add(label, "expression")

        label = New XLabel()
        label.Alignment = StringAlignment.Center
        _labels.Add(label, "answer")

        'create answer line
        Dim line As New XLine()
        _lines.Add(line, "answer")

    End Sub

    ''' <summary>
    ''' Applies the font and colors, fills each label's text from the value set and measures it; the
    ''' answer label takes the key color instead of the normal color.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

        'labels
        For Each label As XLabel In _labels
            label.Font = font
            label.Color = color
            Select Case label.Key
                Case "expression"
                    label.Text = _valueSet.Expression
                Case "answer"
                    label.Text = _valueSet.Answer
                    label.Color = keyColor
                Case Else
                    'no-op
            End Select
            label.CalculateDimensions()
        Next

        'lines
        For Each line As XLine In _lines
            line.Color = color
        Next

    End Sub

    ''' <summary>
    ''' The layout is horizontal: width is the sum of both labels, and height follows the expression
    ''' label.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim i As Integer = 0
        Dim w As Integer = 0
        For i = 0 To _labels.Count - 1
            w += _labels(i).Width
        Next
        ' OuterWidth adds the numbering area to the labels' combined width; with labels 80 and 40
        ' wide and a 30-wide numbering area, it is 150.
        InnerWidth = w
        OuterWidth = w + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Only the expression label sets the height; a taller answer label does not increase it.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        InnerHeight = _labels("expression").Height
    End Sub

    ''' <summary>
    ''' The answer label's width is reported here for callers that need it outside the exercise.
    ''' </summary>
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return _labels("answer").Width
    End Function

    ''' <summary>
    ''' Places the labels one after another, to the right of the numbering area.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

        'set left
        MyBase.SetLocationLeft(left, columnWidth)

        ' With left 100 and a numbering width of 30, the expression label starts at 130. If that
        ' label is 80 wide, the answer label starts at 210.
        Dim x As Integer = left + ExerciseNumberingAreaWidth
        For Each label As XLabel In _labels
            label.Left = x
            x += label.Width
        Next

        ' The answer line starts under the answer label and runs to the right edge of the column,
        ' left + columnWidth.
        _lines("answer").X1 = _labels("answer").Left
        _lines("answer").X2 = left + columnWidth

    End Sub

    ''' <summary>
    ''' All labels share the exercise's top, and the answer line sits along the bottom edge of the
    ''' answer label.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        For Each label As XLabel In _labels
            ' Me.Top is read after the base call, so the labels follow the top position the base
            ' class sets.
            label.Top = Me.Top
        Next
        _lines("answer").Y1 = _labels("answer").Top + _labels("answer").Height
        _lines("answer").Y2 = _labels("answer").Top + _labels("answer").Height
    End Sub

    ''' <summary>
    ''' Only the answer label uses the key color, so it is the only label updated when the key color
    ''' changes.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        _labels("answer").Color = keyColor
    End Sub

    ''' <summary>
    ''' Only the line keyed "answer" receives the visibility, color, dash style and width settings.
    ''' </summary>
    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As AnswerLineProperties)
        For Each line As XLine In _lines
            If line.Key = "answer" Then
                line.Visible = answerLineOptions.MyAnswerLineVisibility
                line.Color = answerLineOptions.MyAnswerLineColor
                line.DashStyle = answerLineOptions.MyAnswerLineDashStyle
                line.Width = answerLineOptions.MyAnswerLineWidth
            End If
        Next
    End Sub

    ''' <summary>
    ''' No editor is offered; the message is shown and False is returned, so EditItem does not
    ''' change the answer bank.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Utilities.ShowNoEditorMessage()
        Return False
    End Function

    ''' <summary>
    ''' The answer bank takes its text from the value set's Answer, the same text shown in the
    ''' answer label.
    ''' </summary>
    Public Overrides Function AcquireStringSolution() As String
        Return _valueSet.Answer
    End Function
#End Region

#Region " Location Methods "
    ''' <summary>
    ''' Moves every label and both ends of every line by the same amount, keeping their positions
    ''' relative to each other.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        For Each label As XLabel In _labels
            label.Left += leftAdjustment
        Next
        For Each line As XLine In _lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        For Each label As XLabel In _labels
            label.Top += topAdjustment
        Next
        For Each line As XLine In _lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
    End Sub
#End Region

    ''' <summary>
    ''' Labels, lines, the exercise number and the value set are each cloned, so the copy can be
    ''' moved or reformatted without changing the original.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim cln As PreAlgebraEquations2SidesExercise = CType(MemberwiseClone(), PreAlgebraEquations2SidesExercise)
        cln._valueSet = CType(_valueSet.Clone(), PreAlgebraEquations2SidesValueSet)
        cln._labels = CType(_labels.Clone(), XLabelCollection)
        cln._lines = CType(_lines.Clone, XLineCollection)
        cln.ExerciseNumber = CType(ExerciseNumber.Clone(), XLabel)
        Return cln
    End Function

    ''' <summary>
    ''' The exercise number and expression are always drawn; the answer label is drawn only when
    ''' drawKey is set.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

        'labels and number
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        For Each label As XLabel In _labels
            If label.Key = "answer" Then
                If drawKey Then label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next

        'lines
        For Each line As XLine In _lines
            ' The answer line is drawn only when it is visible, and its visibility comes from
            ' SetAnswerLineOptions.
            If line.Visible Then line.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next

    End Sub

    Public Overrides Function WriteXml(ByVal writer As Xml.XmlWriter) As Xml.XmlWriter
        Return Nothing
    End Function

End Class

End Namespace
