''' <summary>
''' Edits the data labels (category names) of the make-a-graph activities, one per line. Each of
''' those activities has its own DataItemsEditor that turns the names into its own labels.
''' </summary>
Public Class DataLabelsEditor

    Public Sub New()
        InitializeComponent()
        ' Uses the system message-box font's name and style at a size of 9.
        Dim s As System.Drawing.Font = System.Drawing.SystemFonts.MessageBoxFont
        Me.Font = New Drawing.Font(s.Name, 9, s.Style)
    End Sub

    ''' <summary>The names, one per non-empty line.</summary>
    Public Property Names As List(Of String)
        Get
            ' Each line is trimmed and blank lines are dropped, so the count can be lower than the
            ' number of text lines. Duplicate names are kept.
            Dim result As New List(Of String)
            For Each line As String In TextBox1.Lines
                If line.Trim().Length > 0 Then result.Add(line.Trim())
            Next
            Return result
        End Get
        Set(value As List(Of String))
            ' Writes one name per line. Reading the list back drops blank entries and surrounding
            ' spaces.
            TextBox1.Text = String.Join(Environment.NewLine, value.ToArray())
        End Set
    End Property

    ''' <summary>OK closes only with at least two labels.</summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only an OK close is checked. With fewer than two non-blank lines, the close is cancelled
        ' and the dialog stays open.
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK AndAlso Names.Count < 2 Then
            MsgBox("Enter at least two items.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, Application.ProductName)
            e.Cancel = True
        End If
    End Sub

End Class

Namespace MakeABarGraph
    Public Class DataItemsEditor
        Inherits DataLabelsEditor

        ''' <summary>
        ''' The base constructor has already built the text box, so the names can be loaded into it.
        ''' </summary>
        Public Sub New(ByVal dataLabels As MyCollections.TCollection(Of DataLabel))
            Dim list As New List(Of String)
            For Each label As DataLabel In dataLabels
                list.Add(label.Name)
            Next
            Names = list
        End Sub

        Public ReadOnly Property DataLabels As MyCollections.TCollection(Of DataLabel)
            Get
                ' Builds new DataLabel objects from the edited names on every read, setting only
                ' Name. The labels passed to the constructor are not reused.
                Dim result As New MyCollections.TCollection(Of DataLabel)
                For Each name As String In Names
                    result.Add(New DataLabel With {.Name = name})
                Next
                Return result
            End Get
        End Property
    End Class
End Namespace

Namespace MakeALineGraph
    Public Class DataItemsEditor
        Inherits DataLabelsEditor

        ''' <summary>
        ''' Takes the same steps as the bar-graph editor.
        ''' </summary>
        Public Sub New(ByVal dataLabels As MyCollections.TCollection(Of DataLabel))
            Dim list As New List(Of String)
            For Each label As DataLabel In dataLabels
                list.Add(label.Name)
            Next
            Names = list
        End Sub

        Public ReadOnly Property DataLabels As MyCollections.TCollection(Of DataLabel)
            Get
                ' A new collection with name-only labels is built on every read.
                Dim result As New MyCollections.TCollection(Of DataLabel)
                For Each name As String In Names
                    result.Add(New DataLabel With {.Name = name})
                Next
                Return result
            End Get
        End Property
    End Class
End Namespace
