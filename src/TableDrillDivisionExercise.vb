' Implements a division drill on top of TableExercise, driving a ValuesTable of numbers and a
' FlexTable that displays them. CalculateSolution has the values table do the division.
' CreateStructure sizes the flex table from the values table and puts a division picture in cell
' 0. RefreshStructureFormat then copies each result, with any remainder, into the matching flex
' cell, so it relies on CreateStructure having built cells for the same table. Edit swaps in an
' edited table and recomputes. WriteXml saves the table and hints. Clone deep-copies the display
' parts but shares the values table.
Imports System.Xml
Imports ZallaLor.MathResourceStudio7.MyMath

''' <summary>
''' Implements the division drill exercise.
''' </summary>
Public Class TableDrillDivisionExercise
    Inherits TableExercise

#Region "Constructors"

    ''' <summary>
    ''' Instantiates the class and associates a table containing a collection of related values.
    ''' </summary>
    Public Sub New(ByVal valuesTable As ValuesTable)
        Name = "TableDrillDivision"
        MyValuesTable = valuesTable
    End Sub

#End Region

#Region "Methods"

#Region "Public"

    ''' <summary>
    ''' Override.
    ''' </summary>
    Public Overrides Sub CalculateSolution()
        ' Results and remainders are computed inside ValuesTable, and RefreshStructureFormat reads
        ' them back from its cells.
        MyValuesTable.DivideValues()
    End Sub


    ''' <summary>
    ''' Override.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        MyFlexTable.Build(MyValuesTable.Columns, MyValuesTable.Rows)
        Try
            ' An image format failure is ignored, leaving cell 0 without a picture while the rest
            ' of the structure stays built.
            MyFlexTable.Cells(0).AddPicture(My.Resources.division)
        Catch ex As BadImageFormatException
        End Try
    End Sub

    ''' <summary>
    ''' Override.
    ''' If MyValuesTable(n).Remainder = 0 sets FlexTable(n).Text = MyValuesTable(n).Value,
    ''' otherwise sets FlexTable(n).Text = MyValuesTable(n).Value + vbCrLf + "r" + MyValuesTable(n).Remainder. 
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cellSize As Integer)
        Dim t As String = String.Empty
        ' The loop starts at 1 because cell 0 holds the division picture. For example, value 4
        ' with remainder 3 becomes "4", a line break, then "r3", and value 4 with remainder 0
        ' becomes just "4".
        For n As Integer = 1 To MyValuesTable.Cells.Count - 1
            If MyValuesTable.Cells(n).Remainder = 0 Then
                t = CStr(MyValuesTable.Cells(n).Value)
            Else
                t = CStr(MyValuesTable.Cells(n).Value) & vbCrLf & "r" & CStr(MyValuesTable.Cells(n).Remainder)
            End If
            MyFlexTable.Cells(n).Text = t
        Next

        ' Text is assigned first, then one Refresh applies the font, colors and cell size to the
        ' whole table.
        MyFlexTable.Refresh(font, color, keyColor, cellSize, String.Empty)
    End Sub

    ''' <summary>
    ''' Override.
    ''' </summary>
    Public Overrides Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
        ' If writer is Nothing, nothing is written and Nothing is returned.
        If writer IsNot Nothing Then
            writer.WriteStartElement("Exercise")

            ' Each helper returns the writer it used, and the result is reassigned so later writes
            ' go through it.
            writer = MyValuesTable.WriteDataToXml(writer)
            writer = MyHintsCollection.WriteDataToXml(writer)

            writer.WriteEndElement()
        End If

        Return writer
    End Function

    ''' <summary>
    ''' Override.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using edtr As New TableDrillDivisionEditor(MyValuesTable)
        edtr.GroupBox1.Text = ExerciseNumber.Text
        Dim dr As DialogResult = edtr.ShowDialog()

        If dr = DialogResult.OK Then
            ' A Nothing result leaves the current table unchanged and reports no edit.
            Dim updatedTable As ValuesTable = edtr.UpdateValuesTable()
            If updatedTable Is Nothing Then
                Return False
            End If
            MyValuesTable = updatedTable
            ' The solution is recomputed because the new table has not been divided yet.
            CalculateSolution()
            Return True
        End If

        Return False
        End Using
    End Function

    ''' <summary>
    ''' Creates a copy.
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function Clone() As Object
        ' MemberwiseClone leaves MyValuesTable shared by reference between the copy and the
        ' original, while the next three lines give the copy its own flex table, hints and label.
        Dim copy As TableDrillDivisionExercise = CType(MemberwiseClone(), TableDrillDivisionExercise)
        copy.MyFlexTable = CType(MyFlexTable.Clone(), Components.FlexTable)
        copy.MyHintsCollection = CType(MyHintsCollection.Clone(), MySystem.Hints)
        copy.ExerciseNumber = CType(ExerciseNumber.Clone(), Components.XLabel)
        Return copy
    End Function

#End Region
#End Region

End Class
