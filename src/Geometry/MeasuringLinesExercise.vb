' One exercise: a horizontal line whose length comes from its value set, with the measured answer
' shown above it as a fraction label that is drawn only in the key. Layout runs through
' CalculateDimensions for size, then SetLocationLeft and SetLocationTop for position, and the
' Adjust methods shift the placed parts. Edit opens the length dialog and, on confirmation,
' recalculates the solution and refreshes the label.
Option Strict On

Imports System.Drawing
Imports System.Xml
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Items

Namespace Geometry
Public Class MeasuringLinesExercise
    Inherits Exercise

#Region "Components"
    Private Line As New XLine
    Private CurrentValueSet As New MeasuringLinesValueSet
    Private SolutionDisplay As New XFractionLabel
#End Region

#Region "Methods"

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal valueSet As MeasuringLinesValueSet)
        MyBase.New()
        Me.CurrentValueSet = valueSet

        Me.UpdateFraction()

    End Sub

    ''' <summary>
    ''' Copies numerator, denominator and whole number into the label; it must run again whenever
    ''' the solution changes, as in Edit.
    ''' </summary>
    Private Sub UpdateFraction()
        SolutionDisplay.SetValues(CurrentValueSet.Solution.Numerator, CurrentValueSet.Solution.Denominator, CurrentValueSet.Solution.CardinalNumber)
    End Sub

    Public Overrides Sub CreateStructure()

    End Sub

    Public Overloads Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color)
        ' Both color arguments are keyColor, so the answer always uses the key color, while color
        ' applies only to the line.
        SolutionDisplay.Update(font, reducedFont, keyColor, keyColor)
        SolutionDisplay.Unit.Text = CurrentValueSet.Unit
        Line.Color = color

    End Sub

    Public Overrides Sub CalculateDimensions()
        SolutionDisplay.CalculateDimensions()

        CalculateInnerWidth()
        CalculateInnerHeight()
    End Sub

    ''' <summary>
    ''' Width is the line length in drawing units plus the numbering area: a length of 400 with a
    ''' 30-unit numbering area gives an inner width of 400 and an outer width of 430.
    ''' </summary>
    Private Sub CalculateInnerWidth()
        Dim Temp As Integer

        Temp += CurrentValueSet.LineLength

        InnerWidth = Temp
        OuterWidth = Temp + ExerciseNumberingAreaWidth

    End Sub

    Private Sub CalculateInnerHeight()
        ' Height stacks the label height on the thickness of the line.
        InnerHeight = SolutionDisplay.Height + Line.Width
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        ' Label and line both start just right of the numbering area, and the line extends
        ' LineLength units from there.
        Dim MyLocationLeft As Integer = left + Me.ExerciseNumberingAreaWidth

        SolutionDisplay.SetHorizontalLeft(MyLocationLeft)
        Line.X1 = MyLocationLeft
        Line.X2 = Line.X1 + CurrentValueSet.LineLength
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        SolutionDisplay.SetLocationTop(top)

        ' The line sits directly under the label's bottom edge; Y2 = Y1 keeps it horizontal.
        Line.Y1 = SolutionDisplay.Top + SolutionDisplay.Height
        Line.Y2 = Line.Y1

    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        SolutionDisplay.SetColor(keyColor)
    End Sub

    Public Overrides Function Edit() As Boolean
        ' The dialog opens prefilled with the raw length; only OK with non-empty text changes the
        ' value set, and the form's OK validation makes the CInt conversion succeed.
        Using Editor As New MeasuringLinesEditor
        Editor.GroupBox1.Text = Me.ExerciseNumber.Text
        Editor.TextBox1.Text = CStr(Me.CurrentValueSet.RawLineLength)

        Select Case Editor.ShowDialog()
            Case DialogResult.OK
                If Editor.TextBox1.Text <> String.Empty Then
                    Me.CurrentValueSet.RawLineLength = CInt(Editor.TextBox1.Text)
                    Me.CurrentValueSet.CalculateSolution()
                    Me.UpdateFraction()
                    Return True
                End If
            Case Else : Return False
        End Select

        Return False
        End Using

    End Function

    Public Overrides Function AcquireStringSolution() As String
        Return Me.CurrentValueSet.Solution.ToString()
    End Function

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        SolutionDisplay.AdjustLocationLeft(leftAdjustment)

        Line.X1 += leftAdjustment
        Line.X2 += leftAdjustment

    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        SolutionDisplay.AdjustLocationTop(topAdjustment)

        Line.Y1 += topAdjustment
        Line.Y2 += topAdjustment

    End Sub

    Public Overrides Function Clone() As Object
        ' Label, value set, line and number are each cloned so moving or editing the copy leaves
        ' the original untouched.
        Dim MyExercise As MeasuringLinesExercise = CType(MemberwiseClone(), MeasuringLinesExercise)
        MyExercise.SolutionDisplay = CType(SolutionDisplay.Clone(), XFractionLabel)
        MyExercise.CurrentValueSet = CType(CurrentValueSet.Clone(), MeasuringLinesValueSet)
        MyExercise.Line = CType(Line.Clone(), XLine)
        MyExercise.ExerciseNumber = CType(ExerciseNumber.Clone(), XLabel)

        Return MyExercise
    End Function

    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        ' The exercise number and line are always drawn; the answer only when the key is drawn.
        If drawKey Then
            SolutionDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        End If

        Line.Draw(graphics, offsetLeft, offsetTop, zoom)
    End Sub

    Public Overrides Function WriteXml(writer As XmlWriter) As XmlWriter
        Return Nothing
    End Function


#End Region

End Class
End Namespace
