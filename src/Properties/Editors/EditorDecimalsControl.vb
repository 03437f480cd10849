' Lets a drop-down property editor pick decimals with six check boxes, keeping the choice as a
' "|"-separated string in Decimals. Setup pushes that string into the boxes, each check change
' rebuilds it from the boxes' captions, and the OK button closes the drop-down through
' EditorService, which must be set first.
Imports System.ComponentModel.Design
Imports System.Windows.Forms.Design
Imports System.ComponentModel

Namespace Properties.Editors
Public Class EditorDecimalsControl

    ''' <summary>
    ''' Set while Setup changes the boxes so CheckedChanged does not rewrite Decimals mid-load.
    ''' </summary>
    Dim m_blnBlockEvents As Boolean

    Friend Property EditorService As IWindowsFormsEditorService
    Friend Property Decimals As String = String.Empty

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim f As Font = System.Drawing.SystemFonts.MessageBoxFont
        Font = New Font(f.Name, 9, f.Style)
    End Sub

    ''' <summary>
    ''' Each "|"-separated part must parse as an integer from 0 to 5, the index of a box; e.g. "0|2"
    ''' checks chk0 and chk2.
    ''' </summary>
    Friend Sub Setup()
        Dim chks(5) As CheckBox
        chks(0) = chk0
        chks(1) = chk1
        chks(2) = chk2
        chks(3) = chk3
        chks(4) = chk4
        chks(5) = chk5

        Dim decimals() As String
        Dim i As Integer = 0
        Dim index As Integer = 0

        decimals = _Decimals.Split(CChar("|"))

        m_blnBlockEvents = True

        ' Clears every box first so only the listed indices end up checked.
        For i = 0 To 5 Step 1
            chks(i).Checked = False
        Next

        For i = 0 To decimals.Length - 1
            index = Integer.Parse(decimals(i), System.Globalization.CultureInfo.InvariantCulture)
            chks(index).Checked = True
        Next

        m_blnBlockEvents = False

    End Sub
    Private Sub CheckedChanged(sender As Object, e As EventArgs) Handles chk0.CheckedChanged, chk1.CheckedChanged, chk2.CheckedChanged, chk3.CheckedChanged, chk4.CheckedChanged, chk5.CheckedChanged
        If m_blnBlockEvents = False Then
            Dim chks(5) As CheckBox
            chks(0) = chk0
            chks(1) = chk1
            chks(2) = chk2
            chks(3) = chk3
            chks(4) = chk4
            chks(5) = chk5
            Dim i As Integer = 0

            _Decimals = String.Empty
            For i = 0 To chks.Length - 1 Step 1
                If chks(i).Checked = True Then
                    _Decimals = _Decimals & chks(i).Text & "|"
                End If
            Next

            If _Decimals <> String.Empty Then
                ' Drops the trailing "|", so checked boxes with captions "1" and "3" give "1|3".
                _Decimals = _Decimals.Substring(0, _Decimals.Length - 1)
            Else
                ' With no box checked, Decimals becomes "0".
                _Decimals = CStr(0)
            End If

        End If
    End Sub

    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
        EditorService.CloseDropDown()
    End Sub

End Class
End Namespace
