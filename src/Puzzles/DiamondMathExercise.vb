Option Explicit On

Imports System.Drawing.Graphics
Imports System.Xml
Imports ZallaLor.MathResourceStudio7.UI
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.Components

Namespace Puzzles
Public Class DiamondMathExercise
    Inherits Items.Exercise
    Private m_table As New DiamondMathTable
    Private _valueSet As New DiamondMathValueSet

#Region "Construct/Init/Reset"

    Public Sub New(valueSet As DiamondMathValueSet)
        _valueSet = valueSet
    End Sub

    ''' <summary>Creates the puzzle structure (one-time function unless reset).</summary>
    Public Overrides Sub CreateStructure()
        ' Create the structure
        m_table.ApplyValues(_valueSet)
    End Sub

    Public Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color, diamondSize As Integer)
        m_table.Refresh(font, color, keyColor, diamondSize, _valueSet)
    End Sub

#End Region

#Region "Structure Location"
    ''' <summary>Determines the overall dimensions of the problem (structure plus lead-ins, number, etc.).</summary>
    ''' <remarks>Primary primitive is required.</remarks>
    Public Overrides Sub CalculateDimensions()
        ' --- One Minor Shortcut
        ' We could improve the packing of exercises on the sheet
        ' if we counted the first line of the table as being the 
        ' setup line IF that first line is all blanks AND the 
        ' student is going to work outside of the table anyway.
        ' But most of the time we just ignore that optimization, 
        ' and the common and simple assumption is all the full
        ' height of the table is used.
        InnerHeight = m_table.Height

        ' --- Simple width
        InnerWidth = m_table.Width
        ' The outer width adds the numbering area, matching the table's left shift in
        ' SetLocationLeft.
        OuterWidth = m_table.Width + ExerciseNumberingAreaWidth
    End Sub

    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        ' The table starts after the numbering area, so the exercise number sits to its left.
        m_table.SetLocationLeft(left + ExerciseNumberingAreaWidth)
    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)
        ' The base call must come first because the table's top is read back from Me.Top.
        MyBase.SetLocationTop(top)

        ' Set the top after knowing the number vertical center
        m_table.SetLocationTop(Me.Top)
    End Sub
#End Region

#Region "Inherited Edit Methods"
    ''' <summary>Displays the editor and returns true if the ValueSet changed.</summary>
    Public Overrides Function Edit() As Boolean
        Utilities.ShowNoEditorMessage()
        ' There is no editor, so the value set never changes here.
        Return False
    End Function

    Public Overrides Function AcquireStringSolution() As String
        ' --- String solutions are actually not-available for puzzles
        ' There is not "string answer" as in a Handwriting (Written) exercise
        Return String.Empty
    End Function

    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        m_table.ApplyKeyColorChange(keyColor)
    End Sub

    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        ' Shift the table by the same amount as the base so the number and table stay aligned.
        m_table.AdjustLocationLeft(leftAdjustment)
    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        m_table.AdjustLocationTop(topAdjustment)
    End Sub
#End Region


#Region "Cloning Methods"
    Public Overrides Function Clone() As Object
        ' Clone my object, paying special attention
        ' to member objects that must also clone
        Dim cloned As DiamondMathExercise
        ' MemberwiseClone copies references only, so the value set, table and number label are
        ' cloned below to keep the copy from sharing them with this exercise.
        cloned = CType(MyBase.MemberwiseClone(), DiamondMathExercise) ' shallow copy
        cloned._valueSet = CType(_valueSet.Clone(), DiamondMathValueSet)
        cloned.m_table = CType(m_table.Clone(), DiamondMathTable)
        cloned.ExerciseNumber = CType(Me.ExerciseNumber.Clone(), XLabel)
        Clone = cloned
    End Function

#End Region

#Region "Drawing Methods"
    ''' <summary>Returns solution block image and provides bitmap size information.</summary>
    Public Overrides Function AcquireImageSolutionSize() As CumulativeAnswerBlockSizingInfo
        ' This moves the table to the origin and leaves it there, so the sheet location must be
        ' set again before the table is drawn on the page.
        m_table.SetLocationLeft(0)      ' offset zero to get the "origin point"
        m_table.SetLocationTop(0)      ' offset zero to get the "origin point"
        Dim tableWidth As Integer
        tableWidth = m_table.Width + 6
        Dim tableHeight As Integer
        tableHeight = m_table.Height + 2

        Dim returnInfo As New CumulativeAnswerBlockSizingInfo(tableWidth, tableHeight, True, 0, False)
        Return returnInfo
    End Function

    ''' <summary>Draws the answer block on the image bitpap provided by the CumulativeAnswerBlockSizingInfo class..</summary>
    Public Overrides Sub AcquireImageSolution(myGraphics As Graphics)
        Using myStringFormat As New StringFormat()
            ' This draws at zero offset and zoom 1 with the key shown, so it relies on
            ' AcquireImageSolutionSize having put the table at the origin first.
            m_table.Draw(myGraphics, 0, 0, 1, myStringFormat, True, False)
        End Using
    End Sub

    ''' <summary>Draws the puzzle, solved or not, to the display.</summary>
    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        ' Both get the same offsets because each carries its own location on the sheet.
        m_table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
    End Sub
#End Region

#Region "IWritable Implementation" ' ---------------------------------------------------

    Public Overrides Function WriteXml(writer As XmlWriter) As XmlWriter
        Return Nothing
    End Function

#End Region

End Class
End Namespace
