''' <summary>
''' Edits the data labels (category names) of the make-a-graph activities, one per line. The bar
''' and line graphs each have their own DataLabel type; the edited list comes back as a new
''' collection of the type it was given, with new labels of its item type.
''' </summary>
Public Class DataItemsEditor

    Private ReadOnly m_original As Object

    Public Sub New(ByVal dataLabels As Object)
        InitializeComponent()
        Dim s As System.Drawing.Font = System.Drawing.SystemFonts.MessageBoxFont
        Me.Font = New Drawing.Font(s.Name, 9, s.Style)
        m_original = dataLabels
        Dim names As New List(Of String)
        For Each label As Object In CType(dataLabels, IEnumerable)
            names.Add(CStr(label.Name))
        Next
        TextBox1.Text = String.Join(Environment.NewLine, names.ToArray())
    End Sub

    ''' <summary>The edited labels: a collection of the given type, one label per non-empty line.</summary>
    Public ReadOnly Property DataLabels As Object
        Get
            Dim result As Object = Activator.CreateInstance(m_original.GetType())
            Dim itemType As Type = m_original.GetType().GetGenericArguments()(0)
            For Each line As String In TextBox1.Lines
                If line.Trim().Length = 0 Then Continue For
                Dim label As Object = Activator.CreateInstance(itemType)
                label.Name = line.Trim()
                result.Add(label)
            Next
            Return result
        End Get
    End Property

    ''' <summary>OK closes only with at least two labels.</summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult <> System.Windows.Forms.DialogResult.OK Then Return
        Dim count As Integer = 0
        For Each line As String In TextBox1.Lines
            If line.Trim().Length > 0 Then count += 1
        Next
        If count < 2 Then
            MsgBox("Enter at least two items.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, Application.ProductName)
            e.Cancel = True
        End If
    End Sub

End Class
