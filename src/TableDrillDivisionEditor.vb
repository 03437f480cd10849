' Shows a ValuesTable as a grid of text boxes for a division table drill: the top row and left
' column hold operands and the inner cells hold answers. The constructor stores the table and
' calls Setup, which sizes the form and adds one box per cell in row-major order. As a result, a
' box's index in tblLayout.Controls equals row * Columns + col, which is also its index in
' ValuesTable.Cells. Leaving a box tidies its text and calls CalculateAnswers to refill every
' inner cell. UpdateValuesTable copies numeric text back into the table for the caller.
Imports ZallaLor.MathResourceStudio7.Utilities
Imports ZallaLor.MathResourceStudio7.MyMath

Public Class TableDrillDivisionEditor

    Public Sub New(ByVal valuesTable As ZallaLor.MathResourceStudio7.MyMath.ValuesTable)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim fontStyle As Drawing.Font = System.Drawing.SystemFonts.MessageBoxFont
        ' Keeps the family and style of the system message box font but fixes its size at 9
        ' points.
        Me.Font = New System.Drawing.Font(fontStyle.Name, 9, fontStyle.Style)

        Me.ValuesTable = valuesTable
        Me.Setup(valuesTable)
    End Sub

    Public Property ValuesTable() As ValuesTable

    Private Sub MyEditor_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Index 1 is the top-row box just right of the corner cell, which is the first operand the
        ' user is likely to edit.
        Dim fld As TableDrillTextBox = TryCast(Me.tblLayout.Controls(1), TableDrillTextBox)
        If fld IsNot Nothing Then
            fld.Focus()
            fld.SelectionStart = 0
            fld.SelectionLength = 0
        End If
    End Sub

    Private Sub Setup(valuesTable As ValuesTable)
        tblLayout.SuspendLayout()
        tblLayout.ColumnStyles.Clear()
        tblLayout.RowStyles.Clear()

        Const colWidth As Integer = 30
        Const rowHeight As Integer = 20

        'create column styles
        tblLayout.ColumnCount = valuesTable.Columns
        For i As Integer = 0 To tblLayout.ColumnCount - 1
            tblLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, colWidth))
        Next
        ' Each column takes 30 pixels plus 1 for its border, plus 1 overall; for 5 columns the
        ' width is 5 * 31 + 1 = 156.
        tblLayout.Width = (tblLayout.ColumnCount * (colWidth + 1)) + 1

        'create row styles
        tblLayout.RowCount = valuesTable.Rows
        For i As Integer = 0 To tblLayout.RowCount - 1
            tblLayout.RowStyles.Add(New RowStyle(SizeType.Absolute, rowHeight))
        Next
        tblLayout.Height = (tblLayout.RowCount * (rowHeight + 1)) + 1

        ' Adds the padding and fixed margins to the table size, then adds the frame size (form
        ' size minus client size) so the client area fits the table.
        Dim w As Integer = tblLayout.Width + Me.Padding.Left + Me.Padding.Right + 15 + 15
        Dim h As Integer = tblLayout.Height + Me.Padding.Top + Me.Padding.Bottom + 31 + 15
        Dim diffW As Integer = Me.Width - Me.ClientRectangle.Width
        Dim diffH As Integer = Me.Height - Me.ClientRectangle.Height
        Me.Width = w + diffW
        Me.Height = h + diffH

        'setup text boxes
        Dim cellNdx As Integer
        For row As Integer = 0 To tblLayout.RowCount - 1
            For col As Integer = 0 To tblLayout.ColumnCount - 1
                ' cellNdx counts from 0 in row-major order, so it is both the Cells index and the
                ' Controls index this box gets.
                Dim fld As New TableDrillTextBox(col, row, cellNdx)
                fld.Text = CStr(valuesTable.Cells(cellNdx).Value)
                AddHandler fld.KeyPress, AddressOf TextBox_KeyPress
                AddHandler fld.Leave, AddressOf MyTextBox_Leave
                tblLayout.Controls.Add(fld, col, row)
                cellNdx += 1
            Next
        Next

        'make column 0 editable
        Dim ndx As Integer
        ' Starts at row 1 to leave the corner cell alone; row * ColumnCount indexes the first box
        ' of that row.
        For row As Integer = 1 To tblLayout.RowCount - 1
            ndx = row * tblLayout.ColumnCount
            Dim fld As TableDrillTextBox = TryCast(tblLayout.Controls(ndx), TableDrillTextBox)
            If fld IsNot Nothing Then
                fld.ReadOnly = False
                fld.ForeColor = Color.Black
                fld.TabStop = True
            End If
        Next

        'make row 0 editable
        For col As Integer = 1 To tblLayout.ColumnCount - 1
            Dim fld As TableDrillTextBox = TryCast(tblLayout.Controls(col), TableDrillTextBox)
            If fld IsNot Nothing Then
                fld.ReadOnly = False
                fld.ForeColor = Color.Black
                fld.TabStop = True
            End If
        Next

        'show the division format in the corner cell
        Dim tb As TableDrillTextBox = TryCast(tblLayout.Controls(0), TableDrillTextBox)
        If tb IsNot Nothing Then
            tb.Text = MyMath.Utilities.GetHorizontalDivisionFormat()
            tb.ForeColor = Color.Black
        End If

        tblLayout.ResumeLayout()

        Utilities.PauseForEvents(50)
    End Sub

    ''' <summary>
    ''' Uses the same row-major index as Setup. Blank or non-numeric text leaves that cell's old
    ''' value in place. An IndexOutOfRangeException is passed to Exceptions.Handle, and Nothing is
    ''' returned.
    ''' </summary>
    Public Function UpdateValuesTable() As ValuesTable
        Try
            Dim ndx As Integer
            For row As Integer = 0 To tblLayout.RowCount - 1
                For col As Integer = 0 To tblLayout.ColumnCount - 1
                    Dim fld As TableDrillTextBox = TryCast(tblLayout.Controls(ndx), TableDrillTextBox)
                    If fld IsNot Nothing Then
                        If fld.Text.Trim() <> String.Empty Then
                            If IsNumeric(fld.Text) Then
                                Me.ValuesTable.Cells(ndx).Value = CInt(fld.Text)
                            End If
                        End If
                    End If
                    ndx += 1
                Next
            Next

            Return Me.ValuesTable
        Catch ex As IndexOutOfRangeException
            Exceptions.Handle(ex)
            Return Nothing
        Finally

        End Try
    End Function

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Const valid As Boolean = True

        ' Lets digits and control keys such as Backspace through and swallows every other key, so
        ' a minus sign or decimal point cannot be typed.
        If valid = System.Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf valid = System.Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub MyTextBox_Leave(sender As Object, e As EventArgs)
        Dim fld As TableDrillTextBox = DirectCast(sender, TableDrillTextBox)
        ' The corner cell holds the division format text, not a number.
        If fld Is tblLayout.Controls(0) Then Exit Sub
        If fld.Text.Trim() = My.Resources.NumericValue0 Then fld.Text = My.Resources.NumericValue1

        Dim n As Integer
        ' Text that is not a whole Integer, including an empty box, becomes 1, so CalculateAnswers
        ' can convert it.
        If Not Integer.TryParse(fld.Text, n) Then
            fld.Text = CStr(1)
        End If

        'Don't allow zero
        If fld.Column = 0 AndAlso fld.Text = CStr(0) Then
            fld.Text = CStr(1)
        End If

        CalculateAnswers()
    End Sub

    ''' <summary>
    ''' For each row r from 1, n = r * ColumnCount indexes the left-column box. Each inner box at n
    ''' + c gets the top-row value at c integer-divided by that left value. For example, a top value
    ''' of 12 and a left value of 3 give 4, and 7 and 2 give 3.
    ''' </summary>
    Private Sub CalculateAnswers()
        Dim dividend, divisor, n As Integer

        For r As Integer = 1 To tblLayout.RowCount - 1
            n = r * tblLayout.ColumnCount
            Dim fld As TableDrillTextBox = TryCast(tblLayout.Controls(n), TableDrillTextBox)
            If fld IsNot Nothing Then
                dividend = CInt(fld.Text)
            End If

            For c As Integer = 1 To tblLayout.ColumnCount - 1
                fld = TryCast(tblLayout.Controls(c), TableDrillTextBox)
                If fld IsNot Nothing Then
                    divisor = CInt(fld.Text)
                End If
                fld = TryCast(tblLayout.Controls(c + n), TableDrillTextBox)
                ' When either operand is zero, the inner box keeps its previous text rather than
                ' being divided.
                If divisor <> 0 And dividend <> 0 Then
                    fld.Text = CStr(divisor \ dividend)
                End If
            Next
        Next
    End Sub

End Class
