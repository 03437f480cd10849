' Builds and manages a set of exercises that ask for three fractional values to be put in order
' from least to greatest. GenerateNewData fills FractionGroups with random three-fraction groups
' shaped by the chosen formats, denominators and whole-number range. CreateExercises turns each
' group into an exercise item, and CreateStructure and RefreshStructure prepare and lay out those
' items. Settings are shown in a property grid and saved to and restored from XML together with
' the exercises. After CreateExercises, exercise index N wraps group N.
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Properties
Imports ZallaLor.MathResourceStudio7.Properties.Editors
Imports ZallaLor.MathResourceStudio7.Properties.TypeConverters
Imports System.Drawing
Imports ZallaLor.MathResourceStudio7.Items

Namespace Fractions

	Public Class ComparingFractionalValues
        Inherits DocData.ExerciseSet

#Region "Data Members"

        ''' <summary>
        ''' Holds the generated groups, one per exercise. After GenerateNewData runs, each group
        ''' holds three fractions.
        ''' </summary>
        Private _fractionGroups As New MyCollections.TCollection(Of FractionGroup)
        Private _include As IncludeEnumerations = IncludeEnumerations.Proper
        ''' <summary>
        ''' A pipe-separated list of candidate denominators. GenerateNewData passes it with 200 to
        ''' GetRandomIntegerArray and then picks entries by random index.
        ''' </summary>
        Private _denominators As String = "3|4|5|6|8|10"
        ''' <summary>
        ''' Bounds for the whole-number part of mixed numbers. Only the mixed-number format reads
        ''' them, and the grid validator limits each to 1 through 99.
        ''' </summary>
        Private _rangeHigh As Integer = 2
        Private _rangeLow As Integer = 1

#End Region

#Region "Properties"

        Public ReadOnly Property FractionGroups As MyCollections.TCollection(Of FractionGroup)
            Get
                Return Me._fractionGroups
            End Get
        End Property
        <Browsable(True)> _
        <PropertyValueDisplayedAs(New String() {"Proper Fractions", "Improper Fractions", "Equivalent Fractions", "Mixed Numbers"})> _
        Public Property IncludeOptions As IncludeEnumerations
            Get
                Return Me._include
            End Get
            Set(value As IncludeEnumerations)
                Me._include = value
            End Set
        End Property
        <Browsable(True)> _
        <TypeConverter(GetType(ConverterGeneric))> _
        <Editor(GetType(EditorDenominators), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property Denominators As String
            Get
                Return _denominators
            End Get
            Set(value As String)
                _denominators = value
            End Set
        End Property
        <Browsable(True)> _
        <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {1, 99})> _
        Public Property RangeHigh As Integer
            Get
                Return Me._rangeHigh
            End Get
            Set(value As Integer)
                Me._rangeHigh = value
            End Set
        End Property
        <Browsable(True)> _
        <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {1, 99})> _
        Public Property RangeLow As Integer
            Get
                Return Me._rangeLow
            End Get
            Set(value As Integer)
                Me._rangeLow = value
            End Set
        End Property

#End Region

#Region "Overridden Properties/Methods"

        ''' <summary>
        ''' Adds this set's options to the grid between the shared initial and final property
        ''' blocks, so the generic options come first and last. Each option added here is tagged
        ''' ExerciseSetGenerate, and the two range values sit in their own Cardinal Numbers
        ''' subcategory.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            If propGrid Is Nothing Then
                Throw New ArgumentNullException("propGrid")
            End If


            Dim general As PropertyEnumerator = Nothing
            Dim fractionFormats As PropertyEnumerator = Nothing
            Dim cardinalNumbers As PropertyEnumerator = Nothing


            general = GetInitialProperties(propGrid)

            fractionFormats = propGrid.AppendProperty(general, 2, _
                "Fraction Formats", Me, "IncludeOptions", "")
            fractionFormats.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            fractionFormats.Property.Value.Look = New PropertyCheckboxLook()
            ' Row height is scaled by the number of displayed labels (four, from the attribute on
            ' IncludeOptions) so that every checkbox has room.
            fractionFormats.Property.HeightMultiplier = fractionFormats.Property.Value.GetDisplayedValues.Length
            fractionFormats.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            fractionFormats.Property.Comment = _
                "Sets optional fraction values and formats. NOTE: If no fraction formats are selected, the activity will default to proper fractions."

            fractionFormats = propGrid.AppendProperty(general, 1, _
                "Denominators", Me, "Denominators", "")
            fractionFormats.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            fractionFormats.Property.Comment = _
                "Sets the possible denominator values."

            cardinalNumbers = propGrid.AppendSubCategory(general, 1, "Cardinal Numbers")

            fractionFormats = propGrid.AppendProperty(cardinalNumbers, 1, _
                "Range High", Me, "RangeHigh", "")
            fractionFormats.Property.Comment = _
                "Sets the high end of the value range. Valid values: 1 to 99."
            fractionFormats.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            fractionFormats = propGrid.AppendProperty(cardinalNumbers, 1, _
                "Range Low", Me, "RangeLow", "")
            fractionFormats.Property.Comment = _
                "Sets the low end of the value range. Valid values: 1 to 99."
            fractionFormats.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            GetFinalProperties(propGrid)

        End Sub
        
#End Region

#Region "Constructors"

        Public Sub New()
            ' ElementName is the name WriteElement uses for this set's XML element.
            Me.ElementName = "Fractions.ComparingFractionalValues"
            Me.Name = "Order Fractional Values"
            Me.Instructions.Text = "Order the fractional values from least to greatest."
            Me.Title.Text = Me.Name
            Me.HasAnswerBank = True
        End Sub

#End Region

#Region "Overridden Methods"

        ''' <summary>
        ''' The order matters. CreateExercises wraps the groups that GenerateNewData just made, and
        ''' CreateStructure works on those new items before the base class finishes generation.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            CreateExercises()
            CreateStructure()

            MyBase.ExerciseSetGenerate()
        End Sub
        ''' <summary>
        ''' Only recomputes each exercise's solution; the fraction data and layout stay as they are.
        ''' </summary>
        Public Overrides Sub ExerciseSetUpdate()
            CalculateSolutions()

            MyBase.ExerciseSetUpdate()
        End Sub
        ''' <summary>
        ''' After loading, Items come from ReadElement rather than GenerateNewData. The structure
        ''' and formatting are rebuilt from the restored exercises before the base setup runs with
        ''' the width.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(width As Integer)
            CreateStructure()
            RefreshStructure()

            MyBase.SetupAfterOpen(width)
        End Sub
        ''' <summary>
        ''' Runs the base refresh first, then reapplies fonts, colours, answer lines and dimensions
        ''' to every exercise.
        ''' </summary>
        Public Overrides Sub Refresh()
            MyBase.Refresh()

            RefreshStructure()
        End Sub

#End Region

#Region "Generate Data"

        ''' <summary>
        ''' For each exercise, builds a group of three fractions. The first is in one randomly
        ''' chosen format; the other two have denominators 2 or 3 times its denominator and
        ''' numerators scaled the same way and then moved by one. Up to 1001 attempts are made to
        ''' find a group not already generated. If every attempt collides, the last duplicate is
        ''' kept and counted.
        ''' </summary>
        Public Overrides Sub GenerateNewData()

            Dim group As FractionGroup
            Dim greater_numerator As Integer = Nothing
            Dim greater_denominator As Integer = Nothing
            Dim lesser_numerator As Integer = Nothing
            Dim greater_whole As Integer = Nothing
            Dim lesser_whole As Integer = Nothing
            Dim lesser_denominator As Integer = Nothing


            Dim denominator As Integer
            Dim numerator As Integer
            Dim whole As Integer = Nothing
            Dim fraction1 As Fraction
            Dim fraction2 As Fraction
            Dim fraction3 As Fraction
            Dim addFactor As Integer
            Dim formats As New ArrayList
            formats = GetSelectedIncludeOptions()
            Dim counter As Integer
            Dim selectedFormat As String = String.Empty

            Dim arrDenominators() As Integer = MyMath.Utilities.GetRandomIntegerArray(Denominators, 200)

            Dim lowRange As Integer = RangeLow
            Dim highRange As Integer = RangeHigh
            ' The low bound is passed through CheckMinValue together with the high bound before it
            ' is used for mixed-number whole parts.
            lowRange = MyMath.Utilities.CheckMinValue(lowRange, highRange)


            ' Clearing first matters because CheckForDuplicates compares against FractionGroups by
            ' position, and the outer index must equal the number of groups already added.
            FractionGroups.Clear()

            ' Counts exercises whose group could not be made unique; it is reset on every
            ' generation.
            Me.DuplicateCount = 0
            For index As Integer = 0 To Me.NumberOfExercises - 1

                group = New FractionGroup()

                For attempts As Integer = 0 To 1000

                    ' Each attempt starts from an empty group, so a rejected duplicate leaves
                    ' nothing behind.
                    group.Fractions.Clear()

                    'get randomly selected format & denominator
                    counter = MyMath.Utilities.GetRandomInteger(0, formats.Count)
                    selectedFormat = formats(counter).ToString
                    denominator = arrDenominators(MyMath.Utilities.GetRandomCounter200)

                    'set default numerator & whole number value
                    numerator = My.Forms.FormWorkspace.MyRandom.Next(1, denominator)
                    ' Whole defaults to 0, so every format except mixed numbers gives a plain
                    ' fraction.
                    whole = 0

                    'determine fraction value type
                    Select Case selectedFormat
                        Case "proper"
                            'do nothing, default is proper fraction
                        Case "improper"
                            addFactor = My.Forms.FormWorkspace.MyRandom.Next(1, 3)
                            ' Improper: the numerator gains whole multiples of the denominator.
                            ' For example, denominator 4, numerator 3 and factor 2 give 11/4.
                            numerator = (denominator * addFactor) + numerator

                        Case "equivalent"
                            addFactor = My.Forms.FormWorkspace.MyRandom.Next(2, 7)
                            ' Equivalent: both parts are scaled by the same factor, giving an
                            ' unreduced form of the same value; for example, 3/4 with factor 2
                            ' becomes 6/8. The scaled denominator is also the base for the two
                            ' neighbour fractions.
                            numerator = (numerator * addFactor)
                            denominator = (denominator * addFactor)

                        Case "mixednumber"
                            ' Mixed number: the whole part comes from the range. The same whole is
                            ' reused for the other two fractions, so their order depends only on
                            ' the fractional parts.
                            whole = My.Forms.FormWorkspace.MyRandom.Next(lowRange, highRange + 1)

                    End Select

                    ' create first fraction value
                    fraction1 = New Fraction(numerator, denominator, whole)

                    'Add first fraction to Fraction Group
                    group.Fractions.Add(fraction1)

                    'create randomized fraction values, in data range, with factored denominators
                    Select Case MyMath.Utilities.GetRandomInteger(6)
                        ' Every case keeps the whole part and sets each other fraction to the
                        ' first value plus or minus 1/(2d) or 1/(3d), where d is the first
                        ' denominator, so the three values always differ. With 3/4, case 0 gives
                        ' 10/12 and 7/8, both above 3/4. Cases 2 and 3 put both below, and cases 4
                        ' and 5 put one 1/(3d) below and one 1/(3d) above. The greater_ values are
                        ' not always the larger pair: in case 0, 10/12 is below 7/8.
                        Case 0
                            greater_denominator = denominator * 3
                            greater_numerator = numerator * 3 + 1
                            greater_whole = whole

                            lesser_denominator = denominator * 2
                            lesser_numerator = numerator * 2 + 1
                            lesser_whole = whole

                        Case 1
                            greater_denominator = denominator * 2
                            greater_numerator = numerator * 2 + 1
                            greater_whole = whole

                            lesser_denominator = denominator * 3
                            lesser_numerator = numerator * 3 + 1
                            lesser_whole = whole

                        Case 2
                            greater_denominator = denominator * 2
                            greater_numerator = numerator * 2 - 1
                            greater_whole = whole

                            lesser_denominator = denominator * 3
                            lesser_numerator = numerator * 3 - 1
                            lesser_whole = whole

                        Case 3
                            greater_denominator = denominator * 3
                            greater_numerator = numerator * 3 - 1
                            greater_whole = whole

                            lesser_denominator = denominator * 2
                            lesser_numerator = numerator * 2 - 1
                            lesser_whole = whole

                        Case 4
                            greater_denominator = denominator * 3
                            greater_numerator = numerator * 3 - 1
                            greater_whole = whole

                            lesser_denominator = denominator * 3
                            lesser_numerator = numerator * 3 + 1
                            lesser_whole = whole

                        Case 5
                            greater_denominator = denominator * 3
                            greater_numerator = numerator * 3 + 1
                            greater_whole = whole

                            lesser_denominator = denominator * 3
                            lesser_numerator = numerator * 3 - 1
                            lesser_whole = whole

                    End Select

                    'create two subsequent fraction values & add to Fraction Group
                    fraction2 = New Fraction(greater_numerator, greater_denominator, greater_whole)
                    group.Fractions.Add(fraction2)
                    fraction3 = New Fraction(lesser_numerator, lesser_denominator, lesser_whole)
                    group.Fractions.Add(fraction3)

                    'Check if Fraction Group already exists in collection
                    If CheckForDuplicates(index, group) = False Then
                        ' A group that is not a duplicate ends the attempt loop early and is added
                        ' below.
                        Exit For
                    ElseIf attempts = 1000 Then
                        ' On the final attempt, a group that is still a duplicate is counted but
                        ' still added, so FractionGroups ends with NumberOfExercises groups.
                        Me.DuplicateCount += 1
                    End If
                Next
                FractionGroups.Add(group)
            Next
            ' Raised only when at least one forced duplicate was kept.
            If Me.DuplicateCount > 0 Then _
                ShowDuplicates = True
        End Sub
        ''' <summary>
        ''' Returns True when any of the first groupIndex stored groups matches currentGroup
        ''' fraction by fraction in the same order, using Fraction's = operator. The same three
        ''' values in a different order count as different. With groupIndex 0 the loop does not run
        ''' and the result is False.
        ''' </summary>
        Private Function CheckForDuplicates(ByVal groupIndex As Integer, ByVal currentGroup As FractionGroup) As Boolean

            For fractionGroupIndex As Integer = 0 To groupIndex - 1
                If FractionGroups(fractionGroupIndex).Fractions(0) = currentGroup.Fractions(0) AndAlso _
                FractionGroups(fractionGroupIndex).Fractions(1) = currentGroup.Fractions(1) AndAlso _
                FractionGroups(fractionGroupIndex).Fractions(2) = currentGroup.Fractions(2) Then _
                    Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Maps the combined IncludeOptions value to a list of format keys, with one Select per
        ''' format matching every combination that contains it. For example, Proper_Mixed yields
        ''' proper and mixednumber, and All yields all four. GenerateNewData picks one key at random
        ''' on each attempt.
        ''' </summary>
        Private Function GetSelectedIncludeOptions() As ArrayList

            Dim selectedOptions As New ArrayList

            Select Case IncludeOptions
                Case IncludeEnumerations.Proper, IncludeEnumerations.Proper_Improper, _
                IncludeEnumerations.Proper_Equivalent, IncludeEnumerations.Proper_Mixed, _
                IncludeEnumerations.Proper_Improper_Equivalent, IncludeEnumerations.Proper_Improper_Mixed, _
                IncludeEnumerations.Proper_Equivalent_Mixed, IncludeEnumerations.All
                    selectedOptions.Add("proper")
            End Select

            Select Case IncludeOptions
                Case IncludeEnumerations.Improper, IncludeEnumerations.Proper_Improper, _
                IncludeEnumerations.Improper_Equivalent, IncludeEnumerations.Improper_Mixed, _
                IncludeEnumerations.Proper_Improper_Equivalent, IncludeEnumerations.Proper_Improper_Mixed, _
                IncludeEnumerations.Improper_Equivalent_Mixed, IncludeEnumerations.All
                    selectedOptions.Add("improper")
            End Select

            Select Case IncludeOptions
                Case IncludeEnumerations.Equivalent, IncludeEnumerations.Proper_Equivalent, _
                IncludeEnumerations.Improper_Equivalent, IncludeEnumerations.Equivalent_Mixed, _
                IncludeEnumerations.Proper_Improper_Equivalent, IncludeEnumerations.Proper_Equivalent_Mixed, _
                IncludeEnumerations.Improper_Equivalent_Mixed, IncludeEnumerations.All
                    selectedOptions.Add("equivalent")
            End Select

            Select Case IncludeOptions
                Case IncludeEnumerations.Mixed, IncludeEnumerations.Proper_Mixed, _
                IncludeEnumerations.Improper_Mixed, IncludeEnumerations.Equivalent_Mixed, _
                IncludeEnumerations.Proper_Improper_Mixed, IncludeEnumerations.Proper_Equivalent_Mixed, _
                IncludeEnumerations.Improper_Equivalent_Mixed, IncludeEnumerations.All
                    selectedOptions.Add("mixednumber")
            End Select


            ' Falls back to proper fractions when no combination matched, as the Fraction Formats
            ' grid comment states.
            If selectedOptions.Count = 0 Then _
                selectedOptions.Add("proper")

            Return selectedOptions

        End Function

#End Region

#Region "Exercises"

        ''' <summary>
        ''' Replaces all items with one exercise per stored group and keeps the group index as
        ''' ExerciseIndex. EditItem later uses that index to update the answer bank.
        ''' </summary>
        Public Sub CreateExercises()
            Me.Items.Clear()

            For count As Integer = 0 To Me.FractionGroups.Count - 1
                Dim ex As New ComparingFractionalValuesExercise(Me.FractionGroups(count))
                ex.ExerciseIndex = count
                Me.Items.Add(ex)
            Next

        End Sub
        ''' <summary>
        ''' Each exercise's values are updated before its solution is calculated, and the solution
        ''' before the structure is built. DirectCast expects every item to be this exercise type
        ''' and throws otherwise.
        ''' </summary>
        Private Sub CreateStructure()
            For Each item As Item In Me.Items
                Dim ex As ComparingFractionalValuesExercise = DirectCast(item, ComparingFractionalValuesExercise)
                ex.UpdateValues()
                ex.CalculateSolution()
                ex.CreateStructure()

            Next
        End Sub
        Private Sub CalculateSolutions()
            For Each item As Item In Me.Items()
                Dim ex As Exercise = DirectCast(item, Exercise)
                ex.CalculateSolution()
            Next
        End Sub
        Private Sub RefreshStructure()

            Dim expFont As Font = Appearance.MyFont
            ' Fraction parts use 70 percent of the expression font size; for example, 20 pt gives
            ' 14 pt.
            Dim fracFontSize As Single = CSng(expFont.Size * 0.7)

            Dim ex As ComparingFractionalValuesExercise
            Dim fracFont As New Font(expFont.FontFamily, fracFontSize, expFont.Style)

            For Each item As Item In Me.Items
                ex = DirectCast(item, ComparingFractionalValuesExercise)
                ex.RefreshStructureFormat(expFont, fracFont, Appearance.MyColor, Appearance.MyKeyColor)
                ex.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)

            Next

            ' Answer lines are sized after every exercise is formatted and before dimensions are
            ' calculated, so CalculateDimensions runs with the shared line width already set.
            SetAnswerLines()

            For Each item As Item In Me.Items
                ex = DirectCast(item, ComparingFractionalValuesExercise)
                ex.CalculateDimensions()
            Next

            ' Only the fraction font created here is disposed; the expression font comes from
            ' Appearance and is left alone.
            fracFont.Dispose()
        End Sub
        ''' <summary>
        ''' Gives every exercise the same answer line width, equal to the widest answer label among
        ''' them. With no items the width stays 0.
        ''' </summary>
        Private Sub SetAnswerLines()
            Dim lineWidth As Integer
            Dim itemWidth As Integer
            Dim ex As Exercise

            For Each item As Item In Me.Items
                ex = DirectCast(item, Exercise)
                itemWidth = ex.AcquireAnswerLabelWidth()
                If itemWidth > lineWidth Then _
                    lineWidth = itemWidth
            Next

            For Each item As Item In Me.Items
                ex = DirectCast(item, Exercise)
                ex.AnswerLineWidth = lineWidth
                ex.SetAnswerLineOptions(Appearance.AnswerLines)
            Next

        End Sub
        
#End Region

#Region "Xml Methods"

        ''' <summary>
        ''' Writes the set as one element named by ElementName, containing the general properties,
        ''' then the base class content, then an Exercises wrapper with each exercise's XML.
        ''' ReadElement expects this same layout.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
			End If

            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            writer = MyBase.WriteElement(writer)

            writer.WriteStartElement("Exercises", "http://www.zallalor.com")

            For Each item As Item In Me.Items
                Dim ex As ComparingFractionalValuesExercise = DirectCast(item, ComparingFractionalValuesExercise)
                writer = ex.WriteXml(writer)
            Next

            writer.WriteEndElement()

            writer.WriteEndElement()
            Return writer
        End Function
        ''' <summary>
        ''' Writes only option values and base options; no exercise data is included.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
			End If

            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            writer = MyBase.WriteOptions(writer)
            Return writer
        End Function
        ''' <summary>
        ''' Mirrors WriteElement. It reads the general properties and base content, then finds the
        ''' Exercises descendant and builds one exercise per child element, appending each to Items.
        ''' FractionGroups is not refilled here.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator IsNot Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General", False)

                MyBase.ReadElement(iterator)

                With iterator.Current
                    Dim exercises As XPath.XPathNodeIterator = .SelectDescendants("Exercises", "http://www.zallalor.com", True)
                    exercises.MoveNext()
                    exercises = exercises.Current.SelectChildren(XPath.XPathNodeType.Element)

                    ' When there are no exercise elements, nothing is added.
                    If exercises.Count > 0 Then
                        Do While exercises.MoveNext()
                            Dim ex As New ComparingFractionalValuesExercise()
                            ex.ReadXml(exercises)
                            Me.Items.Add(ex)
                        Loop
                    End If

                End With

            End If
        End Sub
        Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator IsNot Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General", False)

                MyBase.ReadOptions(iterator)
            End If
        End Sub
#End Region

#Region "ICloneable"

        ''' <summary>
        ''' Edits only exercise-type items that are this set's exercise class. When the edit is
        ''' accepted, the answer bank entry at the exercise's index is replaced with its new
        ''' solution text and True is returned; every other path returns False.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As ZallaLor.MathResourceStudio7.Items.Item) As Boolean

            If item IsNot Nothing AndAlso CBool(item.ItemType = ItemTypeEnumeration.Exercise) Then
                Dim ex As ComparingFractionalValuesExercise = TryCast(item, ComparingFractionalValuesExercise)
                If ex IsNot Nothing Then
                    If ex.Edit() Then
                        Me.AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, ex.Solution.ToString)
                        Return True
                    End If
                End If
            End If

            Return False
        End Function

        ''' <summary>
        ''' MemberwiseClone alone would leave the copy sharing the FractionGroups collection.
        ''' Replacing it with a cloned collection gives the copy its own list before the copy is
        ''' passed through the Clone overload that takes an object.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim ce As ComparingFractionalValues = DirectCast(MyBase.MemberwiseClone(), ComparingFractionalValues)

            'clone collection references
            ce._fractionGroups = DirectCast(Me.FractionGroups.Clone(), MyCollections.TCollection(Of FractionGroup))

            ce = DirectCast(Clone(ce), ComparingFractionalValues)
            Return ce

        End Function

#End Region

    End Class

End Namespace
