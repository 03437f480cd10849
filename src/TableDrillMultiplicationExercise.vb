Imports System.Globalization
Imports System.Xml
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.MySystem

''' <summary>One multiplication table: the sign in the corner, the numbers on the top row and first column.</summary>
Public Class TableDrillMultiplicationExercise
    Inherits TableExercise

    ''' <summary>
    ''' The values table is stored as given, not copied, so the caller and this exercise share it.
    ''' </summary>
    Public Sub New(ByVal valuesTable As ValuesTable)
        MyBase.New()
        Name = "TableDrillMultiplication"
        MyValuesTable = valuesTable
    End Sub

    ''' <summary>
    ''' Filling in the products is left to MultiplyValues on the shared values table.
    ''' </summary>
    Public Overrides Sub CalculateSolution()
        MyValuesTable.MultiplyValues()
    End Sub

    Public Overrides Sub CreateStructure()
        MyFlexTable.Build(MyValuesTable.Columns, MyValuesTable.Rows)
    End Sub

    ''' <summary>
    ''' Cell 0 is the corner and gets the sign; every later cell shows its value with group
    ''' separators, e.g. 1234 as 1,234 under en-US. The loop assumes the flex table has at least as
    ''' many cells as the values table.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cellSize As Integer)
        MyFlexTable.Cells(0).Text = My.Resources.SymbolMultiplication
        For index As Integer = 1 To MyValuesTable.Cells.Count - 1
            MyFlexTable.Cells(index).Text = MyValuesTable.Cells(index).Value.ToString("###,##0", CultureInfo.CurrentCulture)
        Next
        MyFlexTable.Refresh(font, color, keyColor, cellSize, String.Empty)
    End Sub

    ''' <summary>
    ''' A Nothing writer writes nothing and is returned as is; otherwise the values come before the
    ''' hints inside one Exercise element.
    ''' </summary>
    Public Overrides Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("Exercise")
            writer = MyValuesTable.WriteDataToXml(writer)
            writer = MyHintsCollection.WriteDataToXml(writer)
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Returning False tells the caller nothing was changed.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Utilities.ShowNoEditorMessage()
        Return False
    End Function

    ''' <summary>
    ''' MyValuesTable is not cloned, so the copy keeps the same values table as the original.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim copy As TableDrillMultiplicationExercise = CType(MemberwiseClone(), TableDrillMultiplicationExercise)
        copy.MyFlexTable = CType(MyFlexTable.Clone, FlexTable)
        copy.MyHintsCollection = CType(MyHintsCollection.Clone, Hints)
        copy.ExerciseNumber = CType(ExerciseNumber.Clone, XLabel)
        Return copy
    End Function
End Class
