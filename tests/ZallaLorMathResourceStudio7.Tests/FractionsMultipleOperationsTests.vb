Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.DocData

''' <summary>
''' Fractions: Multiple Operations as the main window adds it, saves it and opens it again.
''' </summary>
Public Class FractionsMultipleOperationsTests

    <Fact>
    Public Sub EachFractionReopensWithItsOwnSettings()
        Dim activity = NewSet(Of Fractions.MultipleOperations)("Fractions: Multiple Operations")
        ' Each fraction gets its own denominator list, so the asserts fail if saving or reopening
        ' writes one fraction's settings over the other's or swaps them.
        activity.FractionProperties1.Denominators = "2|7"
        activity.FractionProperties2.Denominators = "3|5"
        Dim reopened = Reopen(Of Fractions.MultipleOperations)()
        Assert.Equal("2|7", reopened.FractionProperties1.Denominators)
        Assert.Equal("3|5", reopened.FractionProperties2.Denominators)
    End Sub

    ''' <summary>
    ''' Fractions: the file saved by Edit Patterns (first pattern unticked). Advanced Number
    ''' Operations > Multiple Operations: a one-pattern file laid out as its editor writes it.
    ''' </summary>
    <Fact>
    Public Sub APatternsFileIsNotAddedToThePatternsSavedInTheWorksheet()
        Dim activity = NewSet(Of Fractions.MultipleOperations)("Fractions: Multiple Operations")
        ' The GUID-based name keeps runs from sharing a file, and the Finally block deletes it
        ' even when an assertion fails.
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xml")
        Try
            ' The editor works on the activity's own Patterns collection, and setting
            ' PatternsFilePath sends its Save to the temporary file.
            Using editor As New Fractions.PatternsEditor(activity.Patterns, String.Empty) With {.PatternsFilePath = path}
                editor.Show()
                ' Unticking the first row's Active cell makes the file written by Save differ from
                ' the patterns the activity already holds.
                CType(editor.SuperGridControl1.PrimaryGrid.Rows(0), DevComponents.DotNetBar.SuperGrid.GridRow).Cells("GridColumnActive").Value = False
                editor.RadButtonElementSave.PerformClick()
                editor.Close()
            End Using
            ' The count is taken after the editor has closed and before the file path is set, so
            ' the assertion checks that the file's patterns are not added on top of those already
            ' saved in the worksheet.
            Dim count = activity.Patterns.Count
            activity.PatternsFilePath = path
            Assert.Equal(count, Reopen(Of Fractions.MultipleOperations)().Patterns.Count)

            ' This writes, by hand, a file with one active pattern "n + n", nested as
            ' PatternCollection, Patterns, pattern; the three WriteEndElement calls close them
            ' innermost first.
            Using writer As New Xml.XmlTextWriter(path, Text.Encoding.Unicode)
                writer.WriteStartElement("PatternCollection", "http://www.zallalor.com")
                XmlUtilities.WriteApplicationInfo(writer, "MultipleOperationsPatterns")
                writer.WriteStartElement("Patterns", "http://www.zallalor.com")
                writer.WriteStartElement("pattern")
                writer.WriteAttributeString("active", "True")
                writer.WriteAttributeString("value", "n + n")
                writer.WriteEndElement()
                writer.WriteEndElement()
                writer.WriteEndElement()
            End Using
            ' A new Advanced Number Operations activity points at this one-pattern file, and it
            ' must reopen with exactly one pattern.
            NewSet(Of AdvancedOps.MultipleOperations)("Multiple Operations").PatternsFilePath = path
            Assert.Equal(1, Reopen(Of AdvancedOps.MultipleOperations)().Patterns.Count)
        Finally
            IO.File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub ThePatternF1NF2MultipliesAllThree()
        ' The order fraction, integer, fraction is the F1 N F2 pattern, and GetParseValue must
        ' join all three with "*" to give "0.5*3*0.5".
        Dim components As New MyCollections.TCollection(Of Fractions.ParseComponent)
        components.Add(New Fractions.ParseComponent(Fractions.MultipleOpsComponentTypeEnumeration.Fraction, "0.5"))
        components.Add(New Fractions.ParseComponent(Fractions.MultipleOpsComponentTypeEnumeration.NumberInteger, "3"))
        components.Add(New Fractions.ParseComponent(Fractions.MultipleOpsComponentTypeEnumeration.Fraction, "0.5"))
        Assert.Equal("0.5*3*0.5", Fractions.MultipleOperationsUtilities.GetParseValue(components))
    End Sub

End Class
