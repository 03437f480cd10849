Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Measurement

''' <summary>
''' Measurement and time conversion activities added to a document as the main window adds them.
''' </summary>
Public Class MeasurementActivitiesTests

    ''' <summary>
    ''' Creates a new document on the default `FormWorkspace` form, adds the named activity the way
    ''' the main window does, then generates it. The added set is the element that `ActiveSet` reads
    ''' back.
    ''' </summary>
    Private Shared Function AddSet(listName As String) As UDocumentView
        Dim workspace As FormWorkspace = ZallaLor.MathResourceStudio7.My.MyProject.Forms.FormWorkspace
        workspace.NewDocument()
        Dim document As UDocumentView = workspace.ActiveDocument
        document.AddExerciseSetElement(listName, True, True)
        document.GenerateSet()
        Return document
    End Function

    ''' <summary>
    ''' Casts the active element to `T`. A list name that yields another set type throws
    ''' `InvalidCastException`.
    ''' </summary>
    Private Shared Function ActiveSet(Of T As ExerciseSet)(document As UDocumentView) As T
        Return DirectCast(document.AcquireActiveDataSection().AcquireActiveDataElement(), T)
    End Function

    <Fact>
    Public Sub TemperatureAnswersFollowTheConversionFormula()
        Dim temperatureSet = ActiveSet(Of TemperatureConversion)(AddSet("Temperature Conversion"))
        ' Mixed tasks are chosen and the set is generated again, so both directions of conversion
        ' appear.
        temperatureSet.Task = TemperatureConversionTaskEnumeration.Mixed
        temperatureSet.ExerciseSetGenerate()
        Assert.Equal(temperatureSet.NumberOfExercises, temperatureSet.Items.Count)
        For Each valueSet As TemperatureConversionValueSet In temperatureSet.ValueSets
            ' Task 0 converts Fahrenheit to Celsius: 212 gives (212 − 32) × 5 / 9 = 100. Any other
            ' task goes the other way: 100 gives 100 × 9 / 5 + 32 = 212. The Decimal result must
            ' match `ConvertedValue` exactly.
            Dim expected As Decimal = If(valueSet.Task = 0, (valueSet.ConversionValue - 32) * 5 / 9, valueSet.ConversionValue * 9 / 5 + 32)
            Assert.Equal(expected, valueSet.ConvertedValue)
            ' The question ends with the unit it converts from: "F" when the task is 0, "C"
            ' otherwise.
            Assert.EndsWith(If(valueSet.Task = 0, "F", "C"), valueSet.FormattedQuestion)
        Next
        ' The first exercise's solution text must be one of the answer bank's entries.
        Assert.Contains(DirectCast(temperatureSet.ValueSets(0), TemperatureConversionValueSet).FormattedSolution, temperatureSet.AnswerBank.Answers)
    End Sub

    <Fact>
    Public Sub TimeConversionsWithoutRemaindersGiveWholeUnits()
        Dim timeSet = ActiveSet(Of TimeConversions)(AddSet("Time Conversions"))
        ' With no remainders, every converted value must be a whole multiple or whole fraction of
        ' the original.
        timeSet.Remainders = TimeConversionRemaindersEnumeration.NoRemainders
        timeSet.ExerciseSetGenerate()
        For Each valueSet As TimeConversionValueSet In timeSet.ValueSets
            ' The default pairs are seconds, minutes and hours, all 60 apart.
            Assert.True(valueSet.ConvertedValue = valueSet.OriginalValue * 60 OrElse valueSet.ConvertedValue * 60 = valueSet.OriginalValue, valueSet.UnitPairName)
            ' The solution is the converted value in current-culture format, a space, then the
            ' abbreviation, such as "2 min".
            Assert.Equal(MyMath.Utilities.NumberToCurrentCultureFormat(valueSet.ConvertedValue) & " " & valueSet.ConvertedAbbreviation, valueSet.FormattedSolution)
        Next
    End Sub

    <Fact>
    Public Sub MetricConversionSavedAndOpenedKeepsItsExercises()
        ' `AddSet` has already generated the set, so the saved file holds real exercises.
        Dim document = AddSet("Metric Conversion")
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".mrd")
        document.FilePath = path
        Try
            Assert.True(document.Save())
            ' The file is opened into a new view that is not added to the workspace.
            ' `OpeningSavedDocument` is set before `Open`, and `SetupAfterOpenFromFile` runs after
            ' it.
            Dim opened As New UDocumentView With {.FileName = "Opened", .FilePath = path, .OpeningSavedDocument = True}
            Assert.True(opened.Open(path, False))
            opened.SetupAfterOpenFromFile()
            ' Each exercise becomes one "question=solution" string, so order, questions and
            ' answers are all compared.
            Dim before = ActiveSet(Of MetricConversion.MetricConversion)(document).ValueSets.Select(Function(v) CStr(v.FormattedQuestion & "=" & v.FormattedSolution)).ToList()
            Dim after = ActiveSet(Of MetricConversion.MetricConversion)(opened).ValueSets.Select(Function(v) CStr(v.FormattedQuestion & "=" & v.FormattedSolution)).ToList()
            Assert.Equal(before, after)
            ' "=0 " only matches a solution whose whole number is 0 followed by the unit, such as
            ' "0 m". A solution like "0.5 m" does not match.
            Assert.DoesNotContain(before, Function(s) s.Contains("=0 "))
        Finally
            IO.File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub MetricMeasuresMoveTheDecimalPointOnePlacePerLevel()
        Dim metricSet = ActiveSet(Of MetricMeasure)(AddSet("Metric Weights and Measures"))
        Assert.Equal(metricSet.NumberOfExercises, metricSet.Items.Count)
        For Each valueSet As MetricMeasureValueSet In metricSet.ValueSets
            ' Each level between the two units is a factor of ten, whichever units are ticked.
            Dim expected As Decimal = valueSet.OriginalUnit.Value * CDec(Math.Pow(10, valueSet.OriginalUnit.Level - valueSet.ConvertedUnit.Level))
            Assert.Equal(expected, valueSet.ConvertedUnit.Value)
            ' Each exercise converts between two different units.
            Assert.NotEqual(valueSet.OriginalUnit.Abbreviation, valueSet.ConvertedUnit.Abbreviation)
        Next
    End Sub

    <Fact>
    Public Sub USWeightsWithoutRemaindersKeepTheOunces()
        Dim usSet = ActiveSet(Of USMeasure)(AddSet("US Weights and Measures"))
        usSet.Remainders = USMeasureRemaindersEnumeration.NoRemainders
        usSet.ExerciseSetGenerate()
        ' Each abbreviation maps to its size in ounces: 16 per pound and 32000 per ton, so 3 lb
        ' equals 48 oz.
        Dim ounces As New Dictionary(Of String, Decimal) From {{"oz", 1D}, {"lb", 16D}, {"t", 32000D}}
        For Each valueSet As USMeasureValueSet In usSet.ValueSets
            ' Only solutions whose text ends with a space and the converted unit's abbreviation
            ' are checked. Both sides are then turned into ounces and compared.
            If valueSet.FormattedSolution.EndsWith(" " & valueSet.ConvertedUnit.Abbreviation) Then
                Assert.Equal(valueSet.OriginalUnit.Value * ounces(valueSet.OriginalUnit.Abbreviation), valueSet.ConvertedUnit.Value * ounces(valueSet.ConvertedUnit.Abbreviation))
            End If
        Next
    End Sub

    <Fact>
    Public Sub USMeasureSavedAndOpenedKeepsItsExercises()
        Dim document = AddSet("US Weights and Measures")
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".mrd")
        document.FilePath = path
        Try
            Assert.True(document.Save())
            ' The file is opened the same way as in the metric test above, into a view outside the
            ' workspace.
            Dim opened As New UDocumentView With {.FileName = "Opened", .FilePath = path, .OpeningSavedDocument = True}
            Assert.True(opened.Open(path, False))
            opened.SetupAfterOpenFromFile()
            Dim before = ActiveSet(Of USMeasure)(document).ValueSets.Select(Function(v) CStr(v.FormattedQuestion & "=" & v.FormattedSolution)).ToList()
            Dim after = ActiveSet(Of USMeasure)(opened).ValueSets.Select(Function(v) CStr(v.FormattedQuestion & "=" & v.FormattedSolution)).ToList()
            Assert.Equal(before, after)
        Finally
            IO.File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub ThermometerTemperaturesLieOnTheScaleMarks()
        Dim thermometerSet = ActiveSet(Of ReadingThermometers)(AddSet("Reading Thermometers"))
        ' The mixed scale is chosen and the set is regenerated, so both scales are checked.
        thermometerSet.Scale = ReadingThermometersScaleEnumeration.Mixed
        thermometerSet.ExerciseSetGenerate()
        Assert.Equal(thermometerSet.NumberOfExercises, thermometerSet.Items.Count)
        For Each valueSet As ReadingThermometersValueSet In thermometerSet.ValueSets
            ' Each temperature lies strictly inside the scale, never on its lowest or highest
            ' mark.
            Assert.InRange(valueSet.Value, valueSet.ScaleLow + 1, valueSet.ScaleHigh - 1)
            ' Each temperature lies on a step mark: with a low of −10 and a step of 2, a value of
            ' 4 gives (4 + 10) Mod 2 = 0.
            Assert.Equal(0, (valueSet.Value - valueSet.ScaleLow) Mod valueSet.ScaleStep)
        Next
        Using picture As New Drawing.Bitmap(400, 400), graphics As Drawing.Graphics = Drawing.Graphics.FromImage(picture)
            ' Drawing the first thermometer must not throw; no pixels are checked.
            thermometerSet.Items(0).Draw(graphics, 0, 0, 1.0F, Drawing.StringFormat.GenericDefault, True, False)
        End Using
    End Sub

    <Fact>
    Public Sub APastedMetricMeasuresSetKeepsItsOwnUnits()
        Dim document = AddSet("Metric Weights and Measures")
        Dim original = ActiveSet(Of MetricMeasure)(document)
        ' The copy is pasted after the original, and the pasted set becomes the active element.
        document.PasteObject(document.CopyActiveObject(), Enumerations.PastePositionEnumeration.PasteAfter)
        Dim pasted = ActiveSet(Of MetricMeasure)(document)
        Assert.NotSame(original, pasted)
        ' One unit's ticked state and one unit's abbreviation are read from the original before
        ' the copy is changed.
        Dim ticked = original.Measures(0).Units(2).Checked, litre = original.Measures(2).Units(3).Abbreviation
        pasted.Measures(0).Units(2).Checked = Not ticked
        pasted.LiterFormat = If(litre = "L", Enumerations.MetricLiterFormatEnumeration.Lowercase, Enumerations.MetricLiterFormatEnumeration.Uppercase)
        pasted.ExerciseSetGenerate()
        ' The original still holds its own values after the copy's units are changed and it is
        ' regenerated, so the two sets do not share their `Measures` or units.
        Assert.Equal(ticked, original.Measures(0).Units(2).Checked)
        Assert.Equal(litre, original.Measures(2).Units(3).Abbreviation)
    End Sub

End Class
