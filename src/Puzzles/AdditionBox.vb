' Builds an addition-box puzzle worksheet. AdditionBox holds the generation settings shown in the
' property grid, produces one AdditionBoxValueSet per exercise, wraps each in an
' AdditionBoxExercise in Items, and saves settings and value sets to XML. Control runs
' GenerateNewData (fills ValueSets), then CreateExercises (one exercise per set, same order), then
' CreateStructure (each exercise builds its table from its set), then RefreshStructure (applies
' fonts and colours, then measures). After loading, SetupAfterOpen repeats those last three steps
' from the restored ValueSets, so ValueSets is the shared state that everything else is rebuilt
' from.
Imports System.Globalization
Imports System.ComponentModel
Imports System.Drawing.Design
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Puzzles
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Properties.Editors
Imports ZallaLor.MathResourceStudio7.Properties.TypeConverters

Imports VisualHint.SmartPropertyGrid
Imports System.Xml.XPath
Imports System.Xml

Namespace Puzzles

Public Class AdditionBox
    Inherits ExerciseSet

    ''' <summary>
    ''' Generated or loaded value sets, one per exercise; Items is rebuilt from this list by index,
    ''' so the two stay in matching order.
    ''' </summary>
    Private _valueSets As New TCollection (Of AdditionBoxValueSet) ()

#Region "Public Properties"
    Public ReadOnly Property ValueSets () As TCollection (Of AdditionBoxValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    Private _boxSize As AdditionBoxSizeEnumeration = AdditionBoxSizeEnumeration.FourX

''' <summary>
''' The display strings map the enumeration members in order to the sizes shown in the radio-button
''' list, from 2 x 2 up to 10 x 10.
''' </summary>
<Browsable(true), PropertyValueDisplayedAs(New String() { "2 x 2", "3 x 3", "4 x 4", "5 x 5", "6 x 6", "7 x 7", "8 x 8", "9 x 9", "10 x 10" } )> _
Public Property BoxSize() As AdditionBoxSizeEnumeration            
    Get
        Return _boxSize
    End Get
    Set (ByVal Value As AdditionBoxSizeEnumeration)
        _boxSize = Value
    End Set
End Property

    Private _hidden As AdditionBoxHiddenEnumeration = AdditionBoxHiddenEnumeration.Fifty

<Browsable(true), PropertyValueDisplayedAs(New String() { "10%", "20%", "30%", "40%", "50%", "60%", "70%", "80%" } )> _
Public Property Hidden() As AdditionBoxHiddenEnumeration            
    Get
        Return _hidden
    End Get
    Set (ByVal Value As AdditionBoxHiddenEnumeration)
        _hidden = Value
    End Set
End Property

    ''' <summary>
    ''' Upper bound passed to ApplyValues; the validator limits user entry to -999 through 999, the
    ''' same span quoted in the grid comment.
    ''' </summary>
    Private _rangeHigh As Integer = 10

<Browsable(true), PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> _
Public Property RangeHigh() As Integer            
    Get
        Return _rangeHigh
    End Get
    Set (ByVal Value As Integer)
        _rangeHigh = Value
    End Set
End Property

    ''' <summary>
    ''' Lower bound; GenerateNewData passes it through CheckMinValue together with RangeHigh before
    ''' use, so the stored value is not used unchecked.
    ''' </summary>
    Private _rangeLow As Integer = 1

<Browsable(true), PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> _
Public Property RangeLow() As Integer            
    Get
        Return _rangeLow
    End Get
    Set (ByVal Value As Integer)
        _rangeLow = Value
    End Set
End Property

    Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced

<Browsable(true), PropertyValueDisplayedAs(New String() {"Normal", "Balanced"} )> _
Public Property Distribution() As DistributionEnumeration
    Get
        Return _distribution
    End Get
    Set (ByVal Value As DistributionEnumeration)
        _distribution = Value
    End Set
End Property

    Private _decimals As String = 0

''' <summary>
''' Kept as a string and handed straight to ApplyValues; the grid edits it through the
''' decimal-places editor.
''' </summary>
<Browsable(True), TypeConverter(GetType(ConverterGeneric)), Editor(GetType(EditorDecimalPlaces), GetType(UITypeEditor))> _
Public Property Decimals() As String
    Get
        Return _decimals
    End Get
    Set (ByVal Value As String)
        _decimals = Value
    End Set
End Property

    ''' <summary>
    ''' Adds this puzzle's settings between the shared leading properties from GetInitialProperties
    ''' and the trailing ones from GetFinalProperties, so the order of the AppendProperty calls is
    ''' the order shown in the grid.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If (propGrid Is Nothing) Then
            Throw New ArgumentNullException("propGrid")
        End If
        Dim iterator As PropertyEnumerator = Nothing
        Dim prop As PropertyEnumerator = Nothing

        iterator = GetInitialProperties(propGrid)

        prop = propGrid.AppendProperty(iterator, 3, "Box Size", Me, "BoxSize", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New PropertyRadioButtonLook
        ' The row is made as tall as the number of display strings, so every radio option of
        ' BoxSize (nine of them) is visible at once.
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Sets the size of the addition box as number of rows by number of columns."

        ' Formatted in the current culture with N0 grouping, for example "-999 to 999" in an
        ' English culture, and reused in both range comments.
        Dim strRange As String = (-999).ToString("N0", CultureInfo.CurrentCulture) + " to " _
                                    + 999.ToString("N0", CultureInfo.CurrentCulture)

        prop = propGrid.AppendProperty (iterator, 1, "Range High", Me, "RangeHigh", "")
        prop.Property.Comment = "Sets the high end of the value range. Valid values: " + strRange
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty (iterator, 1, "Range Low", Me, "RangeLow", "")
        prop.Property.Comment = "Sets the low end of the value range. Valid values: " + strRange
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty (iterator, 3, "Distribution", Me, "Distribution", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel ("radiobutton")
        prop.Property.Value.Look = New PropertyRadioButtonLook
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        prop.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        prop = propGrid.AppendProperty (iterator, 8001, "Decimals", Me, "Decimals", "")
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Sets the number of decimal places in the numbers."

        prop = propGrid.AppendProperty (iterator, 3, "Hidden Values", Me, "Hidden", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel ("radiobutton")
        prop.Property.Value.Look = New PropertyRadioButtonLook
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        prop.Property.Comment = "Sets the approximate percentage of values that are hidden."

        GetFinalProperties (propGrid)

    End Sub

    ''' <summary>
    ''' Defaults to a single exercise titled with the puzzle name; answer bank, answer lines and
    ''' background grid are switched off for this layout.
    ''' </summary>
    Public Sub New()
        ElementName = "Puzzles.AdditionBox"
        Name = "Addition Box"
        NumberOfExercises = 1
        Instructions.Text = "Solve."
        Title.Text = Name

        HasAnswerBank = False
        Appearance.HasAnswerLines = False
        Appearance.HasBackgroundGrid = False
    End Sub
#End Region

#Region "Public Subs"
    ''' <summary>
    ''' Full regeneration: new random data first, then exercises and tables built from it, before
    ''' the base class finishes its own generation work.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData
        CreateExercises
        CreateStructure
        MyBase.ExerciseSetGenerate
    End Sub
    
    ''' <summary>
    ''' Loading restores only ValueSets, so exercises and their tables are rebuilt and formatted
    ''' here before the base setup runs with the page width.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        CreateExercises
        CreateStructure
        RefreshStructure
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh
        RefreshStructure
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        RefreshStructure
        MyBase.ExerciseSetUpdate
    End Sub

    ''' <summary>
    ''' Replaces every value set; each exercise gets up to 51 tries at a set that differs from all
    ''' sets kept so far.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim valueSet As AdditionBoxValueSet

        'need to do some work to get it right in the balanced case.
        Dim iRangeLow As Integer = RangeLow
        Dim iRangeHigh As Integer = RangeHigh
        ' The bounds are copied to locals so the checked low value is used for generation without
        ' changing the RangeLow property.
        iRangeLow = MyMath.Utilities.CheckMinValue(iRangeLow,iRangeHigh)

        ValueSets.Clear
        DuplicateCount = 0
        Dim attemptCount As Integer
        ' Example: with a duplicate on every try, attemptCount runs 0 to 49 without adding, at 50
        ' the duplicate is kept and counted, then 51 ends the loop.
        For i As Integer = 0 To NumberOfExercises - 1
            attemptCount = 0
            Do
                ' A fresh set is built on each try so a rejected duplicate is simply discarded.
                valueSet = New AdditionBoxValueSet
                
                valueSet.BoxSize = BoxSize
                valueSet.ValuesTable.Build(BoxSize)

                valueSet.ValuesTable.ApplyValues(iRangeLow, iRangeHigh, Hidden, FormWorkspace.MyRandom, _
                    Distribution, Decimals)

                ' It's important that answers be calculated BEFORE testing for duplicates.
                valueSet.ValuesTable.CalculateAnswers

                If IsDuplicate(valueSet) = False Then
                    ValueSets.Add (valueSet)
                    Exit Do
                Else
                    If attemptCount = 50 Then
                        ValueSets.Add (valueSet)
                        DuplicateCount += 1
                    End If
                End If
                attemptCount += 1
            Loop While attemptCount <= 50
        Next

        ' Duplicates are only flagged here; ShowDuplicates is never reset to False in this method.
        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If

    End Sub

    ''' <summary>
    ''' Compares cell values one by one against each kept set; the first mismatch moves on to the
    ''' next set, and a set whose cells all match counts as a duplicate.
    ''' </summary>
    Private Function IsDuplicate (ByVal valueSet As AdditionBoxValueSet) As Boolean

        For j As Integer = 0 To ValueSets.Count - 1
            Dim isSame As Boolean = True

            ' Loops over the stored set's cell count and indexes the new set the same way, which
            ' relies on every set in one run being built with the same BoxSize.
            For i As Integer = 0 To ValueSets (j).ValuesTable.Cells.Count - 1
                If ValueSets (j).ValuesTable.Cells(i).Value <> valueSet.ValuesTable.Cells(i).Value Then
                    isSame = False
                    Exit For
                End If
            Next

            If isSame Then
                Return true
            End If
        Next

        Return false
    End Function

    ''' <summary>
    ''' Rebuilds Items from ValueSets, giving each exercise its position as ExerciseIndex, which
    ''' EditItem later uses to address the answer bank.
    ''' </summary>
    Public Sub CreateExercises()
        Dim exercise As AdditionBoxExercise

        Items.Clear

        For i As Integer = 0 To ValueSets.Count - 1
            exercise = New AdditionBoxExercise (ValueSets (i))
            exercise.ExerciseIndex = i
            Items.Add (exercise)
        Next
    End Sub

    Public Sub CreateStructure()
        For Each exercise As Exercise In Items
            exercise.CreateStructure
        Next
    End Sub

    ''' <summary>
    ''' Every table gets the current fonts and colours before any exercise reads its size, so all
    ''' measurements reflect the updated formatting.
    ''' </summary>
    Public Sub RefreshStructure()
        For Each exercise As AdditionBoxExercise In Items
            exercise.RefreshStructureFormat (Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber (Numbering.MyFont, Numbering.MyColor)
        Next

        For Each exercise As AdditionBoxExercise In Items
            exercise.CalculateDimensions
        Next
    End Sub

    ''' <summary>
    ''' The same scrambled index picks both the value set and the exercise, so each exercise stays
    ''' paired with its own set; this relies on Items holding one exercise per value set in matching
    ''' order, as CreateExercises builds it.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim shuffledValueSets As New TCollection (Of AdditionBoxValueSet) ()
        Dim exercises As New ItemCollection ()
        Dim scrambled As TCollection (Of Integer) = MyMath.Utilities.GetScrambledIntegers (ValueSets.Count)

        For i As Integer = 0 To ValueSets.Count - 1
            shuffledValueSets.Add (Me.ValueSets (scrambled (i)))
            exercises.Add (Items (scrambled (i)))
        Next

        ' The temporary lists keep the entries while the real collections are
        ' cleared and refilled.
        ValueSets.Clear
        Items.Clear

        For Each valueSet As AdditionBoxValueSet In shuffledValueSets
            Me.ValueSets.Add (valueSet)
        Next

        For Each exercise As Exercise In exercises
            Items.Add (exercise)
        Next
    End Sub

    ''' <summary>
    ''' Writes one element holding the General properties, the base class content, and a nested
    ''' ValueSets element with each set's own XML; the two end calls close ValueSets and then the
    ''' outer element.
    ''' </summary>
    Public Overrides Function WriteElement (ByVal writer As XmlWriter) As XmlWriter
        If (writer Is Nothing) Then
            Throw New ArgumentNullException("writer")
        End If
        writer.WriteStartElement (ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties (writer, Me, "General")
        writer = MyBase.WriteElement (writer)
        writer.WriteStartElement ("ValueSets", "http://www.zallalor.com")
        For Each valueSet As AdditionBoxValueSet In ValueSets
            writer = valueSet.WriteXml (writer)
        Next
        writer.WriteEndElement
        writer.WriteEndElement
        Return writer
    End Function

    ''' <summary>
    ''' Saves only the settings and the base options, not the generated value sets.
    ''' </summary>
    Public Overrides Function WriteOptions (ByVal writer As XmlWriter) As XmlWriter
        If (writer Is Nothing) Then
            Throw New ArgumentNullException("writer")
        End If
        writer = XmlUtilities.WriteProperties (writer, Me, "General")
        writer = MyBase.WriteOptions (writer)
        Return writer
    End Function

    ''' <summary>
    ''' Mirrors WriteElement: settings, then base content, then one AdditionBoxValueSet per child
    ''' element of ValueSets, each reading its own child elements.
    ''' </summary>
    Public Overrides Sub ReadElement (ByVal iterator As XPathNodeIterator)
        If (iterator Is Nothing) Then
            Return
        End If
        XmlUtilities.ReadProperties (iterator, Me, "General", false)
        MyBase.ReadElement (iterator)

        Dim iChildNodes As XPathNodeIterator = iterator.Current.SelectDescendants ("ValueSets", "http://www.zallalor.com", true)

        iChildNodes.MoveNext
        iChildNodes = iChildNodes.Current.SelectChildren (XPathNodeType.Element)
        If (iChildNodes.Count > 0) Then
            Dim valueSetIterator As XPathNodeIterator
            Dim valueSet As AdditionBoxValueSet
            Do While iChildNodes.MoveNext
                valueSet = New AdditionBoxValueSet
                valueSetIterator = iChildNodes.Current.SelectChildren (XPathNodeType.Element)
                valueSet.ReadXml (valueSetIterator)
                ' Loaded sets are appended to whatever ValueSets already holds; the collection is
                ' not cleared here.
                ValueSets.Add (valueSet)
            Loop
        End If
    End Sub

    Public Overrides Sub ReadOptions (ByVal iterator As XPathNodeIterator)
        If (iterator Is Nothing) Then
            Return
        End If
        XmlUtilities.ReadProperties (iterator, Me, "General", false)
        MyBase.ReadOptions (iterator)
    End Sub

    ''' <summary>
    ''' Returns True only when an AdditionBoxExercise's Edit succeeds, after which its answer-bank
    ''' entry is replaced with the exercise's string solution. With the Edit shown below, which
    ''' always returns False, the answer bank stays untouched and this returns False.
    ''' </summary>
    Public Overrides Function EditItem (ByVal item As Item) As Boolean

        If Not item Is Nothing Then
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim exercise As AdditionBoxExercise = TryCast (item, AdditionBoxExercise)

                If Not exercise Is Nothing Then
                    If exercise.Edit Then
                        AnswerBank.ChangeAnswerBank (exercise.ExerciseIndex, _
                                                          exercise.AcquireStringSolution)
                        Return True
                    End If
                End If
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' The memberwise copy would share the value-set collection, so the copy receives its own
    ''' cloned collection before the base class clones the shared parts into it.
    ''' </summary>
    Public Overrides Function Clone () As object
        Dim puzzle As AdditionBox = CType(MemberwiseClone, AdditionBox)
        puzzle._valueSets = CType(ValueSets.Clone, TCollection(Of AdditionBoxValueSet))
        puzzle = CType(MyBase.Clone (puzzle), AdditionBox)
        Return puzzle
    End Function

#End Region

End Class

''' <summary>
''' One puzzle on the page: it owns a drawable AdditionBoxTable built from its value set and keeps
''' that table placed to the right of the numbering area as the exercise is moved.
''' </summary>
Public Class AdditionBoxExercise
    Inherits Exercise

    Private m_table As AdditionBoxTable = New AdditionBoxTable
    ''' <summary>
    ''' Replaced by the constructor argument; the exercise keeps the set it was given rather than a
    ''' copy.
    ''' </summary>
    Private m_valueSet As AdditionBoxValueSet = New AdditionBoxValueSet

    Public Sub New (ByVal valueSet As AdditionBoxValueSet)
        m_valueSet = valueSet
    End Sub

    ''' <summary>
    ''' Must run before formatting, measuring or drawing, since the table is empty until built from
    ''' the value set's values table.
    ''' </summary>
    Public Overrides Sub CreateStructure
        m_table.Build (m_valueSet.ValuesTable)
    End Sub

    Public Sub RefreshStructureFormat (ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        m_table.Refresh (font, color, keyColor)
    End Sub

    Public Overrides Sub CalculateDimensions()
        InnerHeight = m_table.Height
        InnerWidth = m_table.Width
        ' Outer width adds the numbering area to the table width, e.g. a 150-wide table and a
        ' 30-wide numbering area give 180.
        OuterWidth = m_table.Width + ExerciseNumberingAreaWidth
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, _
                                         ByVal columnWidth As Integer)

        MyBase.SetLocationLeft (left, columnWidth)

        ' The table starts after the numbering area so the exercise number is drawn to its left.
        m_table.SetLocationLeft (left + ExerciseNumberingAreaWidth)
    End Sub

    Public Overrides Sub SetLocationTop (ByVal top As Integer)

        MyBase.SetLocationTop (top)

        ' Uses Me.Top after the base call, so the table follows whatever top the base class has
        ' set.
        m_table.SetLocationTop (Me.Top)
    End Sub

    Public Overrides Sub ApplyKeyColorChange (ByVal keyColor As Color)
        m_table.RefreshKeyColor (keyColor)
    End Sub

    ''' <summary>
    ''' No editor exists for this exercise; the user is told so and False tells EditItem that
    ''' nothing changed.
    ''' </summary>
    Public Overrides Function Edit () As Boolean
        Utilities.ShowNoEditorMessage
        Return false
    End Function

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

        MyBase.AdjustLocationLeft (leftAdjustment)

        m_table.AdjustLocationLeft (leftAdjustment)
    End Sub

    Public Overrides Sub AdjustLocationTop (ByVal topAdjustment As Integer)

        MyBase.AdjustLocationTop (topAdjustment)

        m_table.AdjustLocationTop (topAdjustment)
    End Sub

    ''' <summary>
    ''' Moves the table to the origin as a side effect, so later layout must place it again; the
    ''' block is padded by 6 in width and 2 in height, e.g. a 120 x 80 table gives 126 x 82.
    ''' </summary>
    Public Overrides Function AcquireImageSolutionSize () As CumulativeAnswerBlockSizingInfo
        m_table.SetLocationLeft (0)
        m_table.SetLocationTop (0)
        Dim width As Integer = m_table.Width + 6
        Dim height As Integer = m_table.Height + 2
        Dim sizeInfo As New CumulativeAnswerBlockSizingInfo (width, height, true, 0, false)

        Return sizeInfo
    End Function

    Public Overrides Sub AcquireImageSolution (ByVal myGraphics As Graphics)
        Using stringFormat As New StringFormat
            ' Drawn at the origin at full scale with the key shown and screen output, matching the
            ' size reported by AcquireImageSolutionSize.
            m_table.Draw (myGraphics, 0, 0, 1.0F, stringFormat, True, False)
        End Using
    End Sub

    Public Overrides Function Clone() As Object
        ' Value set, table and exercise-number label are cloned separately so the copy can be laid
        ' out and formatted without moving or restyling the original.
        Dim exercise As AdditionBoxExercise = CType (MemberwiseClone, AdditionBoxExercise)
        exercise.m_valueSet = CType (m_valueSet.Clone, AdditionBoxValueSet)
        exercise.m_table = CType (m_table.Clone, AdditionBoxTable)
        exercise.ExerciseNumber = CType (ExerciseNumber.Clone, XLabel)

        Return exercise
    End Function

    Public Overrides Sub Draw (ByVal graphics As Graphics, ByVal offsetLeft As Integer, _
                               ByVal offsetTop As Integer, ByVal zoom As Single, _
                               ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

        ' The number is drawn first and the table second, using the same offsets, zoom and key
        ' flag.
        ExerciseNumber.Draw (graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        m_table.Draw (graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
    End Sub

    Public Overrides Function WriteXml (ByVal writer As XmlWriter) As XmlWriter
        Return Nothing
    End Function

End Class

End Namespace
