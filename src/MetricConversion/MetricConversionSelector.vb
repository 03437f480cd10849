' A dialog where the user picks which metric-to-US unit pairs to convert, in three categories:
' length, mass and volume. On load, it ticks each unit checkbox whose caption matches a unit in
' Conversions. When it closes with OK, it clears that same collection and refills it with every
' pairing of a checked metric box and a checked US box within each category. The six
' Get...CheckBoxArray functions set each group's members and order, and both the load and close
' handlers depend on them. Each "All" checkbox sets every box in its group.
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.Measurement

Namespace MetricConversion
Public Class MetricConversionSelector
    ''' <summary>
    ''' The form does not return a separate result. On an OK close it clears this collection and
    ''' refills it.
    ''' </summary>
    Private _conversion As TCollection(Of ConversionItem)
    Public Property Conversions As TCollection(Of ConversionItem)
        Get
            Return _conversion
        End Get
        Set(ByVal value As TCollection(Of ConversionItem))
            _conversion = value
        End Set
    End Property

    ''' <summary>
    ''' conversions must not be Nothing, because Load iterates it and FormClosing calls Clear on it.
    ''' </summary>
    Public Sub New(ByVal conversions As TCollection(Of ConversionItem))
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim prevFont As Font = System.Drawing.SystemFonts.MessageBoxFont
        ' Only the name and style come from the system message box font. The size is fixed at 9
        ' points.
        Font = New Font(prevFont.Name, 9, prevFont.Style)
        Me.Conversions = conversions
    End Sub

    ''' <summary>
    ''' This handler only ticks boxes and never unticks them, so a box checked in the designer stays
    ''' checked. A unit with no matching caption is ignored. Captions are compared with the exact
    ''' text in UnitMetric or UnitUS.
    ''' </summary>
    Private Sub ConversionMeasuresSelector_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim lengthMetric As CheckBox() = GetLengthMetricCheckBoxArray()
        Dim lengthUS As CheckBox() = GetLengthUSCheckBoxArray()
        Dim massMetric As CheckBox() = GetMassMetricCheckBoxArray()
        Dim massUS As CheckBox() = GetMassUSCheckBoxArray()
        Dim volumeMetric As CheckBox() = GetVolumeMetricCheckBoxArray()
        Dim volumeUS As CheckBox() = GetVolumeUSCheckBoxArray()
        ' Each item's metric unit is matched by caption inside its group, and its US unit the same
        ' way. The mass and volume loops below repeat this for their own groups.
        For Each c In Conversions
            For i As Integer = 0 To lengthMetric.Length - 1
                If lengthMetric(i).Text = c.UnitMetric Then
                    lengthMetric(i).Checked = True
                End If
            Next

            For i As Integer = 0 To lengthUS.Length - 1
                If lengthUS(i).Text = c.UnitUS Then
                    lengthUS(i).Checked = True
                End If
            Next
        Next

        For Each c In Conversions
            For i As Integer = 0 To massMetric.Length - 1
                If massMetric(i).Text = c.UnitMetric Then
                    massMetric(i).Checked = True
                End If
            Next

            For i As Integer = 0 To massUS.Length - 1
                If massUS(i).Text = c.UnitUS Then
                    massUS(i).Checked = True
                End If
            Next
        Next

        For Each c In Conversions
            For i As Integer = 0 To volumeMetric.Length - 1
                If volumeMetric(i).Text = c.UnitMetric Then
                    volumeMetric(i).Checked = True
                End If
            Next

            For i As Integer = 0 To volumeUS.Length - 1
                If volumeUS(i).Text = c.UnitUS Then
                    volumeUS(i).Checked = True
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' The collection is changed only when DialogResult is OK. Cancel or any other close leaves it
    ''' as it was.
    ''' </summary>
    Private Sub ConversionMeasuresSelector_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If DialogResult = DialogResult.OK Then
            Dim lengthMetric As CheckBox() = GetLengthMetricCheckBoxArray()
            Dim lengthUS As CheckBox() = GetLengthUSCheckBoxArray()
            Dim massMetric As CheckBox() = GetMassMetricCheckBoxArray()
            Dim massUS As CheckBox() = GetMassUSCheckBoxArray()
            Dim volumeMetric As CheckBox() = GetVolumeMetricCheckBoxArray()
            Dim volumeUS As CheckBox() = GetVolumeUSCheckBoxArray()

            ' The rebuild keeps pairings only as a cross product within each category. Example:
            ' items (A,X) and (B,Y) tick A, B, X and Y on load, and OK then produces four items:
            ' (A,X), (A,Y), (B,X) and (B,Y).
            Conversions.Clear()
            Dim conItem As ConversionItem
            ' Every checked metric box is paired with every checked US box. For example, 2 checked
            ' length metric boxes and 3 checked length US boxes add 6 items. If no US box in a
            ' category is checked, that category adds nothing.
            For i As Integer = 0 To lengthMetric.Length - 1
                If lengthMetric(i).Checked Then
                    For j As Integer = 0 To lengthUS.Length - 1
                        If lengthUS(j).Checked Then
                            conItem = New ConversionItem
                            conItem.UnitMetric = lengthMetric(i).Text
                            conItem.UnitUS = lengthUS(j).Text
                            Conversions.Add(conItem)
                        End If
                    Next
                End If
            Next

            ' Mass pairs are added after all length pairs. Within each category, items follow the
            ' metric array order first, then the US array order.
            For i As Integer = 0 To massMetric.Length - 1
                If massMetric(i).Checked Then
                    For j As Integer = 0 To massUS.Length - 1
                        If massUS(j).Checked Then
                            conItem = New ConversionItem
                            conItem.UnitMetric = massMetric(i).Text
                            conItem.UnitUS = massUS(j).Text
                            Conversions.Add(conItem)
                        End If
                    Next
                End If
            Next

            For i As Integer = 0 To volumeMetric.Length - 1
                If volumeMetric(i).Checked Then
                    For j As Integer = 0 To volumeUS.Length - 1
                        If volumeUS(j).Checked Then
                            conItem = New ConversionItem
                            conItem.UnitMetric = volumeMetric(i).Text
                            conItem.UnitUS = volumeUS(j).Text
                            Conversions.Add(conItem)
                        End If
                    Next
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Group sizes are 7, 5, 7, 3, 7 and 10. That caps the rebuilt collection at 7×5 + 7×3 + 7×10 =
    ''' 126 items.
    ''' </summary>
    Private Function GetLengthMetricCheckBoxArray() As CheckBox()
        Return {CheckBox1, CheckBox2, CheckBox3, CheckBox4, CheckBox5, CheckBox6, CheckBox7}
    End Function

    Private Function GetLengthUSCheckBoxArray() As CheckBox()
        Return {CheckBox8, CheckBox9, CheckBox10, CheckBox11, CheckBox12}
    End Function

    Private Function GetMassMetricCheckBoxArray() As CheckBox()
        Return {CheckBox13, CheckBox14, CheckBox15, CheckBox16, CheckBox17, CheckBox18, CheckBox19}
    End Function

    Private Function GetMassUSCheckBoxArray() As CheckBox()
        Return {CheckBox20, CheckBox21, CheckBox22}
    End Function

    Private Function GetVolumeMetricCheckBoxArray() As CheckBox()
        Return {CheckBox23, CheckBox24, CheckBox25, CheckBox26, CheckBox27, CheckBox28, CheckBox29}
    End Function

    Private Function GetVolumeUSCheckBoxArray() As CheckBox()
        Return {CheckBox30, CheckBox31, CheckBox32, CheckBox33, CheckBox34, CheckBox35, CheckBox36, CheckBox37, CheckBox38, CheckBox39}
    End Function

    ''' <summary>
    ''' Every box in the group takes the "All" box's state, so unchecking it also clears boxes the
    ''' user ticked one by one. Ticking a single box does not update the "All" box.
    ''' </summary>
    Private Sub CheckBoxLengthMetricAll_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxLengthMetricAll.CheckedChanged
        Dim ar As CheckBox() = GetLengthMetricCheckBoxArray()
        For i As Integer = 0 To ar.Length - 1
            ar(i).Checked = CheckBoxLengthMetricAll.Checked
        Next
    End Sub

    ''' <summary>
    ''' Same pattern for the length US group.
    ''' </summary>
    Private Sub CheckBoxLengthUSAll_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxLengthUSAll.CheckedChanged
        Dim ar As CheckBox() = GetLengthUSCheckBoxArray()
        For i As Integer = 0 To ar.Length - 1
            ar(i).Checked = CheckBoxLengthUSAll.Checked
        Next
    End Sub

    ''' <summary>
    ''' Same pattern for the mass metric group.
    ''' </summary>
    Private Sub CheckBoxMassMetricAll_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxMassMetricAll.CheckedChanged
        Dim ar As CheckBox() = GetMassMetricCheckBoxArray()
        For i As Integer = 0 To ar.Length - 1
            ar(i).Checked = CheckBoxMassMetricAll.Checked
        Next
    End Sub

    ''' <summary>
    ''' Same pattern for the three mass US boxes.
    ''' </summary>
    Private Sub CheckBoxMassUSAll_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxMassUSAll.CheckedChanged
        Dim ar As CheckBox() = GetMassUSCheckBoxArray()
        For i As Integer = 0 To ar.Length - 1
            ar(i).Checked = CheckBoxMassUSAll.Checked
        Next
    End Sub

    ''' <summary>
    ''' Same pattern for the volume metric group.
    ''' </summary>
    Private Sub CheckBoxVolumeMetricAll_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxVolumeMetricAll.CheckedChanged
        Dim ar As CheckBox() = GetVolumeMetricCheckBoxArray()
        For i As Integer = 0 To ar.Length - 1
            ar(i).Checked = CheckBoxVolumeMetricAll.Checked
        Next
    End Sub

    ''' <summary>
    ''' Same pattern for the ten volume US boxes.
    ''' </summary>
    Private Sub CheckBoxVolumeUSAll_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxVolumeUSAll.CheckedChanged
        Dim ar As CheckBox() = GetVolumeUSCheckBoxArray()
        For i As Integer = 0 To ar.Length - 1
            ar(i).Checked = CheckBoxVolumeUSAll.Checked
        Next
    End Sub
End Class
End Namespace
