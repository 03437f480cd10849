' Edits and shows an addition drill table. The editor form lays out one text box per table cell,
' row by row, so control i of the panel stands for cell i of the values table. The first row and
' first column hold the addends and are opened for typing. The corner shows the plus sign, and
' every other cell shows the sum of its row and column addends, redone whenever a box is left. On
' OK the exercise copies the addends back through UpdateValuesTable and recalculates its solution.
Imports System.Windows.Forms
Imports System.Globalization
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.MySystem
Imports ZallaLor.MathResourceStudio7.My.Resources
Imports System.Xml
Imports ZallaLor.MathResourceStudio7.Utilities
Imports System.Drawing

Public Class TableDrillAdditionEditor

#Region "Private Variables"
    ''' <summary>
    ''' The table given to the constructor; UpdateValuesTable writes into this same object and
    ''' returns it.
    ''' </summary>
    Private _valuesTable As ValuesTable
#End Region

#Region "Public Properties"
    Public Property ValuesTable() As ValuesTable
        Get
            Return _valuesTable
        End Get
        Set(ByVal value As ValuesTable)
            _valuesTable = value
        End Set
    End Property
#End Region

#Region "Constructor"
    Public Sub New(ByVal valuesTable As ValuesTable)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        ' In case using Tahoma causes font problems, set font to the one we know works.
        Dim dialogFont As Drawing.Font = System.Drawing.SystemFonts.MessageBoxFont
        Font = New Drawing.Font(dialogFont.Name, 9, dialogFont.Style)

        'Lets get things going
        Me.ValuesTable = valuesTable
        Setup(valuesTable)

    End Sub
#End Region

#Region "Setup"
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Activated
        ' Control 1 is row 0, column 1, the first column addend and so the first cell meant for
        ' typing; a zero-length selection at 0 leaves the caret at its start rather than
        ' highlighting the text.
        Dim cellCorrectionOrder As TableDrillTextBox = TryCast(tblLayout.Controls(0 * 2 + 1), TableDrillTextBox)
        If cellCorrectionOrder IsNot Nothing Then
            'See this link explaining focusing first textbox March 29, 2018
            'https://stackoverflow.com/questions/1797938/c-how-to-set-focus-to-first-textbox-in-windows-form
            cellCorrectionOrder.Focus()
            cellCorrectionOrder.SelectionStart = 0
            cellCorrectionOrder.SelectionLength = 0
        End If
    End Sub


    Private Sub Setup(ByVal valuesTable As ValuesTable)

        'Setup the table layout panel
        tblLayout.SuspendLayout()
        tblLayout.ColumnStyles.Clear()
        tblLayout.RowStyles.Clear()

        'Set columns
        Dim i As Integer
        Dim x As Integer
        tblLayout.ColumnCount = valuesTable.Columns
        For i = 0 To tblLayout.ColumnCount - 1
            tblLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 30))
        Next
        ' Each 30-pixel column is counted as 31, plus one pixel; with 11 columns the panel is 11 *
        ' 31 + 1 = 342 pixels wide. Rows follow the same rule with 20 and 21.
        tblLayout.Width = (tblLayout.ColumnCount * 31) + 1
        'Set rows
        Dim y As Integer
        tblLayout.RowCount = valuesTable.Rows
        For i = 0 To tblLayout.RowCount - 1
            tblLayout.RowStyles.Add(New RowStyle(SizeType.Absolute, 20))
        Next
        tblLayout.Height = (tblLayout.RowCount * 21) + 1

        'Set form size
        Dim w As Integer = tblLayout.Width + Padding.Left + Padding.Right + 15 + 15
        Dim h As Integer = tblLayout.Height + Padding.Top + Padding.Bottom + 31 + 15
        ' mw and mh are the border and title bar sizes, so adding them makes the client area
        ' exactly w by h: the panel plus padding, 30 pixels across and 46 down.
        Dim mw As Integer = Width - ClientRectangle.Width
        Dim mh As Integer = Height - ClientRectangle.Height
        Width = w + mw
        Height = h + mh

        'Add cells to the table layout panel
        Dim cellIndex As Integer
        For y = 0 To tblLayout.RowCount - 1
            For x = 0 To tblLayout.ColumnCount - 1
                ' cellIndex starts at 0 and counts y * columns + x, the order the controls are
                ' added in, so panel controls and valuesTable.Cells share indexes.
                Dim cell As New TableDrillTextBox(x, y, cellIndex)
                cell.Text = valuesTable.Cells(cellIndex).Value
                AddHandler cell.KeyPress, AddressOf MyTextBox_KeyPress
                AddHandler cell.Leave, AddressOf MyTextBox_Leave
                tblLayout.Controls.Add(cell, x, y)
                cellIndex = cellIndex + 1
            Next x
        Next y
        'Unlock the addends in the text boxes
        Dim index As Integer
        ' y * columns is column 0 of row y, the row addend; the next loop opens row 0 from column
        ' 1. Both skip index 0, the corner.
        For y = 1 To tblLayout.RowCount - 1
            index = y * tblLayout.ColumnCount
            Dim cellAddend As TableDrillTextBox = TryCast(tblLayout.Controls(index), TableDrillTextBox)
            If cellAddend IsNot Nothing Then
                cellAddend.ReadOnly = False
                cellAddend.ForeColor = Color.Black
                cellAddend.TabStop = True
            End If
        Next y
        For x = 1 To tblLayout.ColumnCount - 1
            Dim cellAddend As TableDrillTextBox = TryCast(tblLayout.Controls(x), TableDrillTextBox)
            If cellAddend IsNot Nothing Then
                cellAddend.ReadOnly = False
                cellAddend.ForeColor = Color.Black
                cellAddend.TabStop = True
            End If
        Next x
        'Add the plus sign
        Dim cellSymbol As TableDrillTextBox = TryCast(tblLayout.Controls(0), TableDrillTextBox)
        If cellSymbol IsNot Nothing Then
            cellSymbol.Text = SymbolAddition
            cellSymbol.ForeColor = Color.Black
        End If

        tblLayout.ResumeLayout()

        PauseForEvents(50)
    End Sub

#End Region

    ''' <summary>
    ''' Walks i in the same row-by-row order as Setup. Blank or non-numeric text keeps the old
    ''' value, so the plus sign in cell 0 never overwrites it.
    ''' </summary>
    Public Function UpdateValuesTable() As ValuesTable
        Dim r As Integer
        Dim c As Integer
        Dim i As Integer
        Dim cell As TableDrillTextBox
        For r = 0 To tblLayout.RowCount - 1
            For c = 0 To tblLayout.ColumnCount - 1
                cell = TryCast(tblLayout.Controls(i), TableDrillTextBox)
                If cell IsNot Nothing Then
                    If cell.Text.Trim <> String.Empty Then
                        If IsNumeric(cell.Text) Then
                            ValuesTable.Cells(i).Value = CInt(cell.Text)
                        End If
                    End If
                End If
                i += 1
            Next c
        Next r
        Return ValuesTable
    End Function

#Region "Keypress handling"

    ''' <summary>
    ''' Lets through digits and control characters such as Backspace; any other key is marked
    ''' handled so it never reaches the box.
    ''' </summary>
    Private Sub MyTextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        Const ok As Boolean = True
        If (ok = Char.IsNumber(e.KeyChar)) Then
            e.Handled = False
            Exit Sub
        End If
        If ok = Char.IsControl(e.KeyChar) Then
            e.Handled = False
            Exit Sub
        End If
        e.Handled = True
    End Sub
#End Region

#Region "Calculate Answers"
    ''' <summary>
    ''' Text that is not an integer, such as an emptied box, becomes 0 so CalculateAnswers can
    ''' convert each addend; then all sums are redone, not only this cell's.
    ''' </summary>
    Private Sub MyTextBox_Leave(ByVal sender As Object, ByVal e As EventArgs)
        Dim myTextBox As TableDrillTextBox = DirectCast(sender, TableDrillTextBox)
        ' The corner cell holds the plus sign, not a number.
        If myTextBox Is tblLayout.Controls(0) Then Exit Sub
        Dim myValue As Integer
        If Not Integer.TryParse(myTextBox.Text, myValue) Then
            myTextBox.Text = 0
        End If
        CalculateAnswers()
    End Sub

    ''' <summary>
    ''' The row addend is column 0 of row r and the column addend is row 0 of column c; their sum
    ''' goes to index r * columns + c. With 3 and 4 the crossing cell shows 7.
    ''' </summary>
    Private Sub CalculateAnswers()
        Dim addend1 As Integer
        Dim addend2 As Integer
        Dim cell As TableDrillTextBox
        Dim index As Integer
        For r As Integer = 1 To tblLayout.RowCount - 1
            index = r * tblLayout.ColumnCount
            cell = TryCast(tblLayout.Controls(index), TableDrillTextBox)
            If cell IsNot Nothing Then
                addend1 = CInt(cell.Text)
            End If
            For c As Integer = 1 To tblLayout.ColumnCount - 1
                cell = TryCast(tblLayout.Controls(c), TableDrillTextBox)
                If cell IsNot Nothing Then
                    addend2 = CInt(cell.Text)
                End If
                cell = TryCast(tblLayout.Controls(c + index), TableDrillTextBox)
                cell.Text = addend2 + addend1
            Next c
        Next r
    End Sub
#End Region

End Class
Public Class TableDrillAdditionExercise
    Inherits TableExercise


#Region "Constructor"
    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal valuesTable As ValuesTable)
        MyBase.New()
        Name = "TableDrillAddition"
        MyValuesTable = valuesTable
    End Sub
#End Region

#Region "Exercise logic and structure"

    Public Overrides Sub CalculateSolution()
        MyValuesTable.AddValues()
    End Sub

    Public Overrides Sub CreateStructure()
        MyFlexTable.Build(MyValuesTable.Columns, MyValuesTable.Rows)
        Try
            ' A BadImageFormatException is swallowed so the table is still built, only without the
            ' picture.
            MyFlexTable.Cells(0).AddPicture(My.Resources.Addition)
        Catch ex As BadImageFormatException
        End Try
    End Sub

    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cellSize As Integer)
        'Clear the cells
        Dim myCellEntry As String = String.Empty
        Dim myIndex As Integer
        'First the column labels
        For myIndex = 1 To MyValuesTable.Cells.Count - 1
            myCellEntry = MyValuesTable.Cells(myIndex).Value.ToString("###,##0", CultureInfo.CurrentCulture)
            MyFlexTable.Cells(myIndex).Text = myCellEntry
        Next
        'Now, refresh the table
        MyFlexTable.Refresh(font, color, keyColor, cellSize, String.Empty)
    End Sub

#End Region

#Region "Read and write to xml"
    Public Overrides Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
        ' A Nothing writer is returned as is; otherwise the values table, then the hints, go
        ' inside one Exercise element.
        If Not writer Is Nothing Then
            writer.WriteStartElement("Exercise")
            writer = MyValuesTable.WriteDataToXml(writer)
            writer = MyHintsCollection.WriteDataToXml(writer)
            writer.WriteEndElement()
        End If
        Return writer
    End Function

#End Region

#Region "Edit exercises and clone"

    Public Overrides Function Edit() As Boolean
        ' Only UpdateValuesTable changes MyValuesTable, and it runs only on OK, so Cancel leaves
        ' the table as it was.
        Using MyEditor As New TableDrillAdditionEditor(MyValuesTable)
        MyEditor.GroupBox1.Text = ExerciseNumber.Text
        Dim dr As DialogResult = MyEditor.ShowDialog
        If dr = DialogResult.OK Then
            MyValuesTable = MyEditor.UpdateValuesTable()
            If MyValuesTable Is Nothing Then
                Return False
            Else
                CalculateSolution()
                Return True
            End If
        Else
            Return False
        End If
        End Using
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone is shallow, so the flex table, hints and exercise number are cloned by
        ' hand; MyValuesTable is not, and the clone shares it.
        Dim myTableDrillAddition As TableDrillAdditionExercise = CType(MemberwiseClone(), TableDrillAdditionExercise)
        myTableDrillAddition.MyFlexTable = CType(MyFlexTable.Clone, FlexTable)
        myTableDrillAddition.MyHintsCollection = CType(MyHintsCollection.Clone, Hints)
        myTableDrillAddition.ExerciseNumber = CType(ExerciseNumber.Clone, XLabel)
        Return myTableDrillAddition
    End Function

#End Region

End Class
