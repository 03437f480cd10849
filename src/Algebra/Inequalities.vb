Imports System.Xml
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Objects

' Represents the XML Element
' <Algebra.Inequalities Name="Inequalities">
' </Algebra.Inequalities>

Namespace Algebra
''' <summary>
''' Exercise set of one-step inequalities. Numbers are kept in m_valueSets and the drawable
''' exercises are rebuilt from them, so relettering or reloading leaves the numbers as they were.
''' </summary>
Public Class Inequalities
    Inherits DocData.ExerciseSet

#Region "Attributes"

    Dim m_valueSets As New MyCollections.TCollection(Of InequalitiesValueSet)

#End Region

#Region "Operations"
    Private _operation As InequalitiesOperationsEnumeration = InequalitiesOperationsEnumeration.Addition
    <ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute("Addition", "Subtraction", "Multiplication", "Division")>
    Public Property Operation() As InequalitiesOperationsEnumeration
        Get
            Return _operation
        End Get
        Set(value As InequalitiesOperationsEnumeration)
            _operation = value
        End Set
    End Property

#End Region

#Region "Variable Placement"

    ' Properties
    Private _variableSide As InequalitiesVariableSideEnumeration = InequalitiesVariableSideEnumeration.LeftSide
    <ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute("Left Side", "Right Side", "Mixed")>
    Public Property VariableSide As InequalitiesVariableSideEnumeration
        Get
            Return (_variableSide)
        End Get
        Set(value As InequalitiesVariableSideEnumeration)
            _variableSide = value
        End Set
    End Property

#End Region

#Region "Allow Negative Values"

    ' Properties
    Private _allowNegativeValues As Boolean
    <ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute("", "")>
    Public Property AllowNegativeValues As Boolean
        Get
            Return (_allowNegativeValues)
        End Get
        Set(value As Boolean)
            _allowNegativeValues = value
        End Set
    End Property

#End Region

#Region "Variable Letters"

    ' Properties
    Private _variableLetters As String = "x"
    <ComponentModel.Browsable(True)>
    <ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
    <ComponentModel.Editor(GetType(Properties.Editors.EditorVariableLetters), GetType(Drawing.Design.UITypeEditor))>
    Public Property VariableLetters() As String
        Get
            Return (_variableLetters)
        End Get
        Set(value As String)
            _variableLetters = value
        End Set
    End Property

#End Region

#Region "Property Grid"

#Region "       GetProperties"
    Public Overrides Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)

        ' Validates the specified parameters
        If (propGrid Is Nothing) Then Throw New ArgumentNullException("propGrid")
        Dim firstProperty As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim lastProperty As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        firstProperty = Me.GetInitialProperties(propGrid)

        ' Operations
        Dim propOperations = propGrid.AppendProperty(firstProperty, 2, "Operations", Me, "Operation", "")
        propOperations.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propOperations.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        ' One row per displayed value, so every checkbox is visible without scrolling.
        propOperations.Property.HeightMultiplier = propOperations.Property.Value.GetDisplayedValues.Length
        ' Changes here are tagged ExerciseSetGenerate and redraw the numbers; Variable Letters
        ' below is tagged ExerciseSetUpdate and only reassigns letters.
        propOperations.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        propOperations.Property.Comment = "Select the operations to include in the inequalities. NOTE: If no operations are selected, the activity will default to the addition operation."

        ' Variable Side
        Dim propVariableSide = propGrid.AppendProperty(firstProperty, 3, "Variable Side", Me, "VariableSide", "")
        propVariableSide.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propVariableSide.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        propVariableSide.Property.HeightMultiplier = propVariableSide.Property.Value.GetDisplayedValues().Length()
        propVariableSide.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        propVariableSide.Property.Comment = "Sets the side of the inequality that the variable will be placed on."

        ' Allow Negative Values
        Dim propAllowNegativeValues = propGrid.AppendProperty(firstProperty, 2, "Allow Negative Values", Me, "AllowNegativeValues", "")
        propAllowNegativeValues.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propAllowNegativeValues.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        propAllowNegativeValues.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        propAllowNegativeValues.Property.Comment = "Allows negative as well as postive values in the inequalities."

        ' Variable Letters
        Dim propVariableLetters = propGrid.AppendProperty(firstProperty, 1, "Variable Letters", Me, "VariableLetters", "")
        propVariableLetters.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        propVariableLetters.Property.Comment = "Sets the letters to represent the variables in the inequalities."

        Me.GetFinalProperties(propGrid)

    End Sub

#End Region 'GetProperties

#End Region 'Property Grid

#Region "Constructors"
#Region "       Inequalities"
    ''' <summary>Creates a new Inequalty exercise set.</summary>
    Public Sub New()

        ElementName = "Algebra.Inequalities"
        Me.Name = "Inequalities"
        Me.Instructions.Text = "Solve."
        Me.Title.Text = Me.Name
        Me.HasAnswerBank = True
        Me.Appearance.HasAnswerLines = False
        Me.Appearance.HasBackgroundGrid = False

    End Sub

#End Region 'Inequalities

#Region "       ExerciseSetGenerate"
    ''' <summary>Called when this exercise set is created and before it is added to a project.</summary>
    ''' <remarks>Any data needed will be generated and exercises will be created.</remarks>
    Public Overrides Sub ExerciseSetGenerate()

        ' Order matters: letters are assigned to the value sets made here, and exercises are built
        ' from the lettered value sets.
        GenerateNewData()
        UpdateValueSets()
        Me.CreateExercises()

        MyBase.ExerciseSetGenerate()

    End Sub

#End Region 'ExerciseSetGenerate

#Region "       ExerciseSetUpdate (Sub)"
    Public Overrides Sub ExerciseSetUpdate()

        ' No GenerateNewData here, so an update keeps every number and symbol and only draws the
        ' letters again.
        UpdateValueSets()

        Me.CreateExercises()

        MyBase.ExerciseSetUpdate()

    End Sub

#End Region 'ExerciseSetUpdate

#Region "       SetupAfterOpen (Sub))"
    ''' <summary>
    ''' Called after this exercise set is read in from an XML project file.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)

        ' Value sets were filled by ReadElement; exercises are rebuilt from them without new
        ' numbers or letters, then formatted and measured.
        Me.CreateExercises()
        Me.RefreshStructure()

        MyBase.SetupAfterOpen(width)

    End Sub 'Setup

#End Region 'SetupAfterOpen (Sub)

#End Region 'Constructors

#Region "Methods"
#Region "       GenerateNewData"
    Public Overrides Sub GenerateNewData()

        ' Counts exercises that were still duplicates after all six attempts; they are kept anyway
        ' and ShowDuplicates is raised.
        DuplicateCount = 0

        ' Generates an array containing the operations selected by the user
        Dim operationsArray As ArrayList = GetSelectedOperationsArray()
        ' GetSelectedOperationsArray always returns at least one entry, so generation continues
        ' past this check.
        If (operationsArray.Count = 0) Then Exit Sub

        ' Grabs a random value from the array
        Dim indexArray As ArrayList
        ' Entries of indexArray are used as positions in operationsArray, one per exercise.
        indexArray = Utilities.GetRandomIndexArray(operationsArray.Count, NumberOfExercises)

        ' Clears the value list before creating exercises
        m_valueSets.Clear()

        ' Creates exercises specified by the user
        Dim valueSet As InequalitiesValueSet
        For i = 0 To NumberOfExercises - 1

            valueSet = New InequalitiesValueSet

            ' Up to six attempts per exercise to find a value set that IsDuplicate does not match;
            ' the last attempt is kept even if it is a duplicate.
            For x As Integer = 0 To 5
                Dim operation As Integer = CInt(operationsArray(CInt(indexArray(i))))
                valueSet.Operation = operation

                Select Case operation
                    Case 0 ' Addition
                        valueSet.ElementOrder = FormWorkspace.MyRandom.Next(2) ' Formats -> x + #, # + x

                    Case 1 ' Subtraction
                        valueSet.ElementOrder = FormWorkspace.MyRandom.Next(2) ' Formats -> x - #, # - x

                    Case 2 ' Multiplication
                        valueSet.ElementOrder = 2

                    Case 3 ' Division
                        valueSet.ElementOrder = 3

                End Select

                ' Sets the variable side of the equation (left or right)
                Select Case VariableSide
                    Case InequalitiesVariableSideEnumeration.LeftSide
                        valueSet.VariableSide = 0

                    Case InequalitiesVariableSideEnumeration.RightSide
                        valueSet.VariableSide = 1

                    Case InequalitiesVariableSideEnumeration.Mixed ' Mixed
                        ' Mixed picks the side again for each exercise and attempt.
                        valueSet.VariableSide = FormWorkspace.MyRandom.Next(2)

                End Select

                ' Sets the inequality type
                Dim inequalityType As Integer = FormWorkspace.MyRandom.Next(4)
                valueSet.InequalitySymbol = GetInequalitySymbol(inequalityType)
                valueSet.ReversedInequalitySymbol = GetReversedInequalitySymbol(inequalityType)

                ' Actual math part begins here
                Dim LeftSideValue As Integer
                Dim RightSideValue As Integer

                Select Case operation
                    Case 0 ' Addition
                        ' Grabs the numbers for the two sides of the inequality
                        If (AllowNegativeValues) Then ' Negative values are to be allowed
                            ' Next(-10, 10) excludes 10, giving -10 to 9; zero is replaced so no
                            ' term is zero.
                            LeftSideValue = FormWorkspace.MyRandom.Next(-10, 10)
                            If (LeftSideValue = 0) Then LeftSideValue = 2
                            RightSideValue = FormWorkspace.MyRandom.Next(-10, 10)
                            If (RightSideValue = 0) Then RightSideValue = -2
                        Else ' Only positive values are allowed
                            LeftSideValue = FormWorkspace.MyRandom.Next(1, 10)
                            RightSideValue = FormWorkspace.MyRandom.Next(1, 10)
                        End If ' Negative values?

                        Dim positiveAddendHolder As Integer
                        ' Solving x + a ? b subtracts a from both sides and keeps the symbol; for
                        ' example a = 3, b = 7 gives x < 4 from x + 3 < 7.
                        positiveAddendHolder = RightSideValue - LeftSideValue
                        valueSet.FinalValue = positiveAddendHolder
                        valueSet.AnswerInequalitySymbol = valueSet.InequalitySymbol

                    Case 1 'Subtraction
                        ' Grabs the numbers for the two sides of the inequality
                        If (AllowNegativeValues) Then
                            ' LeftSideValue is at most 8, so the range for RightSideValue below is
                            ' never empty.
                            LeftSideValue = FormWorkspace.MyRandom.Next(-9, 9)
                            If (LeftSideValue = 0) Then LeftSideValue = 2
                        Else
                            LeftSideValue = FormWorkspace.MyRandom.Next(1, 9)
                        End If
                        ' RightSideValue is from LeftSideValue + 1 to 9, so it always exceeds
                        ' LeftSideValue and RightSideValue - LeftSideValue is at least 1.
                        RightSideValue = FormWorkspace.MyRandom.Next(LeftSideValue + 1, 10) ' Greater due to subtraction

                        ' Both branches give RightSideValue + LeftSideValue; for example x - 3 < 5
                        ' gives x < 8, and with LeftSideValue -2 the value 5 - 2 = 3.
                        If (valueSet.ElementOrder = 0) Then 'x - #
                            If (IsNegative(LeftSideValue)) Then
                                Dim positiveAddendHolder = ChangeNegativeToPositive(LeftSideValue)
                                valueSet.FinalValue = RightSideValue - positiveAddendHolder 'x - #
                                valueSet.AnswerInequalitySymbol = valueSet.InequalitySymbol
                            Else
                                Dim positiveAddendHolder = LeftSideValue
                                valueSet.FinalValue = RightSideValue + positiveAddendHolder 'x - #
                                valueSet.AnswerInequalitySymbol = valueSet.InequalitySymbol
                            End If
                        Else ' # - X
                            ' Dividing by -1 to isolate x reverses the symbol; for example 3 - x <
                            ' 5 gives -x < 2 and then x > -2.
                            If (IsNegative(LeftSideValue)) Then
                                Dim positiveAddendHolder = ChangeNegativeToPositive(LeftSideValue)
                                valueSet.FinalValue = ChangePositiveToNegative(RightSideValue + positiveAddendHolder) '- x + # = 
                                valueSet.AnswerInequalitySymbol = ReverseInequalitySymbol(valueSet.InequalitySymbol)
                            Else
                                Dim positiveAddendHolder = LeftSideValue
                                valueSet.FinalValue = ChangePositiveToNegative(RightSideValue - positiveAddendHolder) '- x + # = 
                                valueSet.AnswerInequalitySymbol = ReverseInequalitySymbol(valueSet.InequalitySymbol)
                            End If ' # - X
                        End If ' Subtraction Format

                    Case 2 'Multiplication
                        ' Grabs the numbers for the two sides of the inequality
                        Dim scalarMultiple As Integer
                        Dim RightMultiplicand As Integer

                        ' The factor for the left side
                        If (AllowNegativeValues) Then
                            ' Next(-4, 4) gives -4 to 3; zero coefficients are replaced, so
                            ' LeftSideValue is never zero and is a safe denominator below.
                            scalarMultiple = FormWorkspace.MyRandom.Next(-4, 4)
                            If (scalarMultiple = 0) Then scalarMultiple = 2
                            RightMultiplicand = FormWorkspace.MyRandom.Next(-7, 7)
                            If (RightMultiplicand = 0) Then
                                RightMultiplicand = 3 ' Ask an 8th grade teacher, don't want 0x = 6.
                            End If
                        Else
                            scalarMultiple = FormWorkspace.MyRandom.Next(1, 4)
                            RightMultiplicand = FormWorkspace.MyRandom.Next(2, 7) ' The factor for the right side
                        End If

                        ' Make the left side
                        LeftSideValue = scalarMultiple * RightMultiplicand

                        ' The factor for the right side
                        Dim attempt As Integer = 0

                        ' Up to three tries to get a right side that differs from the left; after
                        ' that the two sides may be equal.
                        Do
                            Dim RightMultiplicand1 As Integer
                            ' Always 2 to 6, so RightSideValue has the sign of scalarMultiple and
                            ' is never zero.
                            RightMultiplicand1 = FormWorkspace.MyRandom.Next(2, 7) ' The factor for the right side

                            ' Make the right side
                            RightSideValue = scalarMultiple * RightMultiplicand1
                            ' If the value is different exit loop
                            If (RightSideValue <> LeftSideValue) Then Exit Do
                            attempt += 1
                        Loop While attempt <= 2

                        ' This so there are no negative answers ever.
                        Dim RightMultiplicand2 As Integer = Math.Abs(LeftSideValue)
                        Dim scalarMultiple2 As Integer = Math.Abs(RightSideValue)
                        Dim scalarMultiple1 As New Fractions.Fraction(scalarMultiple2, RightMultiplicand2, 0)
                        ' For example left 6 and right 10 reduce to 5/3, kept as numerator 5 and
                        ' denominator 3; left 6 and right 12 reduce to 2/1 and give a whole
                        ' FinalValue.
                        scalarMultiple1.ToLowestTerms()

                        ' Make sure answer is not a remainder
                        If (Not HasRemainder(scalarMultiple1.Numerator, scalarMultiple1.Denominator)) Then
                            scalarMultiple1.ToMixedNumber()
                            valueSet.FinalValue = scalarMultiple1.CardinalNumber()
                        Else
                            valueSet.FinalValueNumerator = scalarMultiple1.Numerator
                            valueSet.FinalValueDenominator = scalarMultiple1.Denominator
                        End If 'This so there are no negative answers ever.

                        ' A negative left side reverses the symbol in the answer.
                        If IsNegative(LeftSideValue) Then
                            valueSet.AnswerInequalitySymbol = ReverseInequalitySymbol(valueSet.InequalitySymbol)
                        Else
                            valueSet.AnswerInequalitySymbol = valueSet.InequalitySymbol
                        End If

                    Case 3 'Division
                        ' Grabs the numbers for the two sides of the inequality
                        If (AllowNegativeValues) Then ' Negative values are to be allowed
                            ' Next(-9, 9) gives -9 to 8; zeros are replaced by 2 on the left and
                            ' -2 on the right.
                            LeftSideValue = FormWorkspace.MyRandom.Next(-9, 9)
                            If (LeftSideValue = 0) Then LeftSideValue = 2
                            RightSideValue = FormWorkspace.MyRandom.Next(-9, 9)
                            If (RightSideValue = 0) Then RightSideValue = -2
                        Else ' Only positive values are allowed
                            LeftSideValue = FormWorkspace.MyRandom.Next(1, 9)
                            RightSideValue = FormWorkspace.MyRandom.Next(1, 9)
                        End If ' Negative Values
                        valueSet.AnswerInequalitySymbol = valueSet.InequalitySymbol
                        If IsNegative(LeftSideValue) Then
                            valueSet.AnswerInequalitySymbol = ReverseInequalitySymbol(valueSet.InequalitySymbol)
                            Dim scalarMultiple = Math.Abs(LeftSideValue)
                            If IsNegative(RightSideValue) Then
                                Dim rightMultiplicand2 = Math.Abs(RightSideValue)
                            End If
                        End If 'This so there are no negative answers ever.

                        ' Solving x / a ? b multiplies both sides by a; for example x / 3 < 4
                        ' gives x < 12, with the symbol reversed above when a is negative.
                        valueSet.FinalValue = LeftSideValue * RightSideValue

                End Select ' Operation

                ' Values for the two sides of the inequality
                valueSet.LeftSideValue = LeftSideValue
                valueSet.RightSideValue = RightSideValue

                ' Makes sure only unique exercises are created
                If (IsDuplicate(valueSet) = False) Then
                    Exit For
                Else
                    If (x = 5) Then DuplicateCount += 1
                End If

            Next

            ' Adds the value set to be used in the exercises
            m_valueSets.Add(valueSet)
        Next

        If (DuplicateCount > 0) Then ShowDuplicates = True

    End Sub

#End Region 'GenerateNewData

#Region "       IsDuplicate"
    ''' <summary>
    ''' ElementOrder and VariableLetter are not compared, so x + 3 and 3 + x with the same numbers,
    ''' symbol and side count as duplicates.
    ''' </summary>
    Private Function IsDuplicate(myValueSet As InequalitiesValueSet) As Boolean

        For i = 0 To m_valueSets.Count - 1
            If (m_valueSets(i).LeftSideValue = myValueSet.LeftSideValue) AndAlso _
                (m_valueSets(i).RightSideValue = myValueSet.RightSideValue) AndAlso _
                (m_valueSets(i).Operation = myValueSet.Operation) AndAlso _
                (m_valueSets(i).InequalitySymbol = myValueSet.InequalitySymbol) AndAlso _
                (m_valueSets(i).VariableSide = myValueSet.VariableSide) Then

                Return (True)
            End If
        Next

        Return (False)

    End Function 'IsDuplicate


#End Region 'IsDuplicate

#Region "       GetSelectedOperationsArray"
    ''' <summary>
    ''' Maps the Operation flags to codes 0 to 3 as used in GenerateNewData, and never returns an
    ''' empty list.
    ''' </summary>
    Private Function GetSelectedOperationsArray() As ArrayList

        Dim operationsArray As New ArrayList

        If (Me.Operation And InequalitiesOperationsEnumeration.Addition) = InequalitiesOperationsEnumeration.Addition Then
            operationsArray.Add(0)
        End If
        If (Me.Operation And InequalitiesOperationsEnumeration.Subtraction) = InequalitiesOperationsEnumeration.Subtraction Then
            operationsArray.Add(1)
        End If
        If (Me.Operation And InequalitiesOperationsEnumeration.Multiplication) = InequalitiesOperationsEnumeration.Multiplication Then
            operationsArray.Add(2)
        End If
        If (Me.Operation And InequalitiesOperationsEnumeration.Division) = InequalitiesOperationsEnumeration.Division Then
            operationsArray.Add(3)
        End If

        ' If no operations were selected, use addition by default.
        If (operationsArray.Count = 0) Then operationsArray.Add(0)

        Return (operationsArray)

    End Function 'GetSelectedOperationsArray


#End Region 'GetSelectedOperationsArray

#Region "       GetInequalitySymbol"
    Private Function GetInequalitySymbol(ByVal inequalityType As Integer) As String

        Dim sign As String = String.Empty

        Select Case inequalityType
            Case 0 ' Less than
                sign = "<"

            Case 1 ' Less than or equal
                sign = "≤"

            Case 2 ' Greater than
                sign = ">"

            Case 3 ' Greater than or equal
                sign = "≥"

        End Select

        Return (sign)

    End Function 'GetInequalitySymbol

#End Region 'GetInequalitySymbol

#Region "       GetReversedInequalitySymbol"
    ''' <summary>
    ''' Gives the opposite of GetInequalitySymbol for the same type, for example type 0 gives "&gt;"
    ''' against "&lt;".
    ''' </summary>
    Private Function GetReversedInequalitySymbol(ByVal inequalityType As Integer) As String

        Dim sign As String = String.Empty

        Select Case inequalityType
            Case 0 ' Less than
                sign = ">"

            Case 1 ' Less than or equal
                sign = "≥"

            Case 2 ' Greater than
                sign = "<"

            Case 3 ' Greater than or equal
                sign = "≤"

        End Select

        Return (sign)

    End Function 'GetReversedInequalitySymbol

#End Region 'GetReversedInequalitySymbol

#Region "       ReverseInequalitySymbol"
    ''' <summary>
    ''' Any symbol outside the four handled ones comes back as an empty string.
    ''' </summary>
    Private Function ReverseInequalitySymbol(ByVal inequalitySymbol As String) As String

        Dim inequality As String = String.Empty

        Select Case inequalitySymbol
            Case "<"
                inequality = ">"
            Case ">"
                inequality = "<"
            Case "≤"
                inequality = "≥"
            Case "≥"
                inequality = "≤"
        End Select

        Return (inequality)

    End Function 'ReverseInequalitySymbol

#End Region 'ReverseInequalitySymbol

#Region "       UpdateValueSets"
    Private Sub UpdateValueSets()

        ' Split up the variable letters string
        Dim delimiter As Char = "|"c
        ' Letters are separated by "|"; each exercise gets a random one, so letters may repeat
        ' across exercises.
        Dim separators As String() = VariableLetters.Split(delimiter)
        Dim variableLettersLength As Integer = separators.Length

        ' Grabs a unique random number to index the variable letters array
        Dim indexer As Integer

        ' Create a string to hold variable letters for the current equation
        Dim myVariableLetter As String = String.Empty

        For Each valueSet In m_valueSets
            ' Determines the variable letter
            indexer = FormWorkspace.MyRandom.Next(variableLettersLength)
            valueSet.VariableLetter = separators(indexer)
        Next

    End Sub 'UpdateValueSets

#End Region 'UpdateValueSets

#Region "       CreateExercises"
    Private Sub CreateExercises()

        ' Clears the collection of exercises
        Me.Items.Clear()

        ' Loops through each value set to create exercises
        Dim equationsDefinedVariableExercise As InequalitiesExercise
        For Each equationsDefinedVariableValueSet In m_valueSets
            equationsDefinedVariableValueSet.CreateQuestionElements()
            equationsDefinedVariableValueSet.CreateAnswerElements()
            equationsDefinedVariableExercise = New InequalitiesExercise(equationsDefinedVariableValueSet)
            Me.Items.Add(equationsDefinedVariableExercise)
        Next

    End Sub 'CreateExercises

    ''' <summary>The value sets are shuffled, so the saved document keeps the new order.</summary>
    Public Overrides Sub Shuffle()
        NumerationProperties.Shuffle(m_valueSets)
        Me.CreateExercises()
        Me.RefreshStructure()
    End Sub


#End Region 'CreateExercises

#Region "Refresh"
#Region "       Refresh"
    Public Overrides Sub Refresh()

        MyBase.Refresh()
        Me.RefreshStructure()

    End Sub

#End Region 'Refresh

#Region "       RefreshStructure"
    Private Sub RefreshStructure()

        For Each exercise As InequalitiesExercise In Me.Items
            exercise.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
        Next

        ' A separate pass, so dimensions are measured only after every exercise has its new fonts
        ' and colours.
        For Each exercise As InequalitiesExercise In Me.Items
            exercise.CalculateDimensions()
        Next

    End Sub 'RefreshStructure

#End Region 'RefreshStructure

#End Region 'Refresh

#Region "WriteXml"
    Public Overrides Function WriteElement(myWriter As XmlWriter) As XmlWriter

        If myWriter Is Nothing Then Throw New System.ArgumentNullException("writer")

        ' Value sets are written after the general properties and base content, inside their own
        ' ValueSets element in the same namespace.
        myWriter.WriteStartElement(ElementName, "http://www.zallalor.com")

        myWriter = XmlUtilities.WriteProperties(myWriter, Me, "General")
        myWriter = MyBase.WriteElement(myWriter)

        myWriter.WriteStartElement("ValueSets", "http://www.zallalor.com")

        For Each variable As InequalitiesValueSet In m_valueSets
            myWriter = variable.WriteXml(myWriter)
        Next

        myWriter.WriteEndElement() 'ValueSets

        myWriter.WriteEndElement() ' Algebra.Inequalities

        Return (myWriter)

    End Function

    Public Overrides Function WriteOptions(ByVal myWriter As XmlWriter) As XmlWriter

        If myWriter Is Nothing Then
            Throw New System.ArgumentNullException("writer")
        End If

        myWriter = XmlUtilities.WriteProperties(myWriter, Me, "General")
        myWriter = MyBase.WriteOptions(myWriter)

        Return (myWriter)

    End Function 'WriteOptions

#End Region 'WriteXml

#Region "ReadXml"
    Public Overrides Sub ReadElement(ByVal myIterator As XPath.XPathNodeIterator)
        Dim myNodeIterator As XPath.XPathNodeIterator

        If myIterator IsNot Nothing Then

            XmlUtilities.ReadProperties(myIterator, Me, "General", False)
            MyBase.ReadElement(myIterator)

            ' Only the first ValueSets element is read; the children of each value-set element are
            ' passed to its ReadXml.
            Dim parentIterator = myIterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            parentIterator.MoveNext()
            myNodeIterator = parentIterator.Current.SelectChildren(XPath.XPathNodeType.Element)

            If myNodeIterator.Count > 0 Then

                While myNodeIterator.MoveNext
                    Dim nodeIterator = myNodeIterator.Current.SelectChildren(XPath.XPathNodeType.Element)
                    Dim ve As New InequalitiesValueSet()
                    ve.ReadXml(nodeIterator)
                    ' Appended to any value sets already held; the list is not cleared here.
                    m_valueSets.Add(ve)
                End While ' Loop myNodeIterator

            End If 'Count > 0
        End If 'Empty

    End Sub 'ReadElement

    Public Overrides Sub ReadOptions(ByVal myIterator As XPath.XPathNodeIterator)

        If myIterator IsNot Nothing Then
            XmlUtilities.ReadProperties(myIterator, Me, "General", False)
            MyBase.ReadOptions(myIterator)
        End If

    End Sub 'ReadOptions

#End Region 'ReadXml

#Region "Edit"
#Region "       EditItem"
    Public Overrides Function EditItem(item As Items.Item) As Boolean

        If (item IsNot Nothing) Then
            If (item.ItemType = Enumerations.ItemTypeEnumeration.Exercise) Then
                Dim exercise As InequalitiesExercise = TryCast(item, InequalitiesExercise)

                If (exercise IsNot Nothing) Then
                    If (exercise.Edit) Then
                        ' The answer bank is refreshed only when the edit reports a change.
                        Me.AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireStringSolution)
                        Return (True)
                    End If
                End If
            End If
        End If

        Return (False)

    End Function 'EditItem

#End Region 'EditItem

#Region "       EditElement"
    ''' <summary>
    ''' This method is used to invoke a dialog to edit the properties of the exercse set's instuctions -OR- 
    ''' in the case of exercise sets without instructions -OR- when an exercise set has no selected items.
    ''' </summary>
    Public Overrides Function EditElement1() As Boolean

        ' If this method is not overridden, then the dialog is not invoked
        ' Some exercise sets do not have instructions, so the exercise set must override this dialog to invoke another dialog
        ' If the exercise set is only a group of selected items or the method is overridden, the method should return true to indicate
        ' that the property grid should be updated.
        Return (False) ' the dialog will not be invoked

    End Function 'EditElement1

#End Region 'EditElement

#End Region 'Edit

#Region "Clone"

    Public Overrides Function Clone() As Object
        ' MemberwiseClone would share m_valueSets with the original, so the collection is replaced
        ' by a cloned one before the base Clone overload fills in the rest.
        Dim inequalitiesClone As Inequalities = DirectCast(MemberwiseClone(), Inequalities)

        inequalitiesClone.m_valueSets = DirectCast(m_valueSets.Clone(), MyCollections.TCollection(Of InequalitiesValueSet))

        inequalitiesClone = DirectCast(Me.Clone(inequalitiesClone), Inequalities)

        Return (inequalitiesClone)

    End Function

#End Region 'Clone

#End Region 'Methods

End Class

End Namespace
