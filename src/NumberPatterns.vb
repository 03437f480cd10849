' Builds "find the pattern" worksheets. Each exercise shows seven terms of a random integer
' sequence and hides the next two terms as the answer. Sequences are easy (constant step) or
' difficult (alternating, doubling or growing steps), and may be scaled to tenths. GenerateNewData
' fills ValueSets, CreateExercises turns each value set into one exercise in Items at the same
' index, and CreateStructure and RefreshStructure then build and lay them out. ValueSets and the
' settings are written to and read from XML, so a reopened document rebuilds its exercises from
' the stored sets instead of drawing new ones.
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports VisualHint.SmartPropertyGrid
Imports System.Xml
Imports System.Xml.XPath

Public Class NumberPatterns
  Inherits ExerciseSet

  Public Sub New()

    ' ElementName becomes the XML element name that WriteElement opens for this set.
    ElementName = "NumberPatterns"
    Name = "Number Patterns"

    ' HasAnswerBank is set because each solution string is also kept in an answer bank, which
    ' EditItem updates.
    Instructions.Text = "Find the pattern."
    Title.Text = Name
    HasAnswerBank = True

  End Sub

#Region "Property"
  ''' <summary>
  ''' Holds the generated or loaded patterns. CreateExercises builds Items from it, so the two stay
  ''' in matching order.
  ''' </summary>
  Private _valueSets As _
    New TCollection(Of NumberPatternsValueSet)
  ''' <summary>
  ''' Returns the live collection itself, so callers that clear or add to it change what the next
  ''' CreateExercises builds.
  ''' </summary>
  Public ReadOnly Property ValueSets As TCollection(Of NumberPatternsValueSet)
    Get
      Return _valueSets
    End Get
  End Property

  ''' <summary>
  ''' Read by GenerateNewData to choose between GetEasyPattern and GetDifficultPattern, or to choose
  ''' randomly per attempt when set to Mixed.
  ''' </summary>
  Private _difficulty As NumberPatternsDifficultyEnumeration = NumberPatternsDifficultyEnumeration.Easy
  <System.ComponentModel.Browsable(True)>
  <PropertyValueDisplayedAs("Easy Patterns", "Difficult Patterns", "Mixed")>
  Public Property Difficulty As NumberPatternsDifficultyEnumeration
    Get
      Return _difficulty
    End Get
    Set(value As NumberPatternsDifficultyEnumeration)
      _difficulty = value
    End Set
  End Property

  ''' <summary>
  ''' Read by GenerateNewData to decide whether patterns are scaled by 0.1, or to decide randomly
  ''' per attempt when set to Mixed.
  ''' </summary>
  Private _decimals As NumberPatternsDecimalsEnumeration = NumberPatternsDecimalsEnumeration.NoDecimals
  <System.ComponentModel.Browsable(True)>
  <PropertyValueDisplayedAs("No Decimals", "Decimals", "Mixed")>
  Public Property Decimals As NumberPatternsDecimalsEnumeration
    Get
      Return _decimals
    End Get
    Set(value As NumberPatternsDecimalsEnumeration)
      _decimals = value
    End Set
  End Property


#End Region

  Public Overrides Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)

    If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))

    Dim propGroup As PropertyEnumerator = Nothing
    Dim header As PropertyEnumerator = Nothing

    ' GetInitialProperties supplies the group the two settings are appended under.
    ' GetFinalProperties adds whatever follows them.
    propGroup = GetInitialProperties(propGrid)

    header = propGrid.AppendProperty(propGroup, 3, "Level of Difficulty", Me, "Difficulty", "")
    header.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
    header.Property.Value.Look = New PropertyRadioButtonLook
    ' Each setting has three displayed values, so the row is made three lines tall and every radio
    ' button gets its own line.
    header.Property.HeightMultiplier = header.Property.Value.GetDisplayedValues.Length
    ' Both settings only take effect in GenerateNewData, so they carry the ExerciseSetGenerate tag
    ' rather than a display-only one.
    header.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    header.Property.Comment = "Sets the level of difficulty of the patterns."

    header = propGrid.AppendProperty(propGroup, 3, "Decimals", Me, "Decimals", "")
    header.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
    header.Property.Value.Look = New PropertyRadioButtonLook
    header.Property.HeightMultiplier = header.Property.Value.GetDisplayedValues.Length
    header.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    header.Property.Comment = "Sets whether decimals are used in the patterns."

    GetFinalProperties(propGrid)

  End Sub

  ''' <summary>
  ''' The order matters: fresh value sets first, then exercises built from them, then their
  ''' structure, and only then the base class work.
  ''' </summary>
  Public Overrides Sub ExerciseSetGenerate()

    GenerateNewData()
    CreateExercises()
    CreateStructure()
    MyBase.ExerciseSetGenerate()

  End Sub

  ''' <summary>
  ''' Unlike ExerciseSetGenerate, this skips GenerateNewData, so the value sets read by ReadElement
  ''' are reused. An opened document therefore keeps its patterns.
  ''' </summary>
  Public Overrides Sub SetupAfterOpen(width As Integer)

    CreateExercises()
    CreateStructure()
    RefreshStructure()
    MyBase.SetupAfterOpen(width)

  End Sub

  ''' <summary>
  ''' The base refresh runs before the exercises are reformatted and measured again.
  ''' </summary>
  Public Overrides Sub Refresh()
    MyBase.Refresh()
    RefreshStructure()
  End Sub

  Public Overrides Sub ExerciseSetUpdate()
    MyBase.ExerciseSetUpdate()
  End Sub

  ''' <summary>
  ''' Replaces ValueSets with NumberOfExercises new patterns. Each pattern is redrawn until its text
  ''' differs from every earlier one, with at most 2001 attempts.
  ''' </summary>
  Public Overrides Sub GenerateNewData()

    Dim ValueSet As NumberPatternsValueSet
    Dim pattern As String = String.Empty
    Dim solution As String = String.Empty
    Dim attempt As Integer
    Dim duplicate As Boolean

    Dim isDecimals As Boolean
    Dim decmixed As Boolean

    ' isDecimals and decmixed both start False. Only the Mixed case sets decmixed, which makes the
    ' choice random on every attempt below.
    Select Case Decimals
      Case NumberPatternsDecimalsEnumeration.NoDecimals
        isDecimals = False
      Case NumberPatternsDecimalsEnumeration.Decimals
        isDecimals = True
      Case NumberPatternsDecimalsEnumeration.Mixed
        decmixed = True

    End Select

    Dim difficult As Boolean
    Dim difmixed As Boolean

    Select Case Difficulty
      Case NumberPatternsDifficultyEnumeration.Easy
        difficult = False
      Case NumberPatternsDifficultyEnumeration.Difficult
        difficult = True
      Case NumberPatternsDifficultyEnumeration.Mixed
        difmixed = True

    End Select

    ' Clearing first keeps the duplicate scan limited to sets made in this run, and DuplicateCount
    ' starts fresh for ShowDuplicates.
    ValueSets.Clear()
    DuplicateCount = 0

    For i = 0 To NumberOfExercises - 1
      'keep checking new ValueSet for duplicates
      'give up after 2000 iterations and accept the ValueSet.
      For attempt = 0 To 2000

        ' With Mixed, Next(2) gives 0 or 1, so each attempt can switch between decimals and whole
        ' numbers. A retried pattern may therefore differ in kind as well as in value.
        If decmixed Then
          isDecimals = CBool(FormWorkspace.MyRandom.Next(2))
        End If
        If difmixed Then
          difficult = CBool(FormWorkspace.MyRandom.Next(2))
        End If

        If difficult Then
          GetDifficultPattern(pattern, solution, isDecimals)
        Else
          GetEasyPattern(pattern, solution, isDecimals)
        End If

        ' Only the pattern strings are compared, and only against sets already added (indices 0 to
        ' i-1). For i = 0 the loop body never runs, so the first pattern is always accepted.
        For j As Integer = 0 To i - 1
          If pattern = ValueSets.Item(j).Pattern Then
            duplicate = True
            Exit For
          Else
            duplicate = False
          End If
        Next

        If Not duplicate Then
          ValueSet = New NumberPatternsValueSet
          ValueSet.Pattern = pattern
          ValueSet.Solution = solution
          ValueSets.Add(ValueSet)
          Exit For
        Else
          ' On the final attempt the duplicate is kept anyway and counted. Without this branch the
          ' exercise would be skipped and ValueSets would fall short of NumberOfExercises.
          If attempt = 2000 Then
            ValueSet = New NumberPatternsValueSet
            ValueSet.Pattern = pattern
            ValueSet.Solution = solution
            ValueSets.Add(ValueSet)
            DuplicateCount += 1
          End If
        End If

      Next
    Next

    ' ShowDuplicates is only ever turned on here, never reset to False.
    If DuplicateCount > 0 Then
      ShowDuplicates = True
    End If

  End Sub

  ''' <summary>
  ''' Returns, through the ByRef arguments, seven comma-separated terms and a solution of two terms
  ''' plus the rule. It picks one of four constant-step sequences. Example for type 0 with start 10
  ''' and increment 3: the pattern is "10, 13, 16, 19, 22, 25, 28, " and the solution is "31, 34 (+
  ''' 3)".
  ''' </summary>
  Private Sub GetEasyPattern(ByRef pattern As String, ByRef solution As String, isDecimals As Boolean)

    Dim pattern1 As Single
    Dim pattern2 As Single
    Dim pattern3 As Single
    Dim pattern4 As Single
    Dim pattern5 As Single
    Dim pattern6 As Single
    Dim pattern7 As Single
    Dim solution1 As Single
    Dim solution2 As Single

    Dim patternType As Integer
    Dim start As Integer
    Dim increment As Integer
    Dim text As String = String.Empty

    ' Next(4) yields 0 to 3, so exactly one of the four branches below always runs.
    patternType = FormWorkspace.MyRandom.Next(4)

    If patternType = 0 Then
      'add int
      start = FormWorkspace.MyRandom.Next(70)
      ' Next(4) + 2 gives steps of 2 to 5. Type 1 uses 6 to 9 for larger jumps.
      increment = FormWorkspace.MyRandom.Next(4) + 2
      If isDecimals Then
        text = "(+ " & (increment * 0.1) & ")"
      Else
        text = "(+ " & increment & ")"
      End If

      pattern1 = start
      pattern2 = pattern1 + increment
      pattern3 = pattern2 + increment
      pattern4 = pattern3 + increment
      pattern5 = pattern4 + increment
      pattern6 = pattern5 + increment
      pattern7 = pattern6 + increment
      solution1 = pattern7 + increment
      solution2 = solution1 + increment
    ElseIf patternType = 1 Then
      'add int
      start = FormWorkspace.MyRandom.Next(30)
      increment = FormWorkspace.MyRandom.Next(4) + 6
      If isDecimals Then
        text = "(+ " & increment * 0.1 & ")"
      Else
        text = "(+ " & increment & ")"
      End If

      pattern1 = start
      pattern2 = pattern1 + increment
      pattern3 = pattern2 + increment
      pattern4 = pattern3 + increment
      pattern5 = pattern4 + increment
      pattern6 = pattern5 + increment
      pattern7 = pattern6 + increment
      solution1 = pattern7 + increment
      solution2 = solution1 + increment
    ElseIf patternType = 2 Then
      'subtract int
      start = FormWorkspace.MyRandom.Next(40) + 45
      increment = FormWorkspace.MyRandom.Next(4) + 2
      If isDecimals Then
        text = "(- " & increment * 0.1 & ")"
      Else
        text = "(- " & increment & ")"
      End If

      pattern1 = start
      pattern2 = pattern1 - increment
      pattern3 = pattern2 - increment
      pattern4 = pattern3 - increment
      pattern5 = pattern4 - increment
      pattern6 = pattern5 - increment
      pattern7 = pattern6 - increment
      solution1 = pattern7 - increment
      solution2 = solution1 - increment
    ElseIf patternType = 3 Then
      'subtract int
      start = FormWorkspace.MyRandom.Next(25) + 75
      increment = FormWorkspace.MyRandom.Next(4) + 6
      If isDecimals Then
        text = "(- " & increment * 0.1 & ")"
      Else
        text = "(- " & increment & ")"
      End If

      pattern1 = start
      pattern2 = pattern1 - increment
      pattern3 = pattern2 - increment
      pattern4 = pattern3 - increment
      pattern5 = pattern4 - increment
      pattern6 = pattern5 - increment
      pattern7 = pattern6 - increment
      solution1 = pattern7 - increment
      solution2 = solution1 - increment
    End If

    ' All terms are computed as integers first and only then scaled by 0.1. In tenths mode, start
    ' 10 with step 3 shows as 1, 1.3, 1.6 and so on, matching the increment * 0.1 shown in text.
    If isDecimals Then
      pattern1 *= 0.1
      pattern2 *= 0.1
      pattern3 *= 0.1
      pattern4 *= 0.1
      pattern5 *= 0.1
      pattern6 *= 0.1
      pattern7 *= 0.1
      solution1 *= 0.1
      solution2 *= 0.1
    End If

    ' The pattern ends with ", " so the two hidden terms read as the continuation. The solution
    ' adds the rule in parentheses after a space.
    pattern = pattern1 & ", " & pattern2 & ", " & pattern3 & ", " & pattern4 & ", " & pattern5 & ", " & pattern6 & ", " & pattern7 & ", "
    solution = solution1 & ", " & solution2 & " " & text

  End Sub

  ''' <summary>
  ''' Same contract as GetEasyPattern, but it chooses among twelve rules: alternating add and
  ''' subtract steps, doubling with an added or subtracted step, and steps that grow or shrink each
  ''' time. Start and step ranges differ per branch.
  ''' </summary>
  Private Sub GetDifficultPattern(ByRef pattern As String, ByRef solution As String, isDecimals As Boolean)

    Dim pattern1 As Single
    Dim pattern2 As Single
    Dim pattern3 As Single
    Dim pattern4 As Single
    Dim pattern5 As Single
    Dim pattern6 As Single
    Dim pattern7 As Single
    Dim solution1 As Single
    Dim solution2 As Single

    Dim patternType As Integer
    Dim start As Integer
    Dim increment As Integer
    Dim reoccur As Integer
    Dim text As String = String.Empty


    ' Next(12) yields 0 to 11, and each value has its own branch below.
    patternType = FormWorkspace.MyRandom.Next(12)
    If patternType = 0 Then
      'add int sub int
      start = FormWorkspace.MyRandom.Next(60) + 10
      increment = FormWorkspace.MyRandom.Next(7) + 2
      ' reoccur is 1 to increment. Example with start 10, increment 3, reoccur 2: 10, 13, 11, 15,
      ' 13, 18, 16 with solution 22, 20, because the added step grows by one each time.
      reoccur = FormWorkspace.MyRandom.Next(increment) + 1
      If isDecimals Then
        text = "(+ " & increment * 0.1 & " - " & reoccur * 0.1 & " + " & (increment + 1) * 0.1 & " - " & reoccur * 0.1 & " + " & (increment + 2) * 0.1 & "...)"
      Else
        text = "(+ " & increment & " - " & reoccur & " + " & increment + 1 & " - " & reoccur & " + " & increment + 2 & " - " & reoccur & "...)"
      End If

      pattern1 = start
      pattern2 = pattern1 + increment
      pattern3 = pattern2 - reoccur
      pattern4 = pattern3 + (increment + 1)
      pattern5 = pattern4 - reoccur
      pattern6 = pattern5 + (increment + 2)
      pattern7 = pattern6 - reoccur
      solution1 = pattern7 + (increment + 3)
      solution2 = solution1 - reoccur
    ElseIf patternType = 1 Then
      'sub int add int
      start = FormWorkspace.MyRandom.Next(50) + 40
      increment = FormWorkspace.MyRandom.Next(7) + 2
      ' The net change is -4 * increment - 6 + 4 * reoccur. With the smallest start of 40,
      ' increment 8 and reoccur 1, the lowest term is 5, so values stay positive.
      reoccur = FormWorkspace.MyRandom.Next(increment) + 1
      If isDecimals Then
        text = "(- " & increment * 0.1 & " + " & reoccur * 0.1 & " - " & (increment + 1) * 0.1 & " + " & reoccur * 0.1 & " - " & (increment + 2) * 0.1 & "...)"
      Else
        text = "(- " & increment & " + " & reoccur & " - " & increment + 1 & " + " & reoccur & " - " & increment + 2 & " + " & reoccur & "...)"
      End If

      pattern1 = start
      pattern2 = pattern1 - increment
      pattern3 = pattern2 + reoccur
      pattern4 = pattern3 - (increment + 1)
      pattern5 = pattern4 + reoccur
      pattern6 = pattern5 - (increment + 2)
      pattern7 = pattern6 + reoccur
      solution1 = pattern7 - (increment + 3)
      solution2 = solution1 + reoccur
    ElseIf patternType = 2 Then
      'add int sub int
      start = FormWorkspace.MyRandom.Next(60) + 10
      increment = FormWorkspace.MyRandom.Next(5) + 2
      ' Next(increment - 1) + 1 makes reoccur 1 to increment - 1, always below increment, so the
      ' sequence rises overall. When increment is 2, reoccur is always 1.
      reoccur = FormWorkspace.MyRandom.Next(increment - 1) + 1
      If isDecimals Then
        text = "(+ " & increment * 0.1 & " - " & reoccur * 0.1 & " + " & increment * 0.1 & " - " & reoccur * 0.1 & " + " & increment * 0.1 & "...)"
      Else
        text = "(+ " & increment & " - " & reoccur & " + " & increment & " - " & reoccur & " + " & increment & " - " & reoccur & "...)"
      End If

      pattern1 = start
      pattern2 = pattern1 + increment
      pattern3 = pattern2 - reoccur
      pattern4 = pattern3 + increment
      pattern5 = pattern4 - reoccur
      pattern6 = pattern5 + increment
      pattern7 = pattern6 - reoccur
      solution1 = pattern7 + increment
      solution2 = solution1 - reoccur
    ElseIf patternType = 3 Then
      'sub int add int
      start = FormWorkspace.MyRandom.Next(60) + 5
      increment = FormWorkspace.MyRandom.Next(5) + 1
      ' reoccur is increment + 1 to increment + 5, always larger than increment, so each down-up
      ' pair rises. Since start is at least 5 and increment at most 5, the second term is never
      ' below 0.
      reoccur = FormWorkspace.MyRandom.Next(5) + increment + 1
      If isDecimals Then
        text = "(- " & increment * 0.1 & " + " & reoccur * 0.1 & " - " & increment * 0.1 & " + " & reoccur * 0.1 & " - " & increment * 0.1 & "...)"
      Else
        text = "(- " & increment & " + " & reoccur & " - " & increment & " + " & reoccur & " - " & increment & " + " & reoccur & "...)"
      End If

      pattern1 = start
      pattern2 = pattern1 - increment
      pattern3 = pattern2 + reoccur
      pattern4 = pattern3 - increment
      pattern5 = pattern4 + reoccur
      pattern6 = pattern5 - increment
      pattern7 = pattern6 + reoccur
      solution1 = pattern7 - increment
      solution2 = solution1 + reoccur
    ElseIf patternType = 4 Then
      'times 2 add int
      start = FormWorkspace.MyRandom.Next(4) + 1
      increment = FormWorkspace.MyRandom.Next(3) + 1
      If isDecimals Then
        text = "(x 2 + " & increment * 0.1 & " x 2 + " & increment * 0.1 & " x 2 + " & increment * 0.1 & "...)"
      Else
        text = "(x 2 + " & increment & " x 2 + " & increment & " x 2 + " & increment & "...)"
      End If

      pattern1 = start
      pattern2 = pattern1 * 2
      pattern3 = pattern2 + increment
      pattern4 = pattern3 * 2
      pattern5 = pattern4 + increment
      pattern6 = pattern5 * 2
      pattern7 = pattern6 + increment
      solution1 = pattern7 * 2
      solution2 = solution1 + increment
    ElseIf patternType = 5 Then
      'times 2 sub int
      start = FormWorkspace.MyRandom.Next(6) + 2
      ' increment is 1 to start - 1, so 2 * start - increment stays above start and the sequence
      ' keeps growing. Example with start 5 and increment 2: 5, 10, 8, 16, 14, 28, 26, 52, 50.
      increment = FormWorkspace.MyRandom.Next(start - 1) + 1
      If isDecimals Then
        text = "(x 2 - " & increment * 0.1 & " x 2 - " & increment * 0.1 & " x 2 - " & increment * 0.1 & "...)"
      Else
        text = "(x 2 - " & increment & " x 2 - " & increment & " x 2 - " & increment & "...)"
      End If

      pattern1 = start
      pattern2 = pattern1 * 2
      pattern3 = pattern2 - increment
      pattern4 = pattern3 * 2
      pattern5 = pattern4 - increment
      pattern6 = pattern5 * 2
      pattern7 = pattern6 - increment
      solution1 = pattern7 * 2
      solution2 = solution1 - increment
    ElseIf patternType = 6 Then
      'add adding int
      start = FormWorkspace.MyRandom.Next(50)
      ' The step shrinks by one each term, from increment down to increment - 7. With increment 7
      ' the last step adds 0, so both solution terms are equal.
      increment = FormWorkspace.MyRandom.Next(4) + 7
      If isDecimals Then
        text = "(+ " & increment * 0.1 & " + " & (increment - 1) * 0.1 & " + " & (increment - 2) * 0.1 & " + " & (increment - 3) * 0.1 & "...)"
      Else
        text = "(+ " & increment & " + " & increment - 1 & " + " & increment - 2 & " + " & increment - 3 & "...)"
      End If

      pattern1 = start
      pattern2 = pattern1 + increment
      pattern3 = pattern2 + (increment - 1)
      pattern4 = pattern3 + (increment - 2)
      pattern5 = pattern4 + (increment - 3)
      pattern6 = pattern5 + (increment - 4)
      pattern7 = pattern6 + (increment - 5)
      solution1 = pattern7 + (increment - 6)
      solution2 = solution1 + (increment - 7)
    ElseIf patternType = 7 Then
      'add adding evens
      start = FormWorkspace.MyRandom.Next(30)
      ' Steps rise by two each term. Start 0 with increment 1 gives the squares 0, 1, 4, 9, 16,
      ' 25, 36, with solution 49, 64.
      increment = FormWorkspace.MyRandom.Next(6) + 1
      If isDecimals Then
        text = "(+ " & increment * 0.1 & " + " & (increment + 2) * 0.1 & " + " & (increment + 4) * 0.1 & " + " & (increment + 6) * 0.1 & " + " & (increment + 8) * 0.1 & "...)"
      Else
        text = "(+ " & increment & " + " & increment + 2 & " + " & increment + 4 & " + " & increment + 6 & " + " & increment + 8 & "...)"
      End If

      pattern1 = start
      pattern2 = pattern1 + increment
      pattern3 = pattern2 + increment + 2
      pattern4 = pattern3 + increment + 4
      pattern5 = pattern4 + increment + 6
      pattern6 = pattern5 + increment + 8
      pattern7 = pattern6 + increment + 10
      solution1 = pattern7 + increment + 12
      solution2 = solution1 + increment + 14
    ElseIf patternType = 8 Then
      'sub subtracting evens
      start = FormWorkspace.MyRandom.Next(10) + 90
      ' In total this subtracts 8 * increment + 56. With start at least 90 and increment at most
      ' 3, the ninth term is at least 10.
      increment = FormWorkspace.MyRandom.Next(3) + 1
      If isDecimals Then
        text = "(- " & increment * 0.1 & " - " & (increment + 2) * 0.1 & " - " & (increment + 4) * 0.1 & " - " & (increment + 6) * 0.1 & " - " & (increment + 8) * 0.1 & "...)"
      Else
        text = "(- " & increment & " - " & increment + 2 & " - " & increment + 4 & " - " & increment + 6 & " - " & increment + 8 & "...)"
      End If

      pattern1 = start
      pattern2 = pattern1 - increment
      pattern3 = pattern2 - (increment + 2)
      pattern4 = pattern3 - (increment + 4)
      pattern5 = pattern4 - (increment + 6)
      pattern6 = pattern5 - (increment + 8)
      pattern7 = pattern6 - (increment + 10)
      solution1 = pattern7 - (increment + 12)
      solution2 = solution1 - (increment + 14)
    ElseIf patternType = 9 Then
      'add adding consecutives
      start = FormWorkspace.MyRandom.Next(50)
      ' Steps rise by one each term. Start 0 with increment 2 gives 0, 2, 5, 9, 14, 20, 27, with
      ' solution 35, 44.
      increment = FormWorkspace.MyRandom.Next(5) + 2
      If isDecimals Then
        text = "(+ " & increment * 0.1 & " + " & (increment + 1) * 0.1 & " + " & (increment + 2) * 0.1 & " + " & (increment + 3) * 0.1 & "...)"
      Else
        text = "(+ " & increment & " + " & increment + 1 & " + " & increment + 2 & " + " & increment + 3 & "...)"
      End If

      pattern1 = start
      pattern2 = pattern1 + increment
      pattern3 = pattern2 + increment + 1
      pattern4 = pattern3 + increment + 2
      pattern5 = pattern4 + increment + 3
      pattern6 = pattern5 + increment + 4
      pattern7 = pattern6 + increment + 5
      solution1 = pattern7 + increment + 6
      solution2 = solution1 + increment + 7
    ElseIf patternType = 10 Then
      'add int add int
      start = FormWorkspace.MyRandom.Next(60) + 10
      increment = FormWorkspace.MyRandom.Next(7) + 2
      reoccur = FormWorkspace.MyRandom.Next(increment) + 1
      If isDecimals Then
        text = "(+ " & increment * 0.1 & " + " & reoccur * 0.1 & " + " & (increment + 1) * 0.1 & " + " & reoccur * 0.1 & " + " & (increment + 2) * 0.1 & "...)"
      Else
        text = "(+ " & increment & " + " & reoccur & " + " & increment + 1 & " + " & reoccur & " + " & increment + 2 & " + " & reoccur & "...)"
      End If

      pattern1 = start
      pattern2 = pattern1 + increment
      pattern3 = pattern2 + reoccur
      pattern4 = pattern3 + (increment + 1)
      pattern5 = pattern4 + reoccur
      pattern6 = pattern5 + (increment + 2)
      pattern7 = pattern6 + reoccur
      solution1 = pattern7 + (increment + 3)
      solution2 = solution1 + reoccur
    ElseIf patternType = 11 Then
      'sub int sub int
      start = FormWorkspace.MyRandom.Next(50) + 50
      ' In total this subtracts 4 * increment + 6 + 4 * reoccur, at most 46, so starts of 50 or
      ' more keep every term at 4 or above.
      increment = FormWorkspace.MyRandom.Next(4) + 2
      reoccur = FormWorkspace.MyRandom.Next(increment) + 1
      If isDecimals Then
        text = "(- " & increment * 0.1 & " - " & reoccur * 0.1 & " - " & (increment + 1) * 0.1 & " - " & reoccur * 0.1 & " - " & (increment + 2) * 0.1 & "...)"
      Else
        text = "(- " & increment & " - " & reoccur & " - " & increment + 1 & " - " & reoccur & " - " & increment + 2 & " - " & reoccur & "...)"
      End If

      pattern1 = start
      pattern2 = pattern1 - increment
      pattern3 = pattern2 - reoccur
      pattern4 = pattern3 - (increment + 1)
      pattern5 = pattern4 - reoccur
      pattern6 = pattern5 - (increment + 2)
      pattern7 = pattern6 - reoccur
      solution1 = pattern7 - (increment + 3)
      solution2 = solution1 - reoccur
    End If

    ' Scaling happens after the integer sequence is complete, as in GetEasyPattern, so the rule
    ' text and the terms use the same tenths.
    If isDecimals Then
      pattern1 *= 0.1
      pattern2 *= 0.1
      pattern3 *= 0.1
      pattern4 *= 0.1
      pattern5 *= 0.1
      pattern6 *= 0.1
      pattern7 *= 0.1
      solution1 *= 0.1
      solution2 *= 0.1
    End If

    pattern = pattern1 & ", " & pattern2 & ", " & pattern3 & ", " & pattern4 & ", " & pattern5 & ", " & pattern6 & ", " & pattern7 & ", "
    solution = solution1 & ", " & solution2 & " " & text

  End Sub

#Region "Structure"
  ''' <summary>
  ''' Rebuilds Items from ValueSets. ExerciseIndex records the position that EditItem later passes
  ''' to the answer bank.
  ''' </summary>
  Public Sub CreateExercises()

    Items.Clear()

    Dim i As Integer
    Dim exercise As NumberPatternsExercise

    For i = 0 To ValueSets.Count - 1
      exercise = New NumberPatternsExercise(ValueSets.Item(i))
      exercise.ExerciseIndex = i
      Items.Add(exercise)
    Next

  End Sub

  Public Sub CreateStructure()

    Dim exercise As Exercise
    For Each exercise In Items
      exercise.CreateStructure()
    Next

  End Sub

  ''' <summary>
  ''' Formatting and numbering come first, then the shared answer-line width. Dimensions are
  ''' calculated last, after everything they could depend on has been set.
  ''' </summary>
  Public Sub RefreshStructure()
    Dim exercise As NumberPatternsExercise
    For Each exercise In Items
      exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
      exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
    Next

    SetAnswerLines()

    For Each exercise In Items
      exercise.CalculateDimensions()
    Next

  End Sub

  ''' <summary>
  ''' Every exercise gets the widest answer label width found, so all answer lines share one length.
  ''' With no items nothing is changed.
  ''' </summary>
  Public Sub SetAnswerLines()

    Dim longest As Integer
    Dim length As Integer
    Dim exercise As NumberPatternsExercise

    For Each exercise In Items
      length = exercise.AcquireAnswerLabelWidth
      If length > longest Then
        longest = length
      End If
    Next


    For Each exercise In Items
      exercise.AnswerLineWidth = longest
      exercise.SetAnswerLineOptions(Appearance.AnswerLines)
    Next

  End Sub
#End Region

  ''' <summary>
  ''' One scrambled index list is applied to both ValueSets and Items, so the value set and exercise
  ''' at each position still correspond. Items must therefore hold as many entries as ValueSets.
  ''' </summary>
  Public Overrides Sub Shuffle()

    Dim sets As New TCollection(Of NumberPatternsValueSet)
    Dim shuffledItems As New Items.ItemCollection
    Dim scramble As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

    For i As Integer = 0 To ValueSets.Count - 1
      sets.Add(ValueSets.Item(scramble.Item(i)))
      shuffledItems.Add(Me.Items.Item(scramble.Item(i)))
    Next

    ' Both collections are cleared and refilled in place rather than replaced, so existing
    ' references to them see the new order.
    ValueSets.Clear()
    Me.Items.Clear()

    For Each s As NumberPatternsValueSet In sets
      ValueSets.Add(s)
    Next

    For Each exercise As Exercise In shuffledItems
      Me.Items.Add(exercise)
    Next

  End Sub

#Region "Xml Output"

  ''' <summary>
  ''' Writes this set as one element holding the "General" properties, the base class content, and a
  ''' ValueSets wrapper with one child per value set. The two WriteEndElement calls close the
  ''' wrapper and then this element.
  ''' </summary>
  Public Overrides Function WriteElement(writer As XmlWriter) As XmlWriter

    If writer Is Nothing Then Throw New ArgumentNullException("writer")
    writer.WriteStartElement(Me.ElementName, "http://www.mathdocs.example")
    writer = XmlUtilities.WriteProperties(writer, Me, "General")

    writer = MyBase.WriteElement(writer)
    writer.WriteStartElement("ValueSets", "http://www.mathdocs.example")
    For Each valueSet As NumberPatternsValueSet In ValueSets
      writer = valueSet.WriteXml(writer)
    Next
    writer.WriteEndElement()

    writer.WriteEndElement()
    Return writer

  End Function

  ''' <summary>
  ''' Options carry only the settings and base options, with no value sets, so they can be applied
  ''' without copying patterns.
  ''' </summary>
  Public Overrides Function WriteOptions(writer As XmlWriter) As XmlWriter

    If writer Is Nothing Then Throw New ArgumentNullException("writer")
    writer = XmlUtilities.WriteProperties(writer, Me, "General")

    writer = MyBase.WriteOptions(writer)

    Return writer

  End Function

  ''' <summary>
  ''' Reads settings and base content, then takes the first ValueSets descendant and turns each
  ''' child element into a value set. New sets are appended without clearing existing ones, so this
  ''' expects an empty collection, as it is on a new instance.
  ''' </summary>
  Public Overrides Sub ReadElement(iterator As XPathNodeIterator)

    If iterator Is Nothing Then Exit Sub
    XmlUtilities.ReadProperties(iterator, Me, "General", False)
    MyBase.ReadElement(iterator)

    Dim subIterator As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.mathdocs.example", True)
    subIterator.MoveNext()
    subIterator = subIterator.Current.SelectChildren(XPathNodeType.Element)
    If subIterator.Count > 0 Then
      Do While subIterator.MoveNext
        Dim valueSet As New NumberPatternsValueSet
        ' Each value set reads from its element's own children, not from the element itself.
        Dim iter As XPathNodeIterator = subIterator.Current.SelectChildren(XPathNodeType.Element)
        valueSet.ReadXml(iter)
        ValueSets.Add(valueSet)
      Loop
    End If

  End Sub

  ''' <summary>
  ''' Mirrors WriteOptions: only the "General" properties and base options are read.
  ''' </summary>
  Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)

    If iterator Is Nothing Then Exit Sub
    XmlUtilities.ReadProperties(iterator, Me, "General", False)

    MyBase.ReadOptions(iterator)

  End Sub
#End Region

  ''' <summary>
  ''' Returns True only when the item is a NumberPatternsExercise whose Edit reports a change. The
  ''' edited solution then replaces the answer bank entry at that exercise's index.
  ''' </summary>
  Public Overrides Function EditItem(item As Items.Item) As Boolean

    If item IsNot Nothing Then
      If item.ItemType = ItemTypeEnumeration.Exercise Then
        Dim t As NumberPatternsExercise = TryCast(item, NumberPatternsExercise)
        If t IsNot Nothing Then
          If t.Edit() Then
            AnswerBank.ChangeAnswerBank(t.ExerciseIndex, t.AcquireStringSolution)
            Return True
          End If
        End If
      End If
    End If

    Return False

  End Function

#Region "ICloneable"
  ''' <summary>
  ''' MemberwiseClone copies the field references, so _valueSets is then replaced with the result of
  ''' ValueSets.Clone. The copy is finally passed through the Clone overload that takes an object.
  ''' </summary>
  Public Overrides Function Clone() As Object

    Dim another As NumberPatterns = DirectCast(Me.MemberwiseClone, NumberPatterns)

    another._valueSets = DirectCast(ValueSets.Clone, TCollection(Of NumberPatternsValueSet))

    another = DirectCast(Clone(another), NumberPatterns)
    Return another

  End Function
#End Region

End Class
