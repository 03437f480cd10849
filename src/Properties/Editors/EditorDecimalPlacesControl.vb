' Drop-down editor body where four check boxes choose decimal place counts, stored as a
' pipe-separated string such as "0|2". Setup clears every box and ticks those named in the string.
' Each user change rebuilds the string from the captions of the ticked boxes. The OK button closes
' the drop-down through the editor service. A flag stops Setup's own changes from rewriting the
' string.
Imports System.Windows.Forms.Design

Namespace Properties.Editors

    Public Class EditorDecimalPlacesControl

#Region "Variables"
        ''' <summary>
        ''' Set only during Setup, so the handler skips the check changes that Setup causes.
        ''' </summary>
        Private m_blnBlockEvents As Boolean
#End Region

        Sub New()
            MyBase.New()

            'Get the system messagebox font
            Me.InitializeComponent()
            Dim oSystemFont As Font = SystemFonts.MessageBoxFont
            ' Uses the message box font's family and style at a fixed 9 point size.
            MyBase.Font = New Font(oSystemFont.Name, 9.0!, oSystemFont.Style)
        End Sub ' New

#Region "Properties"
        Friend Property EditorService As IWindowsFormsEditorService

        Private _decimals As String = String.Empty
        Friend Property Decimals() As String
            Set(value As String)
                Me._decimals = value
            End Set
            Get
                Return Me._decimals
            End Get
        End Property
#End Region

#Region "Methods"
        Friend Sub Setup()

            Dim oDecimalPlaceCheckBoxes() As CheckBox = {Me.chk0, Me.chk1, Me.chk2, Me.chk3}

            'Show selected decimal placess
            Dim decimals() As String = Me._decimals.Split("|"c)
            Dim intIndex As Integer = 0
            Dim intDecimalPlaces As Integer = 0

            Me.m_blnBlockEvents = True

            'Uncheck them all
            For intIndex = 0 To oDecimalPlaceCheckBoxes.Length - 1
                ' Clearing first means a box ticked for an earlier value does not stay ticked.
                oDecimalPlaceCheckBoxes(intIndex).Checked = False
            Next intIndex

            'Check the user-selected ones
            For intIndex = 0 To decimals.Length - 1
                intDecimalPlaces = Integer.Parse(decimals(intIndex), System.Globalization.CultureInfo.InvariantCulture)
                ' The parsed value is the box index itself, so values must lie in 0 to 3 and "1|3"
                ' ticks chk1 and chk3.
                oDecimalPlaceCheckBoxes(intDecimalPlaces).Checked = True
            Next intIndex

            Me.m_blnBlockEvents = False

        End Sub

#End Region

#Region "Client event handlers"
        Private Sub CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chk0.CheckedChanged, chk1.CheckedChanged, chk2.CheckedChanged, chk3.CheckedChanged
            If Not Me.m_blnBlockEvents Then
                Dim oDecimalPlaceCheckBoxes() As CheckBox = {Me.chk0, Me.chk1, Me.chk2, Me.chk3}
                Dim intIndex As Integer = 0

                ' The string is rebuilt in box order, not click order. Ticking chk2 and then chk0
                ' gives "0|2" if the captions match their numbers.
                Me._decimals = String.Empty
                For intIndex = 0 To oDecimalPlaceCheckBoxes.Length - 1
                    If oDecimalPlaceCheckBoxes(intIndex).Checked Then
                        Me._decimals &= oDecimalPlaceCheckBoxes(intIndex).Text & "|"c
                    End If
                Next intIndex

                If Me._decimals <> String.Empty Then
                    'Take off trailing |
                    Me._decimals = Me._decimals.Substring(0, Me._decimals.Length - 1)
                Else
                    ' An empty selection is stored as "0" through implicit conversion, which Setup
                    ' reads back as chk0 ticked.
                    Me._decimals = 0
                End If
            End If
        End Sub

        ''' <summary>
        ''' Closing the drop-down relies on EditorService having been set first.
        ''' </summary>
        Private Sub ButtonOk_Click(sender As Object, e As System.EventArgs) Handles ButtonOk.Click
            'All done
            Me.EditorService.CloseDropDown()
        End Sub
#End Region

    End Class

End Namespace
