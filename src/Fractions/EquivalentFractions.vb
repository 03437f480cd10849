' Builds and manages a worksheet of equivalent-fraction exercises, each a row of fractions with
' some numerators or denominators left blank. GenerateNewData draws random base fractions from the
' configured denominators into ValueSets, and UpdateValueSets applies the hidden-value choice to
' them. CreateExercises then wraps each value set in an EquivalentFractionsExercise at the same
' position in Items, and CreateStructure and RefreshStructure build, format and measure their
' labels. ValueSets and Items stay aligned by index, which CreateExercises and Shuffle both
' preserve. Settings and value sets are written to and read from XML, and SetupAfterOpen rebuilds
' the exercises from loaded value sets without drawing new ones.
Option Explicit On
Option Infer Off
Option Strict On

Imports System.Drawing.Drawing2D
Imports System.Xml.XPath
Imports System.Xml
Imports System.Linq

Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports VisualHint.SmartPropertyGrid

Imports ZallaLor.MathResourceStudio7.My.Resources

Namespace Fractions
    Public Class EquivalentFractions
        Inherits ExerciseSet

#Region "Members"

        ''' <summary>
        ''' One value set per exercise, in the same order as Items; it is filled by GenerateNewData
        ''' or ReadElement and consumed by CreateExercises.
        ''' </summary>
        Private _valueSets As New TCollection(Of EquivalentFractionsValueSet)
        Private _equivalentFractions As NumberOfFractionsEnumeration = NumberOfFractionsEnumeration.One
        Private _hiddenValues As HiddenValuesEnumeration = HiddenValuesEnumeration.Numerators
        ''' <summary>
        ''' Pipe-separated list of allowed denominators, handed as a whole string to
        ''' Utilities.GetRandomIntegerArray when new data is drawn.
        ''' </summary>
        Private _denominators As String = "3|4|5|6|8"

#End Region 'Members

#Region "Properties"

        Public ReadOnly Property ValueSets() As TCollection(Of EquivalentFractionsValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        <System.ComponentModel.Browsable(True)>
        <PropertyValueDisplayedAs("1 Fraction", "2 Fractions", "3 Fractions")>
        Public Property NumberOfEquivalentFractions() As NumberOfFractionsEnumeration
            Get
                Return _equivalentFractions
            End Get
            Set(value As NumberOfFractionsEnumeration)
                _equivalentFractions = value
            End Set
        End Property

        <ComponentModel.Browsable(True)>
        <PropertyValueDisplayedAs("Numerators", "Denominators", "Mixed")>
        Public Property HiddenValues As HiddenValuesEnumeration
            Get
                Return _hiddenValues
            End Get
            Set(value As HiddenValuesEnumeration)
                _hiddenValues = value
            End Set
        End Property

        <ComponentModel.Browsable(True)>
        <System.ComponentModel.TypeConverter(GetType(ZallaLor.MathResourceStudio7.Properties.TypeConverters.ConverterGeneric))>
        <System.ComponentModel.Editor(GetType(ZallaLor.MathResourceStudio7.Properties.Editors.EditorDenominators), GetType(System.Drawing.Design.UITypeEditor))>
        Public Property Denominators As String
            Get
                Return _denominators
            End Get
            Set(value As String)
                _denominators = value
            End Set
        End Property

#End Region 'Properties

#Region "Methods"

        Public Overrides Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))

            ' initialize some variables
            Dim startProperty As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
            Dim insertProperty As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

            ' get initial properties
            startProperty = GetInitialProperties(propGrid)

            'Number Of Equivalent Fractions
            insertProperty = propGrid.AppendProperty(startProperty, 3, "Equivalent Fractions", Me, "NumberOfEquivalentFractions", "")
            insertProperty.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            insertProperty.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook()
            ' Radio-button rows are sized to the number of displayed choices, so the three choices
            ' in the attribute above give a height multiplier of 3.
            insertProperty.Property.HeightMultiplier = insertProperty.Property.Value.GetDisplayedValues().Length
            ' Changing the number of fractions needs fresh value sets, so this property is tagged
            ' for a full ExerciseSetGenerate.
            insertProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            insertProperty.Property.Comment = "Sets the number of equivalent fractions in each exercise."

            'Hide General Values
            insertProperty = propGrid.AppendProperty(startProperty, 3, "Hidden Values", Me, "HiddenValues", "")
            insertProperty.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            insertProperty.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook()
            insertProperty.Property.HeightMultiplier = insertProperty.Property.Value.GetDisplayedValues().Length
            ' Tagged for ExerciseSetUpdate, which only reapplies hidden flags through
            ' UpdateValueSets, so changing which values are hidden keeps the fractions already
            ' drawn.
            insertProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            insertProperty.Property.Comment = "Determines which values are hidden."

            'Denominators
            insertProperty = propGrid.AppendProperty(startProperty, 1, "Denominators", Me, "Denominators", "")
            ' A new denominator list only affects fractions drawn afterwards, hence the generate
            ' tag.
            insertProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            insertProperty.Property.Comment = "Sets the possible denominator values."

            'labeling
            GetFinalProperties(propGrid)

        End Sub

        Public Sub New()
            ' ElementName is also the XML element name written by WriteElement, and the title
            ' starts out equal to the display name.
            ElementName = "Fractions.EquivalentFractions"
            Name = "Equivalent Fractions" ' used in options
            Instructions.Text = "Complete the equivalent fractions."
            Title.Text = Name
            ' Enables the answer bank that EditItem updates after an exercise is edited.
            HasAnswerBank = True
        End Sub

        ''' <summary>
        ''' Order matters: value sets must exist before hidden flags are applied, exercises are
        ''' built from the value sets, and structures need the exercises; the base call runs last,
        ''' once Items is complete.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            UpdateValueSets()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub

        Public Overrides Sub ExerciseSetUpdate()
            ' Reapplies hidden values to the existing value sets without drawing new fractions or
            ' rebuilding Items.
            UpdateValueSets()
            MyBase.ExerciseSetUpdate()
        End Sub

        Public Overrides Sub SetupAfterOpen(width As Integer)
            ' Runs after loading, when ValueSets came from ReadElement: exercises and labels are
            ' rebuilt and formatted from them, and no new data is drawn.
            CreateExercises()
            CreateStructure()
            RefreshStructure()
            MyBase.SetupAfterOpen(width)
        End Sub

        Public Overrides Sub Refresh()
            ' The base refresh runs first, then the labels are reformatted and measured again.
            MyBase.Refresh()
            RefreshStructure()
        End Sub

        Public Overrides Sub GenerateNewData()
            ' values is a pool built from the Denominators string and is indexed below through
            ' Utilities.GetRandomCounter200.
            Dim values As Integer() = Utilities.GetRandomIntegerArray(Denominators, 200)

            ' clear out old collection, if any...
            ValueSets.Clear()
            ' DuplicateCount counts exercises that were kept although an identical one already
            ' existed; it is reset for each generation.
            DuplicateCount = 0

            Dim denominatorIntValue As Integer
            Dim numeratorIntValue As Integer
            Dim cardinalIntValue As Integer
            Dim fracValue As Fraction
            Dim Range As Integer
            Dim newValueSet As EquivalentFractionsValueSet
            Dim SameValue As Boolean
            ' For each exercise, candidates are drawn until one differs from every earlier value
            ' set, with Count limiting the number of attempts.
            For i As Integer = 0 To NumberOfExercises - 1
                Dim Count As Integer = 0
                Do
                    denominatorIntValue = values(Utilities.GetRandomCounter200)
                    numeratorIntValue = My.Forms.FormWorkspace.MyRandom.Next(1, denominatorIntValue)
                    ' The numerator comes from MyRandom with 1 as the lower argument and the
                    ' denominator as the upper one; the third Fraction argument is always 0 here.
                    cardinalIntValue = 0
                    fracValue = New Fraction(numeratorIntValue, denominatorIntValue, cardinalIntValue)
                    newValueSet = New EquivalentFractionsValueSet
                    newValueSet.BaseFraction = CType(fracValue.Clone, Fraction)
                    ' NumberOfEquivalents takes the enumeration's integer value and must be set
                    ' before AddEquivalents runs.
                    newValueSet.NumberOfEquivalents = CType(NumberOfEquivalentFractions, Integer)
                    newValueSet.AddEquivalents()
                    ' Compares the candidate with each earlier value set, fraction by fraction,
                    ' and all sets share one NumberOfEquivalents, so the indices line up. Range
                    ' ends at 1000 when a match is found and at 0 otherwise. For the first
                    ' exercise this loop is skipped and Range keeps its initial 0, so that
                    ' candidate is always accepted.
                    For Y As Integer = 0 To i - 1
                        SameValue = True
                        For X As Integer = 0 To newValueSet.Fractions.Count - 1
                            If newValueSet.Fractions(X) <> ValueSets(Y).Fractions(X) Then
                                SameValue = False
                                Exit For
                            End If
                        Next X
                        If SameValue = True Then
                            Range = 1000
                            Exit For
                        End If
                        Range = 0
                    Next Y
                    If Range = 0 Then
                        ValueSets.Add(CType(newValueSet.Clone, EquivalentFractionsValueSet))
                        Exit Do
                    End If
                    ' After 1000 rejected candidates (Count 0 through 999), the 1001st is stored
                    ' even if it is a duplicate and is counted in DuplicateCount; Count then rises
                    ' to 1001, which ends the loop.
                    If Count = 1000 Then
                        ValueSets.Add(CType(newValueSet.Clone, EquivalentFractionsValueSet))
                        DuplicateCount += 1
                    End If
                    Count += 1
                Loop Until Count > 1000
            Next i

            ' Raised when at least one exercise repeats an earlier one.
            If DuplicateCount > 0 Then
                ShowDuplicates = True
            End If
        End Sub

        ''' <summary>
        ''' Copies the worksheet's hidden-value choice into each value set as an integer, then has
        ''' the value set recompute its hidden flags.
        ''' </summary>
        Private Sub UpdateValueSets()
            For Each valueSet As EquivalentFractionsValueSet In ValueSets
                valueSet.HiddenValues = CType(HiddenValues, Integer)
                valueSet.SetHiddenValues()
            Next
        End Sub

        Public Sub CreateExercises()
            ' Rebuilds Items from scratch with one exercise per value set; ExerciseIndex records
            ' the position, which EditItem uses to address the answer bank.
            Items.Clear()
            Dim exercise As EquivalentFractionsExercise
            For index As Integer = 0 To ValueSets.Count - 1
                exercise = New EquivalentFractionsExercise(ValueSets(index))
                exercise.ExerciseIndex = index
                Items.Add(exercise)
            Next
        End Sub

        Private Sub CreateStructure()
            ' Each exercise creates its labels and writes its numbers here; fonts, colours and
            ' sizes are applied later in RefreshStructure.
            For Each exercise As EquivalentFractionsExercise In Items
                exercise.CreateStructure()
            Next
        End Sub

        Private Sub RefreshStructure()
            Dim formattedExercise As EquivalentFractionsExercise
            Dim computationFont As Font = Appearance.MyFont
            ' Fraction parts use a font at 70 percent of the worksheet font, so 12 pt becomes 8.4
            ' pt.
            Dim reduceFont As Single = CType(computationFont.Size * 0.7, Single)
            Dim reducedFont As Font = New Font(computationFont.FontFamily, reduceFont, computationFont.Style)

            ' refresh structures with new font and color values
            For Each formattedExercise In Items
                formattedExercise.RefreshStructureFormat(computationFont, reducedFont, Appearance.MyColor, Appearance.MyKeyColor)
                formattedExercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next

            ' Answer line widths are equalized after formatting and before the dimensions are
            ' calculated.
            SetAnswerLines()

            ' calculate dimensions
            For Each formattedExercise In Items
                formattedExercise.CalculateDimensions()
            Next

            reducedFont.Dispose()
        End Sub

        Private Sub SetAnswerLines()
            ' set the length of the answer lines for the exercises
            Dim currentExercise As Exercise
            ' maxWidth starts at 0, so with no exercises nothing changes; label widths of 40, 55
            ' and 48 give every exercise a line width of 55.
            Dim maxWidth As Integer
            For Each currentExercise In Items
                Dim currentLength As Integer = currentExercise.AcquireAnswerLabelWidth
                If currentLength > maxWidth Then maxWidth = currentLength
            Next
            For Each currentExercise In Items
                currentExercise.AnswerLineWidth = maxWidth
            Next
        End Sub

        Public Overrides Sub Shuffle()
            Dim tempValueSets As New TCollection(Of EquivalentFractionsValueSet)
            Dim tempItems As New ItemCollection
            ' A single scrambled index list drives both copies, so each exercise stays at the same
            ' position as its value set after the shuffle.
            Dim scrambledArray As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)

            ' copy in scrambled order to temp collections
            For index As Integer = 0 To ValueSets.Count - 1
                tempValueSets.Add(ValueSets(scrambledArray(index)))
                tempItems.Add(CType(Items(scrambledArray(index)), Items.Exercise))
            Next

            ' clear out old collections
            ValueSets.Clear()
            Items.Clear()

            ' copy back in scrambled order
            For Each valueSet As EquivalentFractionsValueSet In tempValueSets
                ValueSets.Add(valueSet)
            Next
            For Each item As Items.Exercise In tempItems
                Items.Add(item)
            Next
        End Sub

#Region "Xml"

        Public Overrides Function WriteElement(writer As XmlWriter) As XmlWriter
            If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

            ' Writes the worksheet element with its general properties and the base content, then
            ' a ValueSets element holding every value set; ReadElement expects this layout.
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)

            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            For Each valueSet As EquivalentFractionsValueSet In ValueSets
                writer = valueSet.WriteXml(writer)
            Next
            writer.WriteEndElement()

            writer.WriteEndElement()
            Return writer
        End Function

        Public Overrides Function WriteOptions(writer As XmlWriter) As XmlWriter
            ' Writes settings only, no value sets. An InvalidOperationException is handled and the
            ' writer is returned as it stood, while a missing writer still throws because
            ' ArgumentNullException is not caught.
            Try
                If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
                writer = XmlUtilities.WriteProperties(writer, Me, "General")
                writer = MyBase.WriteOptions(writer)
            Catch e As InvalidOperationException
                Exceptions.Handle(e)
            End Try
            Return writer
        End Function

        Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
            'Precondition
            If iterator Is Nothing Then
                ' A missing iterator is ignored rather than reported.
                Return
            End If

            XmlUtilities.ReadProperties(iterator, Me, "General", False)
            MyBase.ReadElement(iterator)

            'Get ValueSets
            Dim selectValueSets As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            ' Moves to the first ValueSets descendant, then iterates its child elements, one per
            ' value set; each is read from its own children and appended to ValueSets.
            selectValueSets.MoveNext()
            selectValueSets = selectValueSets.Current.SelectChildren(XPathNodeType.Element)
            If selectValueSets.Count > 0 Then
                Do While (selectValueSets.MoveNext)
                    Dim valueSet As EquivalentFractionsValueSet = New EquivalentFractionsValueSet
                    Dim selectValueSet As XPathNodeIterator = selectValueSets.Current.SelectChildren(XPathNodeType.Element)
                    valueSet.ReadXml(selectValueSet)
                    ValueSets.Add(valueSet)
                Loop
            End If
        End Sub

        Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
            'Precondition
            If iterator Is Nothing Then
                Return
            End If
            XmlUtilities.ReadProperties(iterator, Me, "General", False)
            MyBase.ReadOptions(iterator)
        End Sub

        Public Overrides Function EditItem(item As Items.Item) As Boolean
            ' Returns True only when the item is an EquivalentFractionsExercise whose edit dialog
            ' was accepted; the answer bank entry at that exercise's index is then replaced with
            ' its new solution string.
            If item Is Nothing Then
                Return False
            End If
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim exercise As EquivalentFractionsExercise = TryCast(item, EquivalentFractionsExercise)
                If exercise Is Nothing Then
                    Return False
                End If

                If exercise.Edit Then
                    ' change answer bank
                    AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireStringSolution)
                    Return True
                End If
            End If
            Return False
        End Function

        Public Overrides Function Clone() As Object
            Dim worksheet As EquivalentFractions = CType(Me.MemberwiseClone, EquivalentFractions)

            ' MemberwiseClone would share the value set collection, so the copy gets a cloned
            ' collection before the base Clone overload finishes the copy.
            worksheet._valueSets = CType((ValueSets.Clone), TCollection(Of EquivalentFractionsValueSet))
            worksheet = CType(Clone(worksheet), EquivalentFractions)

            Return worksheet
        End Function

#End Region 'Xml

#End Region 'Methods

    End Class
End Namespace
