' A dialog for picking time conversion pairs, each shown as a checkbox whose Text is the pair's
' name. The constructor ticks every box whose Text equals the Name of an entry in the given
' collection. When the form closes with OK, the collection held by TimeConversionPairs is cleared
' and rebuilt from the ticked boxes.
Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports DevComponents.DotNetBar.Controls
Imports ZallaLor.MathResourceStudio7.MyCollections
Public Class TimeConversionSelector

#Region "Constructors"
    Public Sub New(ByVal conversionPairs As TCollection(Of TimeConversionUnit))
        '' This call is required by the Windows Form Designer.
        InitializeComponent()
        '' Add any initialization after the InitializeComponent() call.
        Dim f As Font = System.Drawing.SystemFonts.MessageBoxFont
        ' Keeps the system message box font's face and style but fixes the size at 9 points.
        Font = New System.Drawing.Font(f.Name, 9, f.Style)
        TimeConversionPairs = conversionPairs
        'create the checkbox array
        m_arrayChkBoxes = New CheckBoxX() {CheckBoxDH, CheckBoxDM, CheckBoxDS, CheckBoxDW, CheckBoxDY, CheckBoxHD, CheckBoxHM, CheckBoxHS, CheckBoxHW, CheckBoxHY, CheckBoxMD, CheckBoxMH, CheckBoxMS, CheckBoxMW, CheckBoxMY, CheckBoxSD, CheckBoxSH, CheckBoxSM, CheckBoxSW, CheckBoxSY, CheckBoxWD, CheckBoxWH, CheckBoxWM, CheckBoxWS, CheckBoxWY, _
                                           CheckBoxYD, CheckBoxYH, CheckBoxYM, CheckBoxYS, CheckBoxYW}
        'Check those that qualify
        For Each tic As TimeConversionUnit In TimeConversionPairs
            For i As Integer = 0 To m_arrayChkBoxes.Length - 1
                ' The match is by exact text, so an entry whose Name matches no box ticks nothing
                ' and is dropped on an OK close.
                If m_arrayChkBoxes(i).Text = tic.Name Then m_arrayChkBoxes(i).Checked = True
            Next
        Next
    End Sub
#End Region

#Region "Private Members"
    Private m_arrayChkBoxes As CheckBoxX()
#End Region

#Region "Properties"
    Private _timeConversionPairs As New TCollection(Of TimeConversionUnit)
    Public Property TimeConversionPairs() As TCollection(Of TimeConversionUnit)
        Get
            Return _timeConversionPairs
        End Get
        Set(ByVal value As TCollection(Of TimeConversionUnit))
            _timeConversionPairs = value
        End Set
    End Property
#End Region

#Region "Methods"
    Private Sub TimeConversionSelector_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub TimeConversionSelector_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Any other result, such as Cancel, leaves the collection as it was.
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            'populate the list with the selections
            TimeConversionPairs.Clear()
            Dim tic As TimeConversionUnit
            For i As Integer = 0 To m_arrayChkBoxes.Length - 1
                If m_arrayChkBoxes(i).Checked Then
                    ' Only Name is set, so any other data on the previous entries is not carried
                    ' over.
                    tic = New TimeConversionUnit
                    tic.Name = m_arrayChkBoxes(i).Text
                    TimeConversionPairs.Add(tic)
                End If
            Next
        End If
    End Sub

    Private Sub CheckBoxSelectAll_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBoxSelectAll.CheckedChanged
        For i As Integer = 0 To m_arrayChkBoxes.Length - 1
            ' Unticking Select All clears every box, including ones ticked one by one.
            m_arrayChkBoxes(i).Checked = CheckBoxSelectAll.Checked
        Next
    End Sub
#End Region
End Class
