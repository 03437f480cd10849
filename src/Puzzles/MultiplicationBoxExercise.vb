' Wraps a single value set as one laid-out exercise on the page. It builds a table from the set's
' values and keeps that table positioned beside the exercise number. It also supplies size,
' drawing and solution images for the answer block. Layout calls pass through to the base class
' first, then move the table by the same amounts, offset by the numbering area width.
Imports ZallaLor.MathResourceStudio7.MyStrings
Imports System.Xml
Imports ZallaLor.MathResourceStudio7.Components
Imports System.Drawing.Drawing2D
Imports System.Drawing.Font
Imports ZallaLor.MathResourceStudio7.Items

Namespace Puzzles


''' <summary>
''' Holder an exercise for the MultiplicationBox exerciseset. An exercise contains one MultiplicationBoxValueSet
''' </summary>
Public Class MultiplicationBoxExercise : Inherits Exercise

#Region "Member Variables"
    ''' <summary>
    ''' The table is rebuilt from the value set by CreateStructure, so it shows nothing meaningful
    ''' before that call.
    ''' </summary>
    Private m_table As New MultiplicationBoxTable
    Private m_valueSet As New MultiplicationBoxValueSet
#End Region

#Region "Constructors"
    Public Sub New(ByVal valueSet As MultiplicationBoxValueSet)
        MyBase.New()
        ' Replaces the default value set with the caller's instance. The exercise shares that
        ' object with the owning set's ValueSets rather than holding a copy.
        m_valueSet = valueSet
    End Sub

#End Region

    Public Overrides Sub CreateStructure()
        ' Reads the value set's ValuesTable, so the table must already be built and filled.
        m_table.Build(m_valueSet.ValuesTable)
    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Drawing.Color, ByVal keyColor As Drawing.Color)
        m_table.Refresh(font, color, keyColor)
    End Sub


    Public Overrides Sub CalculateDimensions()
        Me.InnerHeight = m_table.Height
        Me.InnerWidth = m_table.Width
        ' The outer width adds the numbering area to the table width. A 120-wide table with a
        ' 20-wide numbering area, for example, gives an outer width of 140.
        Me.OuterWidth = m_table.Width + Me.ExerciseNumberingAreaWidth
    End Sub


    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        ' Shifts the table right by the numbering area width so the exercise number and table do
        ' not overlap.
        m_table.SetLocationLeft(left + Me.ExerciseNumberingAreaWidth)
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        m_table.SetLocationTop(Me.Top)
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Drawing.Color)
        m_table.RefreshKeyColor(keyColor)
    End Sub

    Public Overrides Function Edit() As Boolean
        Utilities.ShowNoEditorMessage()
        Return False
    End Function

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        m_table.AdjustLocationLeft(leftAdjustment)
    End Sub


    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        m_table.AdjustLocationTop(topAdjustment)
    End Sub

    Public Overrides Function AcquireImageSolutionSize() As CumulativeAnswerBlockSizingInfo
        ' Moves the table to the origin so the solution image is drawn from 0,0. The table keeps
        ' this position until SetLocationLeft and SetLocationTop run again.
        m_table.SetLocationLeft(0)
        m_table.SetLocationTop(0)
        Dim myCumulativeAnswerBlockSizingInfo As CumulativeAnswerBlockSizingInfo
        ' Adds a 6-unit margin to the width and a 2-unit margin to the height: a 120 by 80 table
        ' yields a 126 by 82 block.
        Dim width As Integer = m_table.Width + 6
        Dim height As Integer = m_table.Height + 2
        myCumulativeAnswerBlockSizingInfo = New CumulativeAnswerBlockSizingInfo(width, height, True, 0, False)
        Return myCumulativeAnswerBlockSizingInfo
    End Function

    Public Overrides Sub AcquireImageSolution(ByVal myGraphics As System.Drawing.Graphics)
        Dim myStringFormat As New System.Drawing.StringFormat
        ' Drawn at zoom 1 with the key turned on, so the answers appear in the solution image.
        m_table.Draw(myGraphics, 0, 0, 1, myStringFormat, True, False)
    End Sub

    Public Overrides Function Clone() As Object
        Dim newExercise As MultiplicationBoxExercise
        newExercise = CType(Me.MemberwiseClone, MultiplicationBoxExercise)
        ' The value set, the table and the number label are each cloned, so the copy shares none
        ' of them with the original.
        newExercise.m_valueSet = CType(Me.m_valueSet.Clone, MultiplicationBoxValueSet)
        newExercise.m_table = CType(Me.m_table.Clone, MultiplicationBoxTable)
        newExercise.ExerciseNumber = CType(Me.ExerciseNumber.Clone, XLabel)
        Return newExercise
    End Function

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        m_table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
    End Sub


    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        Return Nothing
    End Function

End Class
End Namespace
