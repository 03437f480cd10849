Imports System.Windows.Forms.Design

Namespace Properties.Editors
Public Class EditorDecimalPlacesNoZeroControl
	Private m_blnBlockEvents As Boolean

	Public Sub New()
		' This call is required by the Windows Form Designer.
		InitializeComponent()
		Dim fa As Font
		fa = System.Drawing.SystemFonts.MessageBoxFont
		Me.Font = New Font(fa.Name, 9, fa.Style)
	End Sub

	Private _editorService As IWindowsFormsEditorService
	Private _decimals As String = String.Empty

	Friend Property EditorService() As IWindowsFormsEditorService
		Get
			Return _editorService
		End Get
		Set(ByVal Value As IWindowsFormsEditorService)
			_editorService = Value
		End Set
	End Property
	Friend Property Decimals() As String
		Get
			Return _decimals
		End Get
		Set(ByVal Value As String)
			_decimals = Value
		End Set
	End Property
	Friend Sub Setup()
		Dim chkArray As CheckBox() = New CheckBox() _
						 {chk1, chk2, chk3}
		Dim delimiter As Char = "|"c
		Dim substrings() As String = _decimals.Split(delimiter)
		Dim number As String = String.Empty

		' Setting Checked raises CheckedChanged; the flag stops it from overwriting _decimals
		' while it is parsed.
		m_blnBlockEvents = True

		' Mark all check boxes as unchecked

		For x As Integer = 0 To 2

			' Clear every box first so selections from a previous value do not carry over.
			chkArray(x).Checked = False

		Next

		' Count to the end of the array and 
		' check the corresponding checkbox

		For i As Integer = 0 To substrings.Length - 1

			number = substrings(i)

			' loop through the checkboxes and check/uncheck as appropriate

			For ix As Integer = 0 To chkArray.Length - 1

				' Match by Text ("1", "2", "3"); entries with no matching box, including an empty
				' one, are ignored.
				If chkArray(ix).Text = number Then

					chkArray(ix).Checked = True

					Exit For

				End If

			Next
		Next

		m_blnBlockEvents = False
	End Sub
	Private Sub CheckedChanged(sender As Object, e As EventArgs) Handles chk1.CheckedChanged, chk2.CheckedChanged, chk3.CheckedChanged
		' When an item is checked or unchecked
		' Update the decimals string value
		' Use the actual check box text and not the 
		' Check box value because the values start with 1
		' and increment based on the order of PO and not
		' How many decimal places can fit into the PO

		Dim i As Integer
		Dim chkArray As CheckBox() = New CheckBox() _
						 {chk1, chk2, chk3}

		' Ignore changes made by Setup.
		If m_blnBlockEvents = True Then Exit Sub

		_decimals = String.Empty

		' Rebuild decimals list

		For i = 0 To chkArray.Length - 1
			If chkArray(i).Checked Then
				' Built in chkArray order, so chk3 and chk1 checked gives "1|3" after trimming.
				_decimals &= chkArray(i).Text & "|"
			End If
		Next

		If _decimals <> String.Empty Then
			_decimals = _decimals.Substring(0, _decimals.Length - 1)
		Else
			' With nothing selected the value becomes "0" through implicit Integer-to-String
			' conversion.
			_decimals = 0
		End If
	End Sub
	Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
		Me.EditorService.CloseDropDown()
	End Sub
End Class
End Namespace
