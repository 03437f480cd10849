' Builds a worksheet of algebra number problems: it keeps a catalogue of template problems, draws
' random value sets for the active templates, wraps each value set in an exercise, and lays the
' exercises out for printing. GenerateNewData fills ValueSets, CreateExercises turns them
' one-to-one into Items, and CreateStructure and RefreshStructure build and size them.
' AdjustQuestionsToFitColumnWidth then evens out the answer-line widths across all items.
' ValueSets and Problems are written to XML and read back in a fixed element order, and after
' opening, the exercises are rebuilt from the saved value sets rather than regenerated. The
' property grid exposes the base value range and a button row for the problem selector.
Imports System.Xml
Imports System.Xml.XPath
Imports Microsoft.VisualBasic
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Properties.TypeConverters
Imports ZallaLor.MathResourceStudio7.Formats
Imports ZallaLor.MathResourceStudio7.Geometry
Imports ZallaLor.MathResourceStudio7.MyGraphics
Imports ZallaLor.MathResourceStudio7.Properties
Imports ZallaLor.MathResourceStudio7.TextDoc
Imports ZallaLor.MathResourceStudio7.Variables
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Security.Permissions
Imports System.Globalization
Imports System.Linq
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Algebra.WordProblems
Imports VisualHint.SmartPropertyGrid

Namespace Algebra
    ''' <summary>
    ''' Exercise set whose items are NumberProblemsExercise objects; CreateExercises and Shuffle
    ''' keep Items and ValueSets in the same order, index for index.
    ''' </summary>
    Public Class NumberProblems
        Inherits ExerciseSet

#Region " Constructors"

#End Region

#Region " Properties"
        ''' <summary>
        ''' Generated values for each exercise. Items is rebuilt from this collection with one
        ''' exercise per entry in the same order, and it is the part of the generated data that
        ''' WriteElement saves.
        ''' </summary>
        Private _valueSets As New TCollection(Of NumberProblemsValueSet)
        ''' <summary>
        ''' Catalogue of template problems with their Active flags. GenerateNewData fills it with
        ''' the 46 defaults if it is empty; otherwise it comes from a file or from the problem
        ''' selector.
        ''' </summary>
        Private _problems As New TCollection(Of NumberProblem)
        Public ReadOnly Property ValueSets() As TCollection(Of NumberProblemsValueSet)
            Get
                Return _valueSets
            End Get
        End Property
        Public ReadOnly Property Problems() As TCollection(Of NumberProblem)
            Get
                Return _problems
            End Get
        End Property
        ''' <summary>
        ''' Backing value for the grid's button row; the setter stores an empty string whatever
        ''' value it is given.
        ''' </summary>
        Private _selectProblems As String = String.Empty
        <TypeConverter(GetType(ConverterGeneric))> _
        Public Property SelectProblems() As String
            Get
                Return _selectProblems
            End Get
            Set(ByVal Value As String)
                Value = String.Empty
                _selectProblems = Value
            End Set
        End Property
        ''' <summary>
        ''' Upper end of the base value range, 10 by default. The grid validator limits edits to
        ''' -999 through 999, and GenerateNewData draws both generated values between RangeLow and
        ''' this value.
        ''' </summary>
        Private _rangeHigh As Integer = 10
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-999, 999})> _
        Public Property RangeHigh() As Integer
            Get
                Return _rangeHigh
            End Get
            Set(ByVal Value As Integer)
                _rangeHigh = Value
            End Set
        End Property

        ''' <summary>
        ''' Lower end of the base value range, 2 by default, with the same -999 to 999 grid limit as
        ''' RangeHigh.
        ''' </summary>
        Private _rangeLow As Integer = 2
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {-999, 999})> _
        Public Property RangeLow() As Integer
            Get
                Return _rangeLow
            End Get
            Set(ByVal Value As Integer)
                _rangeLow = Value
            End Set
        End Property
#End Region

#Region " Methods"
        ''' <summary>
        ''' Adds this set's rows between GetInitialProperties, which supplies the parent collection,
        ''' and GetFinalProperties. A null grid throws before anything is added.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

            '***
            '*** Variable Declarations
            '***
            Dim readOnlyCollection As PropertyEnumerator = Nothing
            Dim writableCollectionKeepExpanded As PropertyEnumerator = Nothing

            With propGrid

                '***
                '*** Setup Propertygrid Object
                '***
                readOnlyCollection = GetInitialProperties(propGrid)

                '***
                '*** Add properties to property grid
                '***
                writableCollectionKeepExpanded = .AppendProperty(readOnlyCollection, PropertyIdEnumeration.ButtonEditElement1, "Select Problems", Me, "SelectProblems", "")
                writableCollectionKeepExpanded.Property.Feel = .GetRegisteredFeel("editbutton")
                writableCollectionKeepExpanded.Property.ImageIndex = 0
                ' The button row is tagged Refresh while the two range rows are tagged
                ' ExerciseSetGenerate, so the rows carry different follow-up tags.
                writableCollectionKeepExpanded.Property.Tag = PropertyTagEnumeration.Refresh
                writableCollectionKeepExpanded.Property.Comment = "Opens the problems selector."

                ' Text appended to both range comments, for example "-999 to 999" in a culture
                ' that writes negatives with a hyphen. It has to agree with the
                ' PropertyValidatorMinMax bounds on RangeHigh and RangeLow.
                Dim rangeStr As String = (-999).ToString("N0", CultureInfo.CurrentCulture) & " to " & (999).ToString("N0", CultureInfo.CurrentCulture)
                ' Both range rows are appended under the same parent collection returned by
                ' GetInitialProperties.
                writableCollectionKeepExpanded = .AppendProperty(readOnlyCollection, 1, "Base Value High", Me, "RangeHigh", "")
                writableCollectionKeepExpanded.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
                writableCollectionKeepExpanded.Property.Comment = "Sets the high end of the base value range from which all values in the problems are generated. The base value may or may not appear in the problem or the solution. Valid values: " & rangeStr
                writableCollectionKeepExpanded = .AppendProperty(readOnlyCollection, 1, "Base Value Low", Me, "RangeLow", "")
                writableCollectionKeepExpanded.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
                writableCollectionKeepExpanded.Property.Comment = "Sets the low end of the base value range from which all values in the problems are generated. The base value may or may not appear in the problem or the solution. Valid values: " & rangeStr

                '***
                '*** Add the current "read only" collection of properties
                '*** to the property grid
                '***
                GetFinalProperties(propGrid)

            End With 'propGrid

        End Sub
        ''' <summary>
        ''' ElementName is the tag that WriteElement opens. HasAnswerBank enables the AnswerBank
        ''' that EditItem updates, and the title starts out equal to the set's name.
        ''' </summary>
        Sub New()
            MyBase.New()
            ElementName = "Algebra.NumberProblems"

            Name = "Number Problems"
            Instructions.Text = "Solve."
            Title.Text = Name

            HasAnswerBank = True
            HasExercisesPerRowLimited2 = True

        End Sub


        ''' <summary>
        ''' Creates the 46 built-in templates with Index 1000 through 1045 and text from
        ''' GetProblemValue. Only the first six, 1000 to 1005, start active.
        ''' </summary>
        Private Sub LoadDefaultNumberProblems()
            Dim np As NumberProblem
            For i As Integer = 1000 To 1045
                np = New NumberProblem
                np.Index = i
                np.Value = GetProblemValue(i)
                If i < 1006 Then
                    np.Active = True
                End If
                Problems.Add(np)
            Next
        End Sub

        ''' <summary>
        ''' Maps a template Index to its text: a wording that uses x, y, z, w or f as placeholders,
        ''' followed by the equation with n as the unknown. Any index outside 1000 to 1045 falls to
        ''' Case Else and gets the same text as 1000. ReadElement and ReadOptions call this to
        ''' replace stored text, so this table decides what every loaded problem says.
        ''' </summary>
        Private Shared Function GetProblemValue(ByVal index As Integer) As String
            Select Case index
                Case 1000 : Return "A number increased by x is y.  n+x=y"
                Case 1001 : Return "A number decreased by x is y. n-x=y"
                Case 1002 : Return "x more than a number is y.  x+n=y"
                Case 1003 : Return "x less than a number is y.  x-n=y"
                Case 1004 : Return "A fraction of a number is y.  f*n=y"
                Case 1005 : Return "The sum of a number and x is y.  n+x=y"
                Case 1006 : Return "The product of x and a number is y.  x*n=y"
                Case 1007 : Return "The quotient of a number and x is y.  n/x=y"
                Case 1008 : Return "x times a number is y.  x*n=y"
                Case 1009 : Return "The sum of x consecutive numbers is y.  n+(n+1)+(n+2)=y"
                Case 1010 : Return "The sum of x consecutive odd numbers is y.  n+(n+2)+(n+4)=y"
                Case 1011 : Return "The sum of x consecutive even numbers is y.  n+(n+2)+(n+4)=y"
                Case 1012 : Return "A fraction of a number decreased by x is y.  f*n-x=y"
                Case 1013 : Return "A fraction of a number increased by y is y.  f*n+x=y"
                Case 1014 : Return "x times a number increased by y is z.  x*n+y=z"
                Case 1015 : Return "x times a number decreased by y is z.  x*n-y=z"
                Case 1016 : Return "x more than y times a number is z.  y*n+x=z"
                Case 1017 : Return "x less than y times a number is z.  y*n-x=z"
                Case 1018 : Return "The quotient of a number and x increased by y is z.  n/x+y=z"
                Case 1019 : Return "One number is x times another. Their sum is y. n+(x*n)=y"
                Case 1020 : Return "The sum of two numbers is y. One number is x less than the other.  n+(n-x)=y"
                Case 1021 : Return "The product of two numbers is y. One number is x less than the other.  n*(n-x)=y"
                Case 1022 : Return "One of two numbers is x more than the other. The sum of the numbers is y.  n+(n+x)=y"
                Case 1023 : Return "x times the sum of a number and y times the number is z.   x(n+y*n)=z"
                Case 1024 : Return "The sum of two numbers is y. The larger number is x times the smaller number.  n+(n*x)=y"
                Case 1025 : Return "One of two numbers is a fraction of the other number. The sum of the numbers is y.  n+(f*n)=y"
                Case 1026 : Return "x times the difference of y minus a number is z.  x*(y-n)=z"
                Case 1027 : Return "The sum of two numbers is x. The difference of the same two numbers is y.  n-(x-n)=y"
                Case 1028 : Return "The difference of two numbers is x. The larger number is y more than z times the smaller number.  (z*n+y)-n=z"
                Case 1029 : Return "The greater of two numbers is x less than y times the smaller. Their sum is z.  (n*y-x)+n=z"
                Case 1030 : Return "x times a number equals y less than z times the number.   x*n=(z*n)-y"
                Case 1031 : Return "x is equal to the product of y and some number. Find the number.  x=y*n"
                Case 1032 : Return "The difference of a number and x is equal to y. What is the number?  n-x=y"
                Case 1033 : Return "x is equal to the quotient of a number and y. Find the number?  x=n/y"
                Case 1034 : Return "The product of x and some number is equal to the sum of that number and y.   x*n=n+y"
                Case 1035 : Return "One number is x more than another number. The sum of the larger number and twice the smaller number is y.  (n+x)+2n=y"
                Case 1036 : Return "When a number is divided by x, the result is y.  n/x=y"
                Case 1037 : Return "If the product of x and a number is increased by y, the result is z.  x*n+y=z"
                Case 1038 : Return "x more than y times a number is equal to the number increased by z.   y*n+x=n+z"
                Case 1039 : Return "The sum of the first and third of three consecutive numbers is x.  n+(n+2)=x"
                Case 1040 : Return "The sum of the largest and y times the smallest of three consecutive integers is x.  (n+2)+(n*y)=x"
                Case 1041 : Return "Find two consecutive even integers such that y times the smaller decreased by the larger is x.  (n*y)-(n+2)=x"
                Case 1042 : Return "Find two consecutive odd integers such that y times the larger decreased by the smaller is x.  ((n+2)*y)-n=x"
                Case 1043 : Return "x more than the second of three consecutive even integers is the same as the difference between the third and y times the first.  (n+2)+x=(y*n)-(n+4)"
                Case 1044 : Return "One number x more than another number. The sum of y times the larger number and z times the smaller number is w.  (y*(n+12))+(z*n)=w"
                Case 1045 : Return "The sum of three numbers is x. The largest number is y times the smallest, and the smallest is z less than the middle number.   n+(n+z)+(n*y)=x"
                Case Else : Return "A number increased by x is y.  n+x=y"

            End Select

        End Function


        ''' <summary>
        ''' The order matters. New value sets come first, then one exercise per set, then each
        ''' exercise's print structure, and only then the base class work.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetGenerate()

        End Sub

        ''' <summary>
        ''' Only the value sets are loaded from file, with their saved problems and solutions; then
        ''' exercises, structure, fonts and dimensions are rebuilt from them in this order.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            Call CreateExercises()
            Call CreateStructure()
            ' RefreshStructure applies fonts and colours and computes dimensions on the structure
            ' that CreateStructure has just built.
            Call RefreshStructure()

            MyBase.SetupAfterOpen(width)

        End Sub
        ''' <summary>
        ''' The base refresh runs first. Then every exercise is reformatted with the current
        ''' Appearance and Numbering settings and resized.
        ''' </summary>
        Public Overrides Sub Refresh()
            MyBase.Refresh()
            RefreshStructure()

        End Sub

        Public Overrides Sub ExerciseSetUpdate()
            MyBase.ExerciseSetUpdate()
        End Sub


        ''' <summary>
        ''' Replaces all value sets with a fresh random draw over the active templates, keeping one
        ''' value set per exercise and avoiding repeats where it can.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            If Problems.Count = 0 Then LoadDefaultNumberProblems()

            Dim vs As NumberProblemsValueSet = Nothing
            Dim value As Integer
            ' These are local copies, so the range check below adjusts only lowValue and leaves
            ' RangeLow as the user set it.
            Dim lowValue As Integer = RangeLow
            Dim highValue As Integer = RangeHigh
            Dim problemIndex As Integer

            '*** Make sure there are sufficient problems
            Dim activeProblems As New TCollection(Of NumberProblem)
            ' Clones of the active templates are gathered; only their Index is read below.
            For Each p As NumberProblem In Problems
                If p.Active Then activeProblems.Add(CType(p.Clone, NumberProblem))
            Next
            ' When no template is active, the first catalogue entry is used so generation can
            ' still proceed. Problems cannot be empty here, because the defaults were loaded above
            ' if it was.
            If activeProblems.Count = 0 Then activeProblems.Add(CType(Problems(0).Clone, NumberProblem))

            '*** Make sure range is valid
            lowValue = MyMath.Utilities.CheckMinValue(lowValue, highValue)

            '*** Clear the value set!
            Call ValueSets.Clear()

            ' Each exercise gets exactly one value set. The first draw that is not a duplicate is
            ' kept. If all 1001 tries (loopCount 0 to 1000) are duplicates, the last draw is kept
            ' anyway and counted in DuplicateCount. A narrow range such as 5 to 5 with a single
            ' active template can make every set after the first a duplicate.
            DuplicateCount = 0
            For item As Integer = 0 To NumberOfExercises - 1
                '*** Generate several alternate value sets until a unique set is found (max 1000 times)
                For loopCount As Integer = 0 To 1000
                    vs = New NumberProblemsValueSet
                    ' The template position is drawn with Count as the upper argument, and each
                    ' value is drawn with highValue + 1, the same convention in both calls.
                    problemIndex = MyMath.Utilities.GetRandomInteger(0, activeProblems.Count)
                    value = MyMath.Utilities.GetRandomInteger(lowValue, highValue + 1)
                    vs.GeneratedValue1 = value

                    value = MyMath.Utilities.GetRandomInteger(lowValue, highValue + 1)
                    vs.GeneratedValue2 = value

                    ' The stored ProblemIndex is the template's Index (for example 1003), not its
                    ' position in activeProblems.
                    vs.ProblemIndex = activeProblems(problemIndex).Index
                    ' The solution has to exist before IsDuplicate runs, because IsDuplicate
                    ' compares solutions.
                    vs.CalculateSolution()

                    If IsDuplicate(vs) = False Then
                        '*** Unique value set was generated, add to the collection
                        ValueSets.Add(vs)
                        Exit For
                    Else
                        '*** This is the last generation of values and we still didn't
                        '*** find a unique value set. Accept it and show the number of duplicates.
                        If loopCount = 1000 Then
                            '*** Add the value set
                            ValueSets.Add(vs)

                            '*** Increment the duplicate count
                            DuplicateCount += 1
                        End If

                    End If

                Next

            Next

            '*** Determine whether duplicates should be shown
            If DuplicateCount > 0 Then ShowDuplicates = True

        End Sub

        ''' <summary>
        ''' Reports whether any existing value set already has value as its GeneratedValue1; the
        ''' second generated value is not checked.
        ''' </summary>
        Private Function IsNotSufficientlyRandomValue(ByVal value As Integer) As Boolean
            For i As Integer = 0 To ValueSets.Count - 1

                If ValueSets(i).GeneratedValue1 = value Then
                    Return True
                End If

            Next

            Return False
        End Function

        ''' <summary>
        ''' Two sets count as duplicates when they use the same template Index and have equal
        ''' ProblemSolution, even if their generated values differ. Sets with different Index values
        ''' never match.
        ''' </summary>
        Private Function IsDuplicate(ByVal valueSet As NumberProblemsValueSet) As Boolean
            For i As Integer = 0 To ValueSets.Count - 1

                If ValueSets(i).ProblemIndex = valueSet.ProblemIndex And _
                            ValueSets(i).ProblemSolution = valueSet.ProblemSolution Then
                    Return True
                End If

            Next

            Return False

        End Function

        ''' <summary>
        ''' Recomputes every stored solution from that set's own generated values, without drawing
        ''' new ones.
        ''' </summary>
        Private Sub SetSolutions()
            For Each vs As NumberProblemsValueSet In ValueSets
                '*** Recalculate solution in case variables "RangeLow" or "RangeHigh" were changed by the user
                vs.CalculateSolution()
            Next

        End Sub

        ''' <summary>
        ''' Rebuilds Items from ValueSets. ExerciseIndex records each position, which EditItem
        ''' passes to the answer bank, so Items and ValueSets must stay in the same order.
        ''' </summary>
        Public Sub CreateExercises()

            '*** Clear current exercises
            Items.Clear()

            For i As Integer = 0 To ValueSets.Count - 1
                Dim a As New NumberProblemsExercise(ValueSets(i))
                a.ExerciseIndex = i
                Items.Add(a)
            Next

        End Sub

        ''' <summary>
        ''' Each exercise builds its own print structure. This runs after CreateExercises and before
        ''' RefreshStructure, which formats that structure.
        ''' </summary>
        Public Sub CreateStructure()
            '*** Setup the main structure for printing (Question and possibly
            '*** Teacher Notes
            For Each a As Exercise In Items
                a.CreateStructure()
            Next

        End Sub

        ''' <summary>
        ''' Works in two passes: first every exercise gets its fonts, colours and numbering, then
        ''' each computes its dimensions. Items is iterated as NumberProblemsExercise, which holds
        ''' because CreateExercises adds only that type.
        ''' </summary>
        Public Sub RefreshStructure()
            For Each a As NumberProblemsExercise In Items
                a.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
                a.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next

            For Each a As NumberProblemsExercise In Items
                a.CalculateDimensions()
            Next


        End Sub

        ''' <summary>
        ''' The question width is what remains of the column after the widest answer label and a
        ''' 4-unit gap, minus 8 more when there are several item columns. For example, columnWidth
        ''' 300 and a widest label of 40 give 256 for one column and 248 for several. After
        ''' resizing, the answer lines are evened out.
        ''' </summary>
        Public Overrides Sub AdjustQuestionsToFitColumnWidth(ByVal columnWidth As Integer, ByVal numberOfItemColumns As Integer)
            '*** Adjust the width of problems to fit the column width
            '*** Do this for each exercise object

            '*** Get the longest answer length (among the answer lines)
            Dim longestAnswerLabel As Integer
            For Each exc As NumberProblemsExercise In Items
                If exc.AcquireAnswerLabelWidth > longestAnswerLabel Then
                    longestAnswerLabel = exc.AcquireAnswerLabelWidth
                End If
            Next

            '*** Resize question cells to fit column width
            Dim newColWidth As Integer
            If numberOfItemColumns > 1 Then
                newColWidth = columnWidth - longestAnswerLabel - 4 - 8
            Else
                newColWidth = columnWidth - longestAnswerLabel - 4
            End If

            '*** Resize each exercise (question will adjust accordingly)
            For Each exc As NumberProblemsExercise In Items
                exc.ReCalculateDimensions(newColWidth)
            Next

            SetAnswerLines()

        End Sub

        ''' <summary>
        ''' Finds the widest answer label over all exercises, then gives every exercise that width
        ''' so the answer lines line up. With no items nothing changes; if every width is 0 or less,
        ''' each line width is set to 0.
        ''' </summary>
        Public Sub SetAnswerLines()
            '*** Get the longest answer length (among the answer lines)
            Dim longestAnswerLabel As Integer
            Dim tempLongest As Integer
            For Each exc As NumberProblemsExercise In Items
                tempLongest = exc.AcquireAnswerLabelWidth
                If tempLongest > longestAnswerLabel Then longestAnswerLabel = tempLongest
            Next

            '*** Set the length to be the longest length
            For Each exc As NumberProblemsExercise In Items
                exc.AnswerLineWidth = longestAnswerLabel
                exc.SetAnswerLineOptions(Appearance.AnswerLines)
            Next

        End Sub

        ''' <summary>
        ''' One scrambled index list reorders both collections, so value set i and exercise i still
        ''' belong together afterwards. For example, with three sets and vd = {2, 0, 1}, the new
        ''' order is old entries 2, 0 and 1. Both new lists are filled before the originals are
        ''' cleared, because they are built by reading the originals.
        ''' </summary>
        Public Overrides Sub Shuffle()
            Dim vs As New TCollection(Of NumberProblemsValueSet)
            Dim newItems As New ItemCollection
            Dim vd As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)
            For i As Integer = 0 To ValueSets.Count - 1
                'Add to second collection
                vs.Add(Me.ValueSets(vd(i)))
                newItems.Add(Me.Items(vd(i)))
            Next
            ValueSets.Clear()
            Me.Items.Clear()
            For Each newVS As NumberProblemsValueSet In vs
                ValueSets.Add(newVS)
            Next
            For Each newItem As Exercise In newItems
                Me.Items.Add(newItem)
            Next

        End Sub

        ''' <summary>
        ''' Writes in the order ReadElement expects: this set's own element, then the General
        ''' properties, the base class content, ValueSets and Problems, with the outer element
        ''' closed last. The writer returned by each helper is the one used for the next step.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter

            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")

            Else

                '*** Start Element: <NumberProblems>
                writer.WriteStartElement(ElementName, "http://www.zallalor.com")

                '*** Start Element: <General>
                writer = XmlUtilities.WriteProperties(writer, Me, "General")
                'End Element: </General>

                '*** Call page by page writing (only current, for now)
                writer = MyBase.WriteElement(writer)

                '*** Start Element: <ValueSets>
                writer.WriteStartElement("ValueSets", "http://www.zallalor.com")

                For Each vs As NumberProblemsValueSet In ValueSets
                    writer = vs.WriteXml(writer)
                Next

                'End Element: </ValueSets>
                writer.WriteEndElement()


                '*** Start Element: <Problems>
                writer.WriteStartElement("Problems", "http://www.zallalor.com")

                For Each np As NumberProblem In Problems
                    writer = np.WriteXml(writer)
                Next
                'End Element: </Problems>
                writer.WriteEndElement()

                '*** End Element: </NumberProblems>
                writer.WriteEndElement()

                Return writer
            End If

        End Function

        ''' <summary>
        ''' Writes the same content as WriteElement but without the outer element and without
        ''' ValueSets, so saved options keep the range settings and the problem catalogue but no
        ''' generated values.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter

            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")

            Else

                '*** Start Element: <General>
                writer = XmlUtilities.WriteProperties(writer, Me, "General")
                'End Element: </General>

                '*** Call page by page writing (only current, for now)
                writer = MyBase.WriteOptions(writer)


                '*** Start Element: <Problems>
                writer.WriteStartElement("Problems", "http://www.zallalor.com")

                For Each np As NumberProblem In Problems
                    writer = np.WriteXml(writer)
                Next
                'End Element: </Problems>
                writer.WriteEndElement()

                Return writer
            End If

        End Function
        ''' <summary>
        ''' Reads the General properties and base content, then the first ValueSets element anywhere
        ''' below the current node, adding one value set per child element, and then the first
        ''' Problems element. New entries are added to whatever the collections already hold.
        ''' Because GenerateNewData loads the defaults only when Problems is empty, a file that
        ''' carries problems keeps the defaults from being loaded.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)

            If Not iterator Is Nothing Then

                '*** Start Element: <NumberProblems>
                Call XmlUtilities.ReadProperties(iterator, Me, "General", False)
                'End Element: </General>

                Call MyBase.ReadElement(iterator)

                Dim iterSelectDescendants As XPathNodeIterator
                Dim iterSelectChildren As XPathNodeIterator

                '*** Start Element: <ValueSets>

                '*** Read "new" collection of valisets (rather than their properties in one node)
                '***
                '*** Get Value Sets
                iterSelectDescendants = iterator.Current. _
                    SelectDescendants("ValueSets", "http://www.zallalor.com", True)
                ' MoveNext positions the iterator on the first matching ValueSets element, and
                ' only that element's children are read.
                iterSelectDescendants.MoveNext()

                iterSelectChildren = iterSelectDescendants.Current.SelectChildren(XPathNodeType.Element)

                If iterSelectChildren.Count > 0 Then

                    Do While iterSelectChildren.MoveNext()
                        '*** Read each individual value set
                        Dim vs As New NumberProblemsValueSet
                        ' The child elements of each value set element are its fields, and they
                        ' are passed to ReadXml as one iterator. The descendants iterator variable
                        ' is reused for this.
                        iterSelectDescendants = iterSelectChildren.Current.SelectChildren(XPathNodeType.Element)
                        Call vs.ReadXml(iterSelectDescendants)
                        ValueSets.Add(vs)
                    Loop

                End If

                iterSelectDescendants = iterator.Current.SelectDescendants("Problems", "http://www.zallalor.com", True)
                If iterSelectDescendants.Count > 0 Then
                    iterSelectDescendants.MoveNext()

                    '*** Get Problems
                    iterSelectChildren = iterSelectDescendants.Current.SelectChildren(XPathNodeType.Element)

                    If iterSelectChildren.Count > 0 Then

                        Do While iterSelectChildren.MoveNext()
                            '*** Read each individual problem
                            Dim np As New NumberProblem
                            iterSelectDescendants = iterSelectChildren.Current.SelectChildren(XPathNodeType.Element)
                            Call np.ReadXml(iterSelectDescendants)
                            '*** Always force the solution, even in past versions where solution was stored
                            np.Value = GetProblemValue(np.Index)
                            Problems.Add(np)
                        Loop

                    End If

                End If
            End If

        End Sub
        ''' <summary>
        ''' Mirrors ReadElement without the value sets, matching what WriteOptions writes. Problems
        ''' read here are likewise added to the existing Problems.
        ''' </summary>
        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)

            If Not iterator Is Nothing Then

                '*** Start Element: <NumberProblems>
                Call XmlUtilities.ReadProperties(iterator, Me, "General", False)
                'End Element: </General>

                Call MyBase.ReadOptions(iterator)

                Dim iterSelectDescendants As XPathNodeIterator
                Dim iterSelectChildren As XPathNodeIterator

                iterSelectDescendants = iterator.Current.SelectDescendants("Problems", "http://www.zallalor.com", True)
                If iterSelectDescendants.Count > 0 Then
                    iterSelectDescendants.MoveNext()

                    '*** Get Problems
                    iterSelectChildren = iterSelectDescendants.Current.SelectChildren(XPathNodeType.Element)

                    If iterSelectChildren.Count > 0 Then

                        Do While iterSelectChildren.MoveNext()
                            '*** Read each individual problem
                            Dim np As New NumberProblem
                            iterSelectDescendants = iterSelectChildren.Current.SelectChildren(XPathNodeType.Element)
                            Call np.ReadXml(iterSelectDescendants)
                            '*** Always force the solution, even in past versions where solution was stored
                            np.Value = GetProblemValue(np.Index)
                            Problems.Add(np)
                        Loop

                    End If

                End If
            End If

        End Sub


        ''' <summary>
        ''' Returns True only when item is an exercise of type NumberProblemsExercise and its Edit
        ''' returns True. In that case the answer bank entry at its ExerciseIndex is replaced with
        ''' its new solution string. Every other path leaves the answer bank untouched and returns
        ''' False.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As Item) As Boolean

            If Not item Is Nothing Then

                If item.ItemType = ItemTypeEnumeration.Exercise Then

                    Dim numberExercise As NumberProblemsExercise = TryCast(item, NumberProblemsExercise)
                    If Not numberExercise Is Nothing Then
                        If numberExercise.Edit Then
                            AnswerBank.ChangeAnswerBank(numberExercise.ExerciseIndex, numberExercise.AcquireStringSolution)
                            Return True
                        Else
                            Return False
                        End If

                    Else
                        Return False
                    End If

                Else
                    Return False
                End If

            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' Opens the problem selector on the current catalogue. On OK, the catalogue becomes the
        ''' dialog's collection and a full regeneration runs, so all value sets and exercises are
        ''' replaced. Any other result returns False with nothing changed, and Using disposes the
        ''' dialog in both cases.
        ''' </summary>
        Public Overrides Function EditElement1() As Boolean

            Using dialog As New ProblemSelector(Problems)
                Dim result As DialogResult = dialog.ShowDialog

                If result = DialogResult.OK Then
                    _problems = dialog.Problems
                    ExerciseSetGenerate()
                    Return True
                End If
            End Using

            Return False

        End Function

        Public Overrides Function Clone() As Object

            ' MemberwiseClone copies reference fields as references, so the value-set collection
            ' is swapped for its own Clone before the base class completes the copy through
            ' MyBase.Clone(newSet).
            Dim newSet As NumberProblems = CType(MemberwiseClone(), NumberProblems)
            newSet._valueSets = CType(ValueSets.Clone, TCollection(Of NumberProblemsValueSet))

            newSet = CType(MyBase.Clone(newSet), NumberProblems)

            Return newSet

        End Function
#End Region
    End Class

End Namespace
