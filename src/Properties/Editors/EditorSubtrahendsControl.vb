Imports System.Windows.Forms.Design

Namespace Properties.Editors
Public Class EditorSubtrahendsControl
	Private m_blnBlockEvents As Boolean
	Private _editorService As IWindowsFormsEditorService
	Private _subtrahends As String = String.Empty

	Public Sub New()
		InitializeComponent()
		Dim fa As Font
		fa = System.Drawing.SystemFonts.MessageBoxFont
		Me.Font = New Font(fa.Name, 9, fa.Style)
	End Sub
	Friend Property EditorService() As IWindowsFormsEditorService
		Get
			Return _editorService
		End Get
		Set(ByVal Value As IWindowsFormsEditorService)
			_editorService = Value
		End Set
	End Property
	Friend Property Subtrahends() As String
		Get
			Return _subtrahends
		End Get
		Set(ByVal Value As String)
			_subtrahends = Value
		End Set
	End Property
	Friend Sub Setup()
		Dim chkArray As CheckBox() = New CheckBox() _
						 {chk1, chk2, chk3, chk4, chk5, chk6, chk7, chk8, chk9, chk10}
		Dim delimiter As Char = "|"c
		Dim substrings() As String = _subtrahends.Split(delimiter)
		Dim i = 0
		Dim iChk As Integer = 0

		' Setting Checked below raises CheckedChanged; the flag keeps that handler from rebuilding
		' _subtrahends while it is being read.
		m_blnBlockEvents = True

		' Count to the end of the array and 
		' check the corresponding checkbox

		For i = 0 To substrings.Length - 1

			' Each stored entry is used directly as a zero-based index into chkArray, so "0"
			' checks chk1 and a value outside 0 to 9 or a non-number throws.
			iChk = Integer.Parse(substrings(i), Globalization.CultureInfo.InvariantCulture)

			chkArray(iChk).Checked = True

		Next

		m_blnBlockEvents = False
	End Sub
	Private Sub CheckedChanged(sender As Object, e As EventArgs) Handles chk1.CheckedChanged, chk2.CheckedChanged, chk3.CheckedChanged, chk4.CheckedChanged, chk5.CheckedChanged, chk6.CheckedChanged, chk7.CheckedChanged, chk8.CheckedChanged, chk9.CheckedChanged, chk10.CheckedChanged
		' When an item is checked or unchecked
		' Update the subtrahends string value
		' Use the actual check box text and not the 
		' Check box value because the values start with 1
		' and increment based on the order of PO and not
		' How many - values can fit into the PO

		Dim i As Integer
		Dim chkArray As CheckBox() = New CheckBox() _
						 {chk1, chk2, chk3, chk4, chk5, chk6, chk7, chk8, chk9, chk10}

		' Ignore changes made by Setup.
		If m_blnBlockEvents = True Then Exit Sub

		_subtrahends = String.Empty

		' Rebuild subtrahends list

		For i = 0 To chkArray.Length - 1
			If chkArray(i).Checked Then
				' The list follows chkArray order, not click order, and stores each box's Text.
				_subtrahends &= chkArray(i).Text & "|"
			End If
		Next

		If _subtrahends <> String.Empty Then
			' Drop the trailing pipe.
			_subtrahends = _subtrahends.Substring(0, _subtrahends.Length - 1)
		Else
			' With nothing selected the value becomes "1" through implicit Integer-to-String
			' conversion.
			_subtrahends = 1
		End If
	End Sub
	Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
		Me.EditorService.CloseDropDown()
	End Sub
End Class
End Namespace
