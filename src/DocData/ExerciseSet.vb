Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.Properties.Common

Namespace DocData

    ''' <summary>
    ''' Base of every activity: a title, instructions, the exercises (Items) laid out ExercisesPerRow
    ''' to a row, and an answer bank. Subclasses make the data (GenerateNewData) and the exercises.
    ''' </summary>
    Public MustInherit Class ExerciseSet
        Inherits Element

        ''' <summary>
        ''' The grid holds the count between 1 and 200 and the exercises per row between 1 and 10.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {1, 200})>
        Public Property NumberOfExercises As Integer = 20

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {1, 10})>
        Public Property ExercisesPerRow As Integer = 4

        <Browsable(True)>
        Public Property Orientation As OrientationEnumeration = OrientationEnumeration.Horizontal

        Public Property Appearance As AppearanceProperties = New AppearanceProperties
        Public Property Numbering As Properties.Common.NumberingProperties = New Properties.Common.NumberingProperties

        ''' <summary>
        ''' These switches are set by each activity. They decide which per-row options the grid
        ''' shows and which limits MyExercisesPerRow applies.
        ''' </summary>
        Public Property HasOrientation As Boolean = True
        Public Property HasExercisesPerRow As Boolean = True
        Public Property HasExercisesPerRowLimited2 As Boolean
        Public Property HasExercisesPerRowLimited4 As Boolean
        Public Property HasExercisesPerRowLimited5 As Boolean
        Public Property HasOrderableAnswerBank As Boolean
        Public Property HasDuplicateWarning As Boolean = True
        Public Property ShowDuplicateWarningEnabled As Boolean = True
        Public Property DuplicateCount As Integer
        Public Property ShowDuplicates As Boolean

        ''' <summary>
        ''' ExercisesPerRow within the limit the activity sets (2, 4 or 5) and the number that fitted
        ''' a row at the last layout, and 1 when the activity has no per-row option. Setting it sets
        ''' ExercisesPerRow.
        ''' </summary>
        Public Property MyExercisesPerRow As Integer
            Set(value As Integer)
                ' Setting writes the raw value. The getter still applies the limits, so reading
                ' back can return less; for example, setting 8 on a set limited to 4 reads back as
                ' 4.
                ExercisesPerRow = value
            End Set
            Get
                ' Example: ExercisesPerRow 7 with the limit of 5 gives 5, and if only 3 fitted at
                ' the last layout the result is 3. The limits only ever reduce the value.
                If Not HasExercisesPerRow Then Return 1
                Dim perRow As Integer = Math.Max(1, ExercisesPerRow)
                If HasExercisesPerRowLimited2 Then perRow = Math.Min(perRow, 2)
                If HasExercisesPerRowLimited4 Then perRow = Math.Min(perRow, 4)
                If HasExercisesPerRowLimited5 Then perRow = Math.Min(perRow, 5)
                If _fittedPerRow > 0 Then perRow = Math.Min(perRow, _fittedPerRow)
                Return perRow
            End Get
        End Property

        ''' <summary>
        ''' The number of exercises per row that fitted at the last layout. AddToDisplayColumn
        ''' resets it to 0 before fitting, so the set can widen again when the column grows.
        ''' </summary>
        Private _fittedPerRow As Integer

        Protected Sub New()
            ElementType = ElementTypeEnumeration.ExerciseSet
            ' The set has an answer bank, but the bank starts hidden until the user turns it on.
            HasAnswerBank = True
            AnswerBank.Visible = False
        End Sub

#Region " Hooks "

        Public MustOverride Sub GenerateNewData()

        ''' <summary>
        ''' One scrambled order for the exercises; each exercise's index (its answer bank entry)
        ''' follows its new place.
        ''' </summary>
        Public Overridable Sub Shuffle()
            ' Takes the items in the order given by a scrambled list of their indexes, then
            ' refills Items in that order.
            Dim shuffled As New List(Of Item)
            For Each i As Integer In MyMath.Utilities.GetScrambledIntegersList(Items.Count)
                shuffled.Add(Items(i))
            Next
            Items.Clear()
            For Each shuffledItem As Item In shuffled
                Items.Add(shuffledItem)
                Dim exercise As Exercise = TryCast(shuffledItem, Exercise)
                ' ExerciseIndex is the exercise's new position in Items. Any non-exercise items
                ' still count towards that position.
                If exercise IsNot Nothing Then exercise.ExerciseIndex = Items.Count - 1
            Next
        End Sub

        ''' <summary>
        ''' By default a secondary update is the same as a full update; activities can override it.
        ''' </summary>
        Public Overridable Sub ExerciseSetUpdateSecondary()
            ExerciseSetUpdate()
        End Sub

        ''' <summary>
        ''' Generating, updating and opening all finish by rebuilding the answer bank from the
        ''' current exercises.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            UpdateAnswerBank()
        End Sub

        Public Overrides Sub ExerciseSetUpdate()
            UpdateAnswerBank()
        End Sub

        Public Overrides Sub SetupAfterOpen(width As Integer)
            UpdateAnswerBank()
        End Sub

        ''' <summary>
        ''' Refresh and Load do nothing at this level; activities may override them.
        ''' </summary>
        Public Overrides Sub Refresh()
        End Sub

        Public Overrides Sub Load()
        End Sub

        ''' <summary>
        ''' A font row's "..." opens the font dialog; OK applies the font.
        ''' </summary>
        Public Overrides Function EditItem(propertyId As PropertyIdEnumeration) As Boolean
            Dim change As FontChangeEnumeration
            Dim currentFont As Font
            ' Each font button maps to one font change and the font currently in use. Any other
            ' property id returns False without opening a dialog.
            Select Case propertyId
                Case PropertyIdEnumeration.ButtonEditSetTitleFont
                    change = FontChangeEnumeration.ExerciseSets_Title
                    currentFont = Title.MyFont
                Case PropertyIdEnumeration.ButtonEditInstructionsFont
                    change = FontChangeEnumeration.ExerciseSets_Instructions
                    currentFont = Instructions.MyFont
                Case PropertyIdEnumeration.ButtonEditQuestionsFont
                    change = FontChangeEnumeration.ExerciseSets_Questions
                    currentFont = Appearance.MyFont
                Case PropertyIdEnumeration.ButtonEditNumberingFont
                    change = FontChangeEnumeration.ExerciseSets_Numbering
                    currentFont = Numbering.MyFont
                Case Else
                    Return False
            End Select
            Using fontDialog As New FormFontDialog()
                fontDialog.MyFont = currentFont
                ' Cancelling the dialog leaves every font unchanged and returns False.
                If fontDialog.ShowDialog() <> DialogResult.OK Then Return False
                ApplyFontChange(change, fontDialog.MyFont)
            End Using
            Return True
        End Function

        ''' <summary>
        ''' Accepts only items that are Exercise objects and also carry the Exercise item type.
        ''' After a successful edit, the answer bank entry at the exercise's index takes the new
        ''' solution, while the bank's display order stays as it was.
        ''' </summary>
        Public Overrides Function EditItem(item As Item) As Boolean
            Dim exercise As Exercise = TryCast(item, Exercise)
            If exercise Is Nothing OrElse item.ItemType <> ItemTypeEnumeration.Exercise Then Return False
            If Not exercise.Edit() Then Return False
            AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireStringSolution())
            Return True
        End Function

        ''' <summary>
        ''' A Nothing font is ignored. The answer-bank font can only be reached through this method,
        ''' since EditItem offers no button for it.
        ''' </summary>
        Public Overrides Sub ApplyFontChange(applyChangeTo As FontChangeEnumeration, newFont As Font)
            If newFont Is Nothing Then Return
            Select Case applyChangeTo
                Case FontChangeEnumeration.ExerciseSets_Questions
                    Appearance.MyFont = newFont
                Case FontChangeEnumeration.ExerciseSets_Title
                    Title.MyFont = newFont
                Case FontChangeEnumeration.ExerciseSets_Instructions
                    Instructions.MyFont = newFont
                Case FontChangeEnumeration.ExerciseSets_Numbering
                    Numbering.MyFont = newFont
                Case FontChangeEnumeration.ExerciseSets_AnswerBanks
                    AnswerBank.MyFont = newFont
            End Select
        End Sub

        ''' <summary>
        ''' Colour changes meant for other element kinds match no case and are ignored.
        ''' </summary>
        Public Overrides Sub ApplyColorChange(applyChangeTo As ColorChangeEnumeration, newColor As Color)
            Select Case applyChangeTo
                Case ColorChangeEnumeration.ExerciseSets_Questions
                    Appearance.MyColor = newColor
                Case ColorChangeEnumeration.ExerciseSets_Title
                    Title.MyColor = newColor
                Case ColorChangeEnumeration.ExerciseSets_Instructions
                    Instructions.MyColor = newColor
                Case ColorChangeEnumeration.ExerciseSets_Numbering
                    Numbering.MyColor = newColor
                Case ColorChangeEnumeration.ExerciseSets_AnswerBanks
                    AnswerBank.MyColor = newColor
            End Select
        End Sub

        ''' <summary>
        ''' After setting the key colour this calls Refresh, which is empty here unless an activity
        ''' overrides it.
        ''' </summary>
        Public Overrides Sub ApplyKeyColorChange(newColor As Color)
            Appearance.MyKeyColor = newColor
            Refresh()
        End Sub

        ''' <summary>
        ''' Sets all four answer-line settings in one call, straight from the arguments.
        ''' </summary>
        Public Sub ApplyAnswerLineChange(visible As Boolean, lineColor As Color, lineWidth As Integer, lineStyle As Drawing2D.DashStyle)
            Appearance.AnswerLines.MyAnswerLineVisibility = visible
            Appearance.AnswerLines.MyAnswerLineColor = lineColor
            Appearance.AnswerLines.MyAnswerLineWidth = lineWidth
            Appearance.AnswerLines.MyAnswerLineDashStyle = lineStyle
        End Sub

#End Region

#Region " Answers "

        ''' <summary>
        ''' Fills the answer bank with every exercise's solution, in exercise order; each exercise takes
        ''' its entry's index, so that an edit after a shuffle changes its own entry.
        ''' </summary>
        Public Sub UpdateAnswerBank()
            ' Entries are rebuilt in exercise order, with non-exercise items skipped. Example:
            ' with items [text, ex, ex], the two exercises get ExerciseIndex 0 and 1.
            AnswerBank.Answers.Clear()
            For Each item As Item In Items
                Dim exercise As Exercise = TryCast(item, Exercise)
                If exercise Is Nothing Then Continue For
                exercise.ExerciseIndex = AnswerBank.Answers.Count
                AnswerBank.Answers.Add(exercise.AcquireStringSolution())
            Next
            ' A new display order is drawn on every rebuild. Exercise order is kept only when the
            ' activity allows ordering and the bank is set to Ordered.
            AnswerBank.Scramble(HasOrderableAnswerBank)
        End Sub

        ''' <summary>
        ''' The answers of this set for a cumulative answer block; no counts the exercises numbered so
        ''' far when the numbering runs through the document.
        ''' </summary>
        Public Function GetAnswerBlockItems(numberingSystem As NumberingSystemEnumeration, ByRef no As Integer) As ItemCollection
            ' Builds one answer item for each exercise, numbered in sequence. Non-exercise items
            ' are neither added nor counted.
            Dim answerItems As New ItemCollection
            ' Under document numbering, no carries on from earlier sets. Example: if the first set
            ' has 3 exercises, no ends at 3 and the next set numbers from 4. Under any other
            ' system, each set starts again at 1.
            If numberingSystem <> NumberingSystemEnumeration.Document Then no = 0
            For Each item As Item In Items
                Dim exercise As Exercise = TryCast(item, Exercise)
                If exercise IsNot Nothing Then
                    no += 1
                    answerItems.Add(New CumulativeAnswerBlockItem(exercise, no))
                End If
            Next
            Return answerItems
        End Function

        ''' <summary>
        ''' The largest alignment factor among the exercises, or 0 when there are none.
        ''' </summary>
        Public Function AcquireCurrencyAlignmentFactor() As Integer
            Dim factor As Integer
            For Each item As Item In Items
                Dim exercise As Exercise = TryCast(item, Exercise)
                If exercise IsNot Nothing AndAlso exercise.CurrencyAlignmentFactor > factor Then factor = exercise.CurrencyAlignmentFactor
            Next
            Return factor
        End Function

#End Region

#Region " Numbering width "

        ''' <summary>
        ''' An empty string gives a width of 0. A non-empty width reserves an area 8 wider for the
        ''' number; for example, a measured width of 20 gives an area of 30. Both values are written
        ''' to every exercise.
        ''' </summary>
        Private Sub SetNumberingWidth(widestNumber As String)
            Dim width As Integer
            If widestNumber <> String.Empty Then width = Utilities.GetStringWidth(widestNumber, Numbering.MyFont)
            For Each item As Item In Items
                Dim exercise As Exercise = TryCast(item, Exercise)
                If exercise IsNot Nothing Then
                    exercise.ExerciseNumberingWidth = width
                    exercise.ExerciseNumberingAreaWidth = If(width > 0, width + 8, 0)
                End If
            Next
        End Sub

        ''' <summary>
        ''' No numbers are shown, so the numbering width is 0 and the decoration is not used.
        ''' </summary>
        Public Sub SetNumberingWidthNone(decoration As String)
            SetNumberingWidth(String.Empty)
        End Sub

        ''' <summary>
        ''' Numbers run on from counter; returns the counter after this set.
        ''' </summary>
        Public Function SetNumberingWidthDocument(decoration As String, counter As Integer) As Integer
            ' Example: a counter of 18 and 5 items gives 23. Max(1, 22) has 2 digits, so the
            ' string measured is "88" plus the decoration, and 23 is returned for the next set.
            counter += Items.Count
            SetNumberingWidth(New String("8"c, CStr(Math.Max(1, counter - 1)).Length) & decoration)
            Return counter
        End Function

        Public Sub SetNumberingWidthExerciseSet(decoration As String)
            ' The digit count comes from the item count; for example, 12 items give "88" plus the
            ' decoration, and an empty set still measures one digit.
            SetNumberingWidth(New String("8"c, CStr(Math.Max(1, Items.Count)).Length) & decoration)
        End Sub

        Public Sub SetNumberingWidthLetterOnly(decoration As String)
            ' Letter-only numbering reserves no width for digits, like no numbering.
            SetNumberingWidth(String.Empty)
        End Sub

#End Region

#Region " Grid "

        ''' <summary>
        ''' Starts the set's grid category. Activities can add their own rows to the returned
        ''' category before GetFinalProperties adds the shared parts.
        ''' </summary>
        Public Function GetInitialProperties(propGrid As PropertyGrid) As PropertyEnumerator
            If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))
            Dim category As PropertyEnumerator = propGrid.AppendRootCategory(1, "Exercise Set Options")
            category.Property.Tag = PropertyTagEnumeration.Category
            Dim prop As PropertyEnumerator
            prop = propGrid.AppendProperty(category, 5, "Number of Exercises", Me, "NumberOfExercises", "")
            prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            ' The count is tagged ExerciseSetGenerate, while the per-row count below is tagged
            ' Refresh.
            prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            prop.Property.Comment = "Sets the number of exercises in the set. Valid range is 1 to 200."
            ' The per-row row appears only for activities that have the option.
            If HasExercisesPerRow Then
                prop = propGrid.AppendProperty(category, 5, "Exercises per Row", Me, "ExercisesPerRow", "")
                prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
                prop.Property.Tag = PropertyTagEnumeration.Refresh
                prop.Property.Comment = "Sets the number of exercises placed side by side in a row."
            End If
            Return category
        End Function

        ''' <summary>
        ''' Adds the shared parts after the activity's own rows. The answer bank appears only when
        ''' the set has one, and Ordered is offered only when the activity allows ordering.
        ''' </summary>
        Public Sub GetFinalProperties(propGrid As PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))
            Title.GetProperties(propGrid)
            Instructions.GetProperties(propGrid)
            Appearance.GetProperties(propGrid)
            Numbering.GetProperties(propGrid)
            If HasAnswerBank Then AnswerBank.GetProperties(propGrid, HasOrderableAnswerBank)
        End Sub

#End Region

#Region " Layout "

        ''' <summary>
        ''' Title, instructions, rows of exercises and the answer bank, each one display row, inside
        ''' the set's padding and border. Item positions are relative to their row.
        ''' </summary>
        Public Overrides Sub AddToDisplayColumn(column As DisplayColumn)
            ' Example: a column 500 wide with left and right padding of 10 and a border of 2 gives
            ' an inner left of 12 and an inner width of 476.
            Dim padding As PaddingProperties = Appearance.Padding
            Dim border As BorderProperties = Appearance.Border
            Dim innerLeft As Integer = padding.Left + border.LineWidth
            Dim innerWidth As Integer = column.Width - padding.Left - padding.Right - (border.LineWidth * 2)

            Dim displayElement As New DisplayElement
            displayElement.DataElementIndex = Index
            displayElement.DataSectionIndex = column.SectionIndex
            displayElement.Width = column.Width
            displayElement.Padding = padding
            displayElement.Border = border
            displayElement.BackgroundColor = Appearance.MyBackgroundColor
            displayElement.IsActiveActivity = IsActiveActivity

            ' The set's numbering letter goes with the title, or with the instructions when only
            ' they are shown.
            Dim titleShows As Boolean = Title.Visible OrElse (Not Instructions.Visible AndAlso Title.NumberingLetter <> String.Empty)
            Dim row As DisplayRow
            If titleShows Then
                row = New DisplayRow(innerWidth, innerLeft) With {.SectionIndex = column.SectionIndex}
                Title.AddToDisplayRow(row, Index, Numbering.MyFont, Numbering.MyColor, True)
                AddRow(displayElement, row)
            End If

            row = New DisplayRow(innerWidth, innerLeft) With {.SectionIndex = column.SectionIndex}
            ' The instructions row is always built. AddRow then drops it when it ends up with no
            ' height and no items.
            Instructions.AddToDisplayRow(row, Index, Numbering.MyFont, Numbering.MyColor, Not titleShows AndAlso Instructions.NumberingLetter <> String.Empty)
            AddRow(displayElement, row)

            ' The activity fits its exercises to the cell first; a row takes no more exercises
            ' than fit across it.
            _fittedPerRow = 0
            ' Starts one above the allowed per-row count, because the loop decrements first. It
            ' stops at 1 or as soon as the widest item fits its cell. Example: inner width 600
            ' with 4 allowed gives a cell of 150; if the widest item is 180, it retries with 3, a
            ' cell of 200, and stops.
            Dim perRow As Integer = MyExercisesPerRow + 1
            Dim cellWidth As Integer
            Dim widest As Integer
            Do
                perRow -= 1
                cellWidth = innerWidth \ perRow
                ' The activity is asked to fit its exercises to the trial cell width before widths
                ' are measured, so each pass measures items resized for that cell.
                AdjustQuestionsToFitColumnWidth(cellWidth, perRow)
                widest = 0
                For Each item As Item In Items
                    widest = Math.Max(widest, item.Width)
                Next
            Loop While perRow > 1 AndAlso widest > cellWidth
            ' Recorded so that MyExercisesPerRow reports what actually fitted until the next
            ' layout.
            _fittedPerRow = perRow
            For first As Integer = 0 To Items.Count - 1 Step perRow
                row = New DisplayRow(innerWidth, innerLeft) With {.SectionIndex = column.SectionIndex}
                For i As Integer = first To Math.Min(first + perRow, Items.Count) - 1
                    Dim item As Item = Items(i)
                    item.ElementIndex = Index
                    item.SectionIndex = column.SectionIndex
                    ' Each item sits in its cell from the inner left edge; for example, with cells
                    ' of 200 the third item in a row starts at 12 + 2 × 200.
                    item.SetLocationLeft(innerLeft + (i - first) * cellWidth, cellWidth)
                    item.SetLocationTop(0)
                    row.MyItems.Add(item)
                Next
                row.AcquireActualRowHeight()
                ' RowSpacing is added below every exercise row, the last one included.
                row.Height += Appearance.RowSpacing
                AddRow(displayElement, row)
            Next

            ' The bank is drawn only when the set has one and it is switched on.
            If HasAnswerBank AndAlso AnswerBank.Visible Then
                row = New DisplayRow(innerWidth, innerLeft) With {.SectionIndex = column.SectionIndex}
                AnswerBank.AddToDisplayRow(row, Index)
                AddRow(displayElement, row)
            End If

            ' The padding and both border widths are added once, after all rows, so the element's
            ' height covers its frame.
            displayElement.Height += padding.Top + padding.Bottom + (border.LineWidth * 2)
            column.Height += displayElement.Height
            column.Elements.Add(displayElement)
        End Sub

        Private Shared Sub AddRow(displayElement As DisplayElement, row As DisplayRow)
            ' Rows with no height and no items are left out. Hidden parts therefore add nothing to
            ' the element or its height.
            If row.Height <= 0 AndAlso row.MyItems.Count = 0 Then Return
            displayElement.Height += row.Height
            displayElement.Rows.Add(row)
        End Sub

#End Region

#Region " Xml "

        Public Overrides Function WriteElement(writer As XmlWriter) As XmlWriter
            writer = WriteParts(writer)
            Return MyBase.WriteElement(writer)
        End Function

        Public Overrides Function WriteOptions(writer As XmlWriter) As XmlWriter
            writer = WriteParts(writer)
            Return MyBase.WriteOptions(writer)
        End Function

        ''' <summary>
        ''' Title, instructions, appearance, numbering, then the answer bank. ReadParts reads them
        ''' in the same order.
        ''' </summary>
        Private Function WriteParts(writer As XmlWriter) As XmlWriter
            writer = Title.WriteProperties(writer)
            writer = Instructions.WriteProperties(writer)
            writer = Appearance.WriteProperties(writer)
            writer = Numbering.WriteProperties(writer)
            writer = XmlUtilities.WriteProperties(writer, AnswerBank, "AnswerBank")
            Return writer
        End Function

        Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
            ReadParts(iterator)
            MyBase.ReadElement(iterator)
        End Sub

        Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
            ReadParts(iterator)
            MyBase.ReadOptions(iterator)
        End Sub

        ''' <summary>
        ''' A Nothing iterator skips the parts, but the callers still pass it on to the base class.
        ''' </summary>
        Private Sub ReadParts(iterator As XPathNodeIterator)
            If iterator Is Nothing Then Return
            Title.ReadProperties(iterator)
            Instructions.ReadProperties(iterator)
            Appearance.ReadProperties(iterator)
            Numbering.ReadProperties(iterator)
            XmlUtilities.ReadProperties(iterator, AnswerBank, "AnswerBank", "AnswerBankProperties")
        End Sub

#End Region

#Region " Clone "

        ''' <summary>
        ''' Gives a MemberwiseClone of a set its own title, instructions, answer bank and options,
        ''' then its own items.
        ''' </summary>
        Public Overloads Function Clone(clonedSet As ExerciseSet) As ExerciseSet
            ' Replaces the parts that MemberwiseClone left shared with the original, then lets
            ' Element.Clone finish the copy.
            If clonedSet Is Nothing Then Throw New ArgumentNullException(NameOf(clonedSet))
            clonedSet.Title = DirectCast(Title.Clone(), SetTitle)
            clonedSet.Instructions = DirectCast(Instructions.Clone(), SetInstructions)
            clonedSet.AnswerBank = DirectCast(AnswerBank.Clone(), AnswerBank)
            clonedSet.Appearance = DirectCast(Appearance.Clone(), AppearanceProperties)
            clonedSet.Numbering = DirectCast(Numbering.Clone(), Properties.Common.NumberingProperties)
            Return DirectCast(MyBase.Clone(clonedSet), ExerciseSet)
        End Function

#End Region

    End Class

    ''' <summary>
    ''' The solutions of a set, shown below it in scrambled (or exercise) order.
    ''' </summary>
    Public Class AnswerBank
        Implements ICloneable

        <Browsable(True), PropertyValueDisplayedAs(New String() {"", ""})>
        Public Property Visible As Boolean = True

        <Browsable(True), PropertyValueDisplayedAs(New String() {"", ""})>
        Public Property Ordered As Boolean

        Public Property MyFont As Font
        Public Property MyColor As Color = Color.Black
        ''' <summary>
        ''' The solutions in exercise order. _order holds the indexes to show them in.
        ''' </summary>
        Public Property Answers As New List(Of String)

        ''' <summary>
        ''' A permutation of 0 to Answers.Count - 1, drawn by Scramble.
        ''' </summary>
        Private _order As New List(Of Integer)

        Public Sub New()
            MyFont = FontUtilities.GetFontClone(My.Forms.FormWorkspace.AppSettings.MyDocumentFonts.FontAnswerBanks)
            MyColor = My.Forms.FormWorkspace.AppSettings.MyDocumentColors.ColorAnswerBanks
        End Sub

        Public Sub ChangeAnswerBank(index As Integer, answer As String)
            ' An index outside the list is ignored, so a stale ExerciseIndex changes nothing.
            If index >= 0 AndAlso index < Answers.Count Then Answers(index) = answer
        End Sub

        ''' <summary>
        ''' Draws a new display order; an orderable bank that is set to Ordered keeps exercise order.
        ''' </summary>
        Public Sub Scramble(orderable As Boolean)
            _order.Clear()
            ' For example, 4 answers that are kept in order give 0, 1, 2, 3; otherwise a scrambled
            ' list of the 4 indexes is drawn.
            If orderable AndAlso Ordered Then
                For i As Integer = 0 To Answers.Count - 1
                    _order.Add(i)
                Next
            Else
                _order.AddRange(MyMath.Utilities.GetScrambledIntegersList(Answers.Count))
            End If
        End Sub

        Public Function AcquireDisplayedAnswers() As List(Of String)
            ' When the order no longer matches the answer count, a fresh scrambled order is drawn,
            ' whatever Ordered says.
            If _order.Count <> Answers.Count Then Scramble(False)
            Dim shown As New List(Of String)
            For Each i As Integer In _order
                shown.Add(Answers(i))
            Next
            Return shown
        End Function

        ''' <summary>
        ''' Show Answer Bank is tagged Refresh, while Ordered is tagged ExerciseSetUpdate, so a
        ''' change to Ordered goes through the update path that ends in UpdateAnswerBank.
        ''' </summary>
        Public Sub GetProperties(propGrid As PropertyGrid, orderable As Boolean)
            Dim category As PropertyEnumerator = propGrid.AppendRootCategory(1, "Answer Bank")
            category.Property.Tag = PropertyTagEnumeration.Category
            Dim prop As PropertyEnumerator = propGrid.AppendProperty(category, 2, "Show Answer Bank", Me, "Visible", "")
            prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            prop.Property.Value.Look = New PropertyCheckboxLook
            prop.Property.Tag = PropertyTagEnumeration.Refresh
            prop.Property.Comment = "Determines whether the answers are listed below the exercise set."
            If orderable Then
                prop = propGrid.AppendProperty(category, 2, "Ordered Answers", Me, "Ordered", "")
                prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
                prop.Property.Value.Look = New PropertyCheckboxLook
                prop.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
                prop.Property.Comment = "Lists the answers in exercise order instead of a scrambled order."
            End If
        End Sub

        ''' <summary>
        ''' The answers as wrapped lines, set apart by wide spaces.
        ''' </summary>
        Public Sub AddToDisplayRow(displayRow As DisplayRow, elementIndex As Integer)
            ' Answers are joined by six spaces and wrapped as one text. An empty or
            ' whitespace-only result adds nothing to the row.
            Dim text As String = String.Join("      ", AcquireDisplayedAnswers().ToArray())
            If text.Trim() = String.Empty Then Return
            Dim lineHeight As Integer = FontUtilities.GetFontHeight(MyFont)
            ' Half a line of space goes above the bank; for example, a font 20 high moves the
            ' first line down 10.
            displayRow.CurrentTop += lineHeight \ 2
            displayRow.Height += lineHeight \ 2
            For Each line As String In Utilities.GetTextLines(text, displayRow.Width, MyFont)
                Dim lineItem As New TextLineItem(line, MyFont, MyColor, displayRow.Width, AlignmentEnumeration.Center)
                lineItem.ItemType = ItemTypeEnumeration.AnswerBank
                lineItem.ElementIndex = elementIndex
                lineItem.SectionIndex = displayRow.SectionIndex
                lineItem.SetLocationLeft(displayRow.CurrentLeft, displayRow.Width)
                lineItem.SetLocationTop(displayRow.CurrentTop)
                lineItem.Height = lineHeight
                displayRow.MyItems.Add(lineItem)
                displayRow.CurrentTop += lineHeight
                displayRow.Height += lineHeight
            Next
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            ' The copy gets its own font, answer list and order. This keeps the answers in the
            ' same displayed order without sharing lists with the original.
            Dim copy As AnswerBank = DirectCast(MemberwiseClone(), AnswerBank)
            copy.MyFont = DirectCast(MyFont.Clone(), Font)
            copy.Answers = New List(Of String)(Answers)
            copy._order = New List(Of Integer)(_order)
            Return copy
        End Function

    End Class

End Namespace
