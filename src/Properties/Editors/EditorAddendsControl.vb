' Drop-down editor body that picks addends with five check boxes and keeps the choice as a
' pipe-separated string. Setup turns the stored string into check marks. Each check change
' rebuilds the string from the captions of the ticked boxes. The OK button closes the drop-down
' through the editor service. A flag stops Setup's own check changes from rewriting the string.
Imports System.Windows.Forms.Design

Namespace Properties.Editors
Public Class EditorAddendsControl

#Region "Variables"
    ''' <summary>
    ''' True only while Setup sets check marks, so CheckedChanged ignores those programmatic
    ''' changes.
    ''' </summary>
    Private m_blnBlockEvents As Boolean
    Friend Property EditorService As IWindowsFormsEditorService
#End Region

#Region "Properties"
    Private _addends As String = String.Empty

    Friend Property Addends() As String
        Set(value As String)
            Me._addends = value
        End Set
        Get
            Return Me._addends
        End Get
    End Property
#End Region

#Region "Construction"
    Sub New()
        MyBase.New()

        'Get the system messagebox font
        Me.InitializeComponent()
        Dim oSystemFont As Font = SystemFonts.MessageBoxFont
        ' Keeps the message box font's family and style but fixes the size at 9 points.
        MyBase.Font = New Font(oSystemFont.Name, 9.0!, oSystemFont.Style)
    End Sub ' New
#End Region

#Region "Methods"
    Friend Sub Setup()

        Dim oAddendsCheckBoxes() As CheckBox = {Me.chk1, Me.chk2, Me.chk3, Me.chk4, Me.chk5}

        'Show selected addends
        Dim addends() As String = Me._addends.Split("|"c)
        Dim intIndex As Integer = 0
        Dim intAddend As Integer = 0

        Me.m_blnBlockEvents = True


        'Check the user-selected ones
        For intIndex = 0 To addends.Length - 1
            ' Subtracting 2 maps each value to a box index, so values must lie in 2 to 6 and "2|4"
            ' ticks chk1 and chk3. Boxes not listed keep their current state because nothing
            ' unchecks them first.
            intAddend = Integer.Parse(addends(intIndex), System.Globalization.CultureInfo.InvariantCulture) - 2
            oAddendsCheckBoxes(intAddend).Checked = True
        Next intIndex

        Me.m_blnBlockEvents = False

    End Sub

    Private Sub CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chk1.CheckedChanged, _
                                                                                           chk2.CheckedChanged, _
                                                                                           chk3.CheckedChanged, _
                                                                                           chk4.CheckedChanged, _
                                                                                           chk5.CheckedChanged
        If Not Me.m_blnBlockEvents Then
            Dim oAddendsCheckBoxes() As CheckBox = {Me.chk1, Me.chk2, Me.chk3, Me.chk4, Me.chk5}
            Dim intIndex As Integer = 0

            ' The string is rebuilt from every ticked box's caption in box order. Setup can read
            ' it back only if those captions are the numbers 2 to 6.
            Me._addends = String.Empty
            For intIndex = 0 To oAddendsCheckBoxes.Length - 1
                If oAddendsCheckBoxes(intIndex).Checked Then
                    Me._addends &= oAddendsCheckBoxes(intIndex).Text & "|"c
                End If
            Next intIndex

            If Me._addends <> String.Empty Then
                'Take off trailing |
                Me._addends = Me._addends.Substring(0, Me._addends.Length - 1)
            Else
                ' With nothing ticked, implicit conversion stores "2", which Setup maps back to
                ' chk1.
                Me._addends = 2
            End If

        End If

    End Sub

    ''' <summary>
    ''' EditorService must be assigned before the user clicks OK.
    ''' </summary>
    Private Sub ButtonOk_Click(sender As Object, e As System.EventArgs) Handles ButtonOk.Click
        'All done.
        Me.EditorService.CloseDropDown()
    End Sub

#End Region


End Class
End Namespace
