' A drop-down editor lets the user pick denominators by ticking fifteen check boxes whose captions
' are the values. Setup must run before the control is shown: it fills the box array and ticks
' each box whose caption appears in the pipe-separated Denominators string. OK, by click or Enter,
' calls Close, which rebuilds Denominators from the ticked boxes and closes the drop-down through
' EditorService. The select-all and clear-all buttons tick or untick every box.
Imports System.Windows.Forms.Design
Namespace Properties.Editors
Public Class EditorDenominatorsReducedControl
	Friend Property EditorService As IWindowsFormsEditorService
	Friend Property Denominators As String = String.Empty
	Friend Sub Setup()
		' The order of this array sets the order of values in the string Close builds.
		arrChkBoxes = {CheckBox1, CheckBox2, CheckBox3, CheckBox4, CheckBox5,
								 CheckBox6, CheckBox7, CheckBox8, CheckBox9, CheckBox10,
								 CheckBox11, CheckBox12, CheckBox13, CheckBox14, CheckBox15}
		' For "2|4|8", the boxes captioned 2, 4 and 8 get ticked, and values with no matching
		' caption are ignored.
		Dim str = Denominators.Split("|"c)
		For i As Integer = 0 To arrChkBoxes.Length - 1 Step 1
			arrChkBoxes(i).Checked = False
		Next
		Dim thisDenominator = String.Empty
		For i As Integer = 0 To str.Length - 1 Step 1
			thisDenominator = str(i)
			For j As Integer = 0 To arrChkBoxes.Length - 1 Step 1
				' Exit For stops at the first box with a matching caption.
				If arrChkBoxes(j).Text = thisDenominator Then
					arrChkBoxes(j).Checked = True
					Exit For
				End If
			Next
		Next
	End Sub

	Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
		Me.Close
	End Sub

	Private Sub ButtonOk_KeyUp(sender As Object, e As KeyEventArgs) Handles ButtonOk.KeyUp
		If e.KeyCode = Keys.Enter Then
			Me.Close
		End If
	End Sub
	Private Sub Close
		Dim i As Integer = 0

		Denominators = String.Empty
		For i = 0 To arrChkBoxes.Length - 1 Step 1
			If (arrChkBoxes(i).Checked = True) Then
				Denominators = Denominators & arrChkBoxes(i).Text & "|"
			End If
		Next
		If Denominators <> string.empty Then
			' Drops the trailing separator, so ticking 2 and 4 turns "2|4|" into "2|4".
			Denominators = Denominators.Substring(0,Denominators.Length - 1)
		Else 'If no denominator is selected, then reset to default value of 2.
			Denominators = 2
		End If
		' EditorService must be set before Close runs.
		Me.EditorService.CloseDropDown
	End Sub


	Private Sub ButtonClearAll_Click(sender As Object, e As EventArgs) Handles ButtonClearAll.Click
		Dim i As Integer = 0

		For i = 0 To arrChkBoxes.Length - 1 Step 1
			arrChkBoxes(i).Checked = false
		next
	End Sub

	Private Sub ButtonSelectAll_Click(sender As Object, e As EventArgs) Handles ButtonSelectAll.Click
		Dim i As Integer = 0

		For i = 0 To arrChkBoxes.Length - 1 Step 1
			arrChkBoxes(i).Checked = true
		next
	End Sub

	Private Sub ButtonSelectAll_KeyUp(sender As Object, e As EventArgs) Handles ButtonSelectAll.KeyUp
		Dim i As Integer = 0

		' KeyUp passes KeyEventArgs, so the cast holds.
		If DirectCast(e, KeyEventArgs).KeyCode = Keys.Enter Then
		For i = 0 To arrChkBoxes.Length - 1 Step 1
			arrChkBoxes(i).Checked = true
		next
		End If
	End Sub

	Private Sub ButtonClearAll_KeyUp(sender As Object, e As EventArgs) Handles ButtonClearAll.KeyUp
		Dim i As Integer = 0

		If DirectCast(e, KeyEventArgs).KeyCode = Keys.Enter Then
		For i = 0 To arrChkBoxes.Length - 1 Step 1
			arrChkBoxes(i).Checked = False
		next
		End If
	End Sub

	''' <summary>
	''' Stays Nothing until Setup runs, and every button handler uses it.
	''' </summary>
	Dim arrChkBoxes() As CheckBox

	Sub New()
		Me.InitializeComponent()
		

		' Add any initialization after the InitializeComponent() call.
		Dim f As Font = System.Drawing.SystemFonts.MessageBoxFont
		' Keeps the system message-box font face and style but fixes the size at 9 points.
		Me.Font = New Font(f.Name, 9, f.Style)

	End Sub

End Class
End Namespace
