' Exercises shown as a FlexTable. The base Exercise holds the exercise's own position, and the
' table is placed to the right of the numbering area. Sizing, moving, key colour and drawing are
' passed on to MyFlexTable. There is no answer label, answer line or string solution here. For an
' image solution, AcquireImageSolutionSize must run first: it moves the table to the origin, and
' AcquireImageSolution then draws it there.
Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio7.MySystem
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.Properties.Common
Imports System.Xml

Public MustInherit Class TableExercise : Inherits Exercise

    Public Property MyValuesTable As New ValuesTable

    Public Property MyFlexTable As New FlexTable

    ''' <summary>
    ''' Set only through ApplyHints.
    ''' </summary>
    Public Property MyHintsCollection As Hints

    Public MustOverride Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cellSize As Integer)

    Protected Sub New()

    End Sub

    ''' <summary>
    ''' Table exercises have no answer label, so they add no width for one.
    ''' </summary>
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return 0
    End Function

    ''' <summary>
    ''' SetAnswerLineOptions method accepts an AnswerLineOptions object as input
    ''' and updates MyAnswerLine's Visible, Color, DashSTyle, and Width properties.
    ''' </summary>
    ''' <param name="answerLineOptions">An AnswerLineOptions object containing Answer Line formatting details to be applied.</param>
    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As AnswerLineProperties)
    End Sub


    Public Overrides Sub CalculateSolution()

    End Sub

    ''' <summary>
    ''' Inner size is the table alone; the outer width adds the numbering area, so a table 200 wide
    ''' with a 30-wide numbering area gives an OuterWidth of 230.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        InnerHeight = MyFlexTable.Height
        InnerWidth = MyFlexTable.Width
        OuterWidth = MyFlexTable.Width + ExerciseNumberingAreaWidth
    End Sub

    Public Sub ApplyHints(ByVal hintsCollection As Hints)
        MyHintsCollection = hintsCollection
        ' Exercises named "CountingTable" take the counting-specific hint routine; all others use
        ' the general one.
        If Name = "CountingTable" Then
            MyFlexTable.ApplyCountingHints(hintsCollection)
        Else
            MyFlexTable.ApplyHints(hintsCollection)
        End If
    End Sub

    Public Overloads Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        MyFlexTable.RefreshKeyColor(keyColor)
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        ' Shifted by the numbering area width so the exercise number sits to the left of the
        ' table.
        MyFlexTable.SetLocationLeft(left + ExerciseNumberingAreaWidth)
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        ' Reads Me.Top after the base call so the table lines up with the top the base class just
        ' set.
        MyFlexTable.SetLocationTop(Me.Top)
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        MyFlexTable.AdjustLocationLeft(leftAdjustment)
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        MyFlexTable.AdjustLocationTop(topAdjustment)
    End Sub

    Public Overrides Function AcquireImageSolutionSize() As CumulativeAnswerBlockSizingInfo
        ' Overwrites the table's page location with the origin so the image's coordinates start at
        ' zero; a table 100 by 40 gives a block 102 by 42.
        MyFlexTable.SetLocationLeftNoSpacing(0)
        MyFlexTable.SetLocationTop(0)
        Dim width As Integer = MyFlexTable.Width + 2
        Dim height As Integer = MyFlexTable.Height + 2
        Dim imageBlockInfo As New CumulativeAnswerBlockSizingInfo(width, height, True, 0, False)
        Return imageBlockInfo
    End Function

    Public Overrides Sub AcquireImageSolution(ByVal myGraphics As Graphics)
        Using myStringFormat As New StringFormat()
            ' any value for drawKey will work here as we are drawing the base table
            MyFlexTable.Draw(myGraphics, 0, 0, 1, myStringFormat, True, False)
        End Using
    End Sub

    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        MyFlexTable.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
    End Sub

    Public Overrides Function AcquireStringSolution() As String
        ' Table exercises produce no text solution.
        Return String.Empty
    End Function

End Class
