Imports System.Reflection
Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Numeration

''' <summary>
''' Reads private fields of each exercise by name through reflection, so renaming `m_labels`,
''' `m_expandedLines1` or `m_expandedLines2` makes `GetField` return Nothing and the test fail with
''' a null reference.
''' </summary>
Public Class LowestCommonMultipleLayoutTests

    ''' <summary>
    ''' With numbers 10 to 12 the first list of multiples wraps; on the key at 150% it stays above
    ''' the second number's row, and each list's answer lines lie under its own rows.
    ''' </summary>
    <Fact>
    Public Sub FirstListStaysAboveTheSecondNumberAt150Percent()
        Dim activity = NewSet(Of LowestCommonMultiple)("Lowest Common Multiple")
        activity.RangeLow = 10
        activity.RangeHigh = 12
        ' The range is set before `GenerateSet`, so every exercise is built from the numbers 10 to
        ' 12.
        Workspace.ActiveDocument.GenerateSet()
        Const flags = BindingFlags.NonPublic Or BindingFlags.Instance
        For Each exercise As LowestCommonMultipleExercise In activity.Items
            Dim labels = DirectCast(GetType(LowestCommonMultipleExercise).GetField("m_labels", flags).GetValue(exercise), XLabelCollection)
            Dim lines1 = DirectCast(GetType(LowestCommonMultipleExercise).GetField("m_expandedLines1", flags).GetValue(exercise), XLineCollection)
            Dim lines2 = DirectCast(GetType(LowestCommonMultipleExercise).GetField("m_expandedLines2", flags).GetValue(exercise), XLineCollection)
            ' The "solution" label's height is the height of one row; the answer lines below are
            ' placed in multiples of it.
            Dim rowHeight As Integer = labels("solution").Height
            ' The last answer line of the first list lies one row per line of that list below its
            ' label's top: with top 100, row height 20 and two wrapped lines, its `Y1` is 140.
            Assert.Equal(labels("multiples1").Top + rowHeight * lines1.Count, lines1(lines1.Count - 1).Y1)
            Assert.Equal(labels("multiples2").Top + rowHeight, lines2(0).Y1)

            ' The 1600 by 1600 page leaves room for the label drawn at 1.5 times its size.
            Using page As New Bitmap(1600, 1600), g As Graphics = Graphics.FromImage(page),
                  format As New StringFormat(StringFormat.GenericTypographic)
                format.FormatFlags = format.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces
                g.Clear(Color.White)
                ' Only the first list is drawn, at the origin, so any dark pixel found later can
                ' only come from it.
                labels("multiples1").Draw(g, 0, 0, 1.5F, format, True, False)
                ' Scanning starts at the second number's top scaled by 1.5, so a top of 60 starts
                ' at y 90. A green value above 200 counts as blank, and every other column is
                ' checked.
                For y As Integer = CInt(labels("value2").Top * 1.5F) To page.Height - 1
                    For x As Integer = 0 To page.Width - 1 Step 2
                        Assert.True(page.GetPixel(x, y).G > 200, labels("multiples1").Text & " runs into the row of " & labels("value2").Text)
                    Next
                Next
            End Using
        Next
    End Sub

End Class
