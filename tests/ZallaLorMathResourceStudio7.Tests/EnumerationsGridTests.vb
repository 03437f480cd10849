Imports System.Reflection
Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' The option grid as a user works it: its "..." buttons open the editors their rows name, its
''' lists set the value of the caption chosen, a Flags row's boxes combine and the up/down
''' buttons step a number.
''' </summary>
Public Class EnumerationsGridTests

    ''' <summary>
    ''' Instance members that are not public. Every reflective lookup on the grid and its editors in
    ''' this class uses these flags, so a member that is public or shared would not be found here.
    ''' </summary>
    Private Const Hidden As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic

    ''' <summary>
    ''' Finds the row by its label, walking from the grid's FirstProperty through FindRow.
    ''' Assert.NotNull fails the test at once when the label is missing, instead of a
    ''' NullReferenceException showing up later in the caller.
    ''' </summary>
    Private Shared Function Row(document As UDocumentView, label As String) As [Property]
        Dim found = FindRow(document.MyPropertyGrid1.FirstProperty, label)
        Assert.NotNull(found)
        Return found.Property
    End Function

    ''' <summary>
    ''' Calls a non-public instance method of PropertyGrid by name on the document's grid and
    ''' returns its result. This is how the tests drive button clicks, commits and row selection as
    ''' user input would.
    ''' </summary>
    Private Shared Function GridCall(document As UDocumentView, method As String, ParamArray args As Object()) As Object
        Return GetType(PropertyGrid).GetMethod(method, Hidden).Invoke(document.MyPropertyGrid1, args)
    End Function

    ''' <summary>Presses the row's "..." button and returns the type of the dialog it opened (closed at once).</summary>
    Private Shared Function DialogOfButton(document As UDocumentView, label As String) As String
        ' Stays Nothing when no new modal form appears, so the caller's Assert.Equal fails rather
        ' than this helper throwing.
        Dim opened As String = Nothing
        ' Snapshot taken before the click, so that only a form the button opens counts, not one
        ' already open.
        Dim before = Application.OpenForms.Cast(Of Form)().ToList()
        ' A Windows Forms timer ticks on the UI thread only while a message loop runs. Here that
        ' loop is the modal dialog's, so the handler runs while the click below is still blocked.
        ' Using disposes the timer, which stops it once the click returns.
        Using timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick, Sub()
                                       For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                           If Not before.Contains(f) AndAlso f.Modal Then
                                               opened = f.GetType().Name
                                               ' Setting DialogResult closes a modal form, which
                                               ' ends its ShowDialog and lets RaiseButtonClicked
                                               ' return. The handler keeps the name of the last new
                                               ' modal form it saw.
                                               f.DialogResult = DialogResult.Cancel
                                           End If
                                       Next
                                   End Sub
            timer.Start()
            GridCall(document, "RaiseButtonClicked", Row(document, label))
        End Using
        Return opened
    End Function

    ''' <summary>Chooses the caption in the row's list, as the drop-down commits it.</summary>
    Private Shared Sub Choose(document As UDocumentView, label As String, caption As String)
        ' The row's value object supplies two arrays: the possible values, from non-public
        ' GetPossibleValues, and the captions the drop-down shows.
        Dim p = Row(document, label)
        Dim values = DirectCast(p.Value.GetType().GetMethod("GetPossibleValues", Hidden).Invoke(p.Value, Nothing), Object())
        ' The caption's index in the displayed values picks the value at the same index, so the
        ' two arrays must be in the same order. A caption that is not in the list gives IndexOf
        ' -1, and values(-1) throws. CommitValue returns True when the grid accepts the value.
        Assert.True(CBool(GridCall(document, "CommitValue", p, values(Array.IndexOf(p.Value.GetDisplayedValues(), caption)))))
    End Sub

    ''' <summary>Selects the row and returns its in-place editor.</summary>
    Private Shared Function Editor(document As UDocumentView, label As String) As Control
        ' Selecting the row makes the grid create that row's in-place editor, which InPlaceCtrl
        ' then holds.
        GridCall(document, "SelectRow", Row(document, label), False)
        Return DirectCast(GetType(PropertyGrid).GetProperty("InPlaceCtrl", Hidden).GetValue(document.MyPropertyGrid1), Control)
    End Function

    <Fact>
    Public Sub EditButtonsOpenTheEditorsTheirRowsName()
        ' NewDocumentWith gives a document whose grid shows that activity's rows.
        Dim document = NewDocumentWith("Custom Word Problems")
        Assert.Equal("ProblemObjects1Editor", DialogOfButton(document, "Edit Problem Objects 2"))
        Assert.Equal("ProblemNamesEditor", DialogOfButton(document, "Edit Problem Names"))

        ' Once the text block is added, the grid must show a Font row, or Row fails the test.
        document.AddDesignElement("Text Block")
        Assert.Equal("FormFontDialog", DialogOfButton(document, "Font"))

        document = NewDocumentWith("Number Lines - Decimals")
        Assert.Equal("FormFontDialog", DialogOfButton(document, "Line Labels Font"))
    End Sub

    <Fact>
    Public Sub ACaptionChosenInTheGridSetsTheValueItShows()
        Dim document = NewDocumentWith("Table Drill Addition")
        Choose(document, "Order", "Ascending")
        ' Addend1's Order must hold the enumeration value behind the caption "Ascending", not the
        ' caption text itself.
        Assert.Equal(OrderEnumeration.Ascending, DirectCast(ActiveElement(document), TableDrillAddition).Addend1.Order)

        document = NewDocumentWith("Advanced Division")
        Choose(document, "Round Answers", "4 Decimals")
        Assert.Equal(DecimalRoundingEnumeration.RoundTo4, DirectCast(ActiveElement(document), AdvancedDivision).RoundAnswers)

        document = NewDocumentWith("Time Passages")
        Choose(document, "Task", "What time will it be?")
        ' The single Task row applies to every value set, so each one is checked. An empty
        ' ValueSets would pass without checking anything.
        For Each valueSet As TimePassagesValueSet In DirectCast(ActiveElement(document), TimePassages).ValueSets
            Assert.Equal(TimePassagesTaskEnumeration.TimeFuture, valueSet.Task)
        Next
    End Sub

    <Fact>
    Public Sub TheBoxesOfAFlagsRowCombine()
        Dim document = NewDocumentWith("Mixed Basic Operations")
        Dim boxes = Editor(document, "Operations")
        ' Addition and Subtraction are on; the third box adds Multiplication.
        Dim thirdBox As New Point(5, 2 * CInt(GetType(PropertyGrid).GetProperty("RowHeight", Hidden).GetValue(document.MyPropertyGrid1)) + 2)
        ' The point is in the editor's own coordinates. With a RowHeight of 16, y = 2 * 16 + 2 =
        ' 34, which falls inside the third row (32 to 47), two pixels below its top.
        boxes.GetType().GetMethod("ClickAt", Hidden).Invoke(boxes, {thirdBox})
        ' The expected value is the bitwise Or of the two flags already set and the one the click
        ' adds.
        Assert.Equal(MixedBasicOps.MixedBasicOpsEnumerations.Addition Or MixedBasicOps.MixedBasicOpsEnumerations.Subtraction Or MixedBasicOps.MixedBasicOpsEnumerations.Multiplication, DirectCast(ActiveElement(document), MixedBasicOps).Operation)
    End Sub

    <Fact>
    Public Sub UpDownStepsANumericRowByOne()
        Dim document = NewDocumentWith("Plot Lines")
        ' Reading the count first keeps the test independent of the activity's default number of
        ' points.
        Dim before = DirectCast(ActiveElement(document), Coordinates.PlotLines).NumberOfPoints
        Dim upDown = Editor(document, "Number of Points")
        ' Stepped is the handler the up button reaches. The row's value must change through the
        ' editor, not through the data object.
        upDown.GetType().GetMethod("Stepped", Hidden).Invoke(upDown, {PropertyUpDownEventArgs.UpDownButtons.Up})
        Assert.Equal(before + 1, DirectCast(ActiveElement(document), Coordinates.PlotLines).NumberOfPoints)
    End Sub

    <Fact>
    Public Sub NothingHoldsADropDownOnceItsEditHasClosedIt()
        Dim document = NewDocumentWith("Mean Median Mode Range")
        Dim numbers = Editor(document, "Numbers")
        ' Mono's message loop sends the next mouse or key input to the drop-down it holds here.
        Dim held = GetType(Application).GetProperty("KeyboardCapture", BindingFlags.Static Or BindingFlags.NonPublic)
        ' This timer polls every 200 ms while RunEditor below is blocked in the drop-down's loop.
        Using timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick, Sub()
                                       Dim dropDown = TryCast(held.GetValue(Nothing), ToolStripDropDown)
                                       ' Until a drop-down is both held and visible, the tick does
                                       ' nothing and waits for the next one.
                                       If dropDown Is Nothing OrElse Not dropDown.Visible Then Return
                                       ' Stopping first means OK is clicked only once, even if the
                                       ' drop-down stays up through another tick.
                                       timer.Stop()
                                       ' The drop-down's first item hosts the editor control. Its
                                       ' OK button is found by text with the "&" mnemonic marker
                                       ' removed.
                                       Dim ok = AllControls(DirectCast(dropDown.Items(0), ToolStripControlHost).Control).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "OK")
                                       ok.PerformClick()
                                   End Sub
            timer.Start()
            ' RunEditor gets the same arguments a click handler would receive, and returns only
            ' after the drop-down has closed.
            numbers.GetType().GetMethod("RunEditor", Hidden).Invoke(numbers, {Nothing, EventArgs.Empty})
        End Using
        ' Once the editor's OK has closed the drop-down, nothing may still hold keyboard capture.
        ' Otherwise the next input would go to a closed drop-down.
        Assert.Null(held.GetValue(Nothing))
    End Sub

End Class
