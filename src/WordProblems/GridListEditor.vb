Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.MyCollections

Namespace WordProblems
    ''' <summary>
    ''' Dialog that edits one list (templates, names, objects or shopping items) in a grid, opens it
    ''' from and saves it to a list file, and hands it back on OK. The list and its file path are
    ''' the ProblemTemplatesEditor properties the callers read.
    ''' </summary>
    Public MustInherit Class GridListEditor
        Inherits ProblemTemplatesEditor

        ''' <summary>
        ''' The grid is the working copy; the list property changes only through GridToList on OK or
        ''' Save As, and through ReadList on Open.
        ''' </summary>
        Protected WithEvents Grid As New DataGridView
        ''' <summary>
        ''' Hidden here; TemplateGridEditor makes it visible and handles its click.
        ''' </summary>
        Protected WithEvents ButtonCheck As New Button With {.Text = "Check Template", .AutoSize = True, .Visible = False}
        Private WithEvents ButtonOpen As New Button With {.Text = "Open...", .AutoSize = True}
        Private WithEvents ButtonSaveAs As New Button With {.Text = "Save As...", .AutoSize = True}
        ''' <summary>
        ''' Clicking either button sets the form's DialogResult, which closes the modal dialog;
        ''' OnFormClosing reads that result to decide whether to commit.
        ''' </summary>
        Private ReadOnly ButtonOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
        Private ReadOnly ButtonCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}

        ''' <summary>Caption of the dialog, e.g. "Problem Names".</summary>
        Protected MustOverride ReadOnly Property Caption As String
        ''' <summary>File type written in and checked against the list file.</summary>
        Protected MustOverride ReadOnly Property FileType As String
        ''' <summary>
        ''' Name of the element that wraps the entries in a saved file, passed to
        ''' ProblemUtilities.SaveList.
        ''' </summary>
        Protected MustOverride ReadOnly Property ListName As String
        ''' <summary>
        ''' The abstract members run in a fixed order: SetUpColumns once on load, ListToGrid after
        ''' it and after each Open, GridToList on OK and before Save As, WriteEntries during the
        ''' save and ReadList during Open.
        ''' </summary>
        Protected MustOverride Sub SetUpColumns()
        Protected MustOverride Sub ListToGrid()
        Protected MustOverride Sub GridToList()
        Protected MustOverride Sub WriteEntries(ByVal writer As XmlWriter)
        ''' <summary>Reads the list of an opened file whose type matched.</summary>
        Protected MustOverride Sub ReadList(ByVal navigator As XPathNavigator)

        Protected Sub New(ByVal filePath As String)
            MyBase.New()
            ' An empty path after VerifyFilePath makes ShowCaption title the dialog as the default
            ' list.
            Me.FilePath = FileUtilities.VerifyFilePath(filePath)
            Grid.Dock = DockStyle.Fill
            ' The trailing new row that this adds is skipped by IsNewRow in DataRows and
            ' ButtonCheck_Click.
            Grid.AllowUserToAddRows = True
            Grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            Grid.RowHeadersWidth = 24
            ' RightToLeft flow places the first added control at the right, so the row reads Check
            ' Template, Open, Save As, OK, Cancel from left to right.
            Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft, .Padding = New Padding(6)}
            buttons.Controls.AddRange(New Control() {ButtonCancel, ButtonOK, ButtonSaveAs, ButtonOpen, ButtonCheck})
            ' Docking is laid out from the last control in the collection, so the bottom panel
            ' takes its edge first and the Fill grid gets the rest.
            Controls.Add(Grid)
            Controls.Add(buttons)
            AcceptButton = ButtonOK
            CancelButton = ButtonCancel
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            ' Columns and rows are built here, not in the constructor, because subclass
            ' constructors assign the list only after MyBase.New returns; ListToGrid adds rows by
            ' column, so SetUpColumns must run first.
            SetUpColumns()
            ListToGrid()
            ShowCaption()
        End Sub

        Private Sub ShowCaption()
            If FilePath <> String.Empty Then
                ' A path ending in names.xml, for example, gives the title "Problem Names:
                ' names.xml".
                Text = Caption & ":  " & IO.Path.GetFileName(FilePath)
            Else
                Text = Caption & ":  default"
            End If
        End Sub

        Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
            If DialogResult = DialogResult.OK Then
                ' EndEdit commits a cell still being edited so GridToList sees it. On Cancel the
                ' list property keeps its last value, which an earlier Open or Save As may already
                ' have replaced.
                Grid.EndEdit()
                GridToList()
            End If
            MyBase.OnFormClosing(e)
        End Sub

        ''' <summary>The grid's rows less the new row, with the text of the given column not blank.</summary>
        Protected Function DataRows(ByVal textColumn As String) As List(Of DataGridViewRow)
            Dim rows As New List(Of DataGridViewRow)
            For Each row As DataGridViewRow In Grid.Rows
                ' CStr of an empty cell is Nothing, which VB's <> treats as equal to String.Empty,
                ' so the first test rejects it before Trim could run on Nothing; a cell of spaces
                ' fails the second test.
                If Not row.IsNewRow AndAlso CStr(row.Cells(textColumn).Value) <> String.Empty AndAlso CStr(row.Cells(textColumn).Value).Trim <> String.Empty Then rows.Add(row)
            Next
            Return rows
        End Function

        Protected Sub AddTextColumn(ByVal name As String, ByVal header As String, ByVal weight As Single)
            ' FillWeight is the column's share of the width under Fill sizing; e.g. the names
            ' editor's 12, 60 and 28 split the width 12:60:28.
            Grid.Columns.Add(New DataGridViewTextBoxColumn With {.Name = name, .HeaderText = header, .FillWeight = weight})
        End Sub

        Protected Sub AddCheckColumn(ByVal name As String, ByVal header As String)
            ' Check columns always get weight 12.
            Grid.Columns.Add(New DataGridViewCheckBoxColumn With {.Name = name, .HeaderText = header, .FillWeight = 12})
        End Sub

        Private Sub ButtonOpen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOpen.Click
            ' Both file dialogs filter on the caption with the .xml extension and start in the
            ' data directory.
            Using dialog As New OpenFileDialog With {.Filter = Caption & " (*.xml)|*.xml", .InitialDirectory = FileUtilities.AcquireDataDirectory}
                If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
                Dim doc As XmlDocument = XmlUtilities.GetNewXmlDocumentForRead(dialog.FileName)
                ' An unreadable file ends Open with the list and grid unchanged.
                If doc Is Nothing Then Return
                Dim nav As XPathNavigator = doc.CreateNavigator()
                ' The file type stored in the file must match FileType, so a list of another kind
                ' cannot replace this one; e.g. a names file opened in the objects editor warns
                ' "The file is not a problem objects file."
                If Not XmlUtilities.DataFileTypeIsMatch(nav, FileType) Then
                    Utilities.ShowWarningMessage(Me, "The file is not a " & Caption.ToLowerInvariant & " file.")
                    Return
                End If
                ' ReadList replaces the list property before the grid is rebuilt from it, so
                ' unsaved grid edits are discarded.
                ReadList(nav)
                FilePath = dialog.FileName
                ' Clear is needed because ListToGrid only appends rows.
                Grid.Rows.Clear()
                ListToGrid()
                ShowCaption()
            End Using
        End Sub

        Private Sub ButtonSaveAs_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonSaveAs.Click
            Grid.EndEdit()
            ' The grid is committed first because WriteEntries writes from the list property, not
            ' from the grid.
            GridToList()
            ' The suggested name is the caption in lower case, e.g. "problem names", with .xml
            ' added.
            Using dialog As New SaveFileDialog With {.Filter = Caption & " (*.xml)|*.xml", .DefaultExt = ".xml", .AddExtension = True, .OverwritePrompt = True,
                                                      .FileName = Caption.ToLowerInvariant, .InitialDirectory = FileUtilities.AcquireDataDirectory}
                If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
                ' SaveList calls WriteEntries inside the list element; when it returns False,
                ' FilePath and the title stay as they were.
                If ProblemUtilities.SaveList(dialog.FileName, FileType, ListName, AddressOf WriteEntries) Then
                    FilePath = dialog.FileName
                    ShowCaption()
                End If
            End Using
        End Sub
    End Class

    ''' <summary>
    ''' Template editor: Active, optional Solve For and the template text; Check Template previews
    ''' the selected template through the activity's checker.
    ''' </summary>
    Public MustInherit Class TemplateGridEditor
        Inherits GridListEditor

        ''' <summary>The Solve For choices in SolveFor order; Nothing when the templates have none.</summary>
        Protected Overridable ReadOnly Property SolveForChoices As String()
            Get
                ' Nothing here means no Solve For column, and templates are read and written
                ' without a solveFor attribute.
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Shared by every template editor, so their files differ only in the stored file type.
        ''' </summary>
        Protected Overrides ReadOnly Property ListName As String
            Get
                Return "Templates"
            End Get
        End Property

        ''' <summary>Shows the template in the activity's checker.</summary>
        Protected MustOverride Sub CheckTemplate(ByVal template As String, ByVal solveFor As Integer)

        Protected Sub New(ByVal templates As TCollection(Of WordProblemTemplate), ByVal filePath As String)
            MyBase.New(filePath)
            ' Assigned before OnLoad, in time for ListToGrid.
            ProblemTemplates = templates
            ButtonCheck.Visible = True
        End Sub

        Protected Overrides Sub SetUpColumns()
            AddCheckColumn("Active", "Active")
            ' The combo column exists only when SolveForChoices is not Nothing, and every later
            ' use of the "SolveFor" cell is guarded by the same test.
            If SolveForChoices IsNot Nothing Then
                Dim column As New DataGridViewComboBoxColumn With {.Name = "SolveFor", .HeaderText = "Solve For", .FillWeight = 25}
                column.Items.AddRange(SolveForChoices)
                Grid.Columns.Add(column)
            End If
            AddTextColumn("Template", "Template", 100)
        End Sub

        Private Function SolveForText(ByVal solveFor As Integer) As String
            ' An index outside the choices shows the first one; e.g. with three choices, 5 or -1
            ' shows choice 0.
            If solveFor >= 0 AndAlso solveFor < SolveForChoices.Length Then Return SolveForChoices(solveFor)
            Return SolveForChoices(0)
        End Function

        Private Function SolveForOf(ByVal row As DataGridViewRow) As Integer
            If SolveForChoices Is Nothing Then Return 0
            ' A cell that is empty or holds text not among the choices gives IndexOf -1, which
            ' Math.Max turns into 0.
            Return Math.Max(0, Array.IndexOf(SolveForChoices, CStr(row.Cells("SolveFor").Value)))
        End Function

        Protected Overrides Sub ListToGrid()
            For Each template As WordProblemTemplate In ProblemTemplates
                ' Rows.Add() returns the new row's index; cells are then set by column name
                ' because the Solve For column may be absent.
                Dim i As Integer = Grid.Rows.Add()
                Grid.Rows(i).Cells("Active").Value = template.Active
                If SolveForChoices IsNot Nothing Then Grid.Rows(i).Cells("SolveFor").Value = SolveForText(template.SolveFor)
                Grid.Rows(i).Cells("Template").Value = template.Text
            Next
        End Sub

        Protected Overrides Sub GridToList()
            Dim templates As New TCollection(Of WordProblemTemplate)
            For Each row As DataGridViewRow In DataRows("Template")
                ' If(..., False) turns a check cell never ticked, whose value is Nothing, into
                ' False; DataRows has already dropped templates with blank text.
                templates.Add(New WordProblemTemplate With {.Active = CBool(If(row.Cells("Active").Value, False)), .SolveFor = SolveForOf(row), .Text = CStr(row.Cells("Template").Value).Trim})
            Next
            ProblemTemplates = templates
        End Sub

        Protected Overrides Sub WriteEntries(ByVal writer As XmlWriter)
            ' The flag matches ReadList: editors with Solve For choices write and read the
            ' solveFor attribute, others neither.
            ProblemUtilities.WriteTemplates(writer, ProblemTemplates, SolveForChoices IsNot Nothing)
        End Sub

        Protected Overrides Sub ReadList(ByVal navigator As XPathNavigator)
            If SolveForChoices IsNot Nothing Then
                ProblemTemplates = ProblemUtilities.LoadTemplates2(navigator)
            Else
                ProblemTemplates = ProblemUtilities.LoadTemplates(navigator)
            End If
        End Sub

        Private Sub ButtonCheck_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonCheck.Click
            Dim row As DataGridViewRow = Grid.CurrentRow
            ' A missing current row, the new row or an empty Template cell shows a message instead
            ' of calling the checker.
            If row Is Nothing OrElse row.IsNewRow OrElse CStr(row.Cells("Template").Value) = String.Empty Then
                Utilities.ShowInfoMessage(Me, "There is no template text to check.")
                Return
            End If
            ' The Solve For index is read as GridToList reads it, so the preview matches what
            ' would be saved.
            CheckTemplate(CStr(row.Cells("Template").Value), SolveForOf(row))
        End Sub
    End Class

    ''' <summary>Names with their gender.</summary>
    Public Class ProblemNamesEditor
        Inherits GridListEditor

        Public Sub New(ByVal names As TCollection(Of ProblemName), ByVal filePath As String)
            MyBase.New(filePath)
            ' Set after MyBase.New and before OnLoad, which fills the grid from it.
            ProblemNames = names
        End Sub

        Protected Overrides ReadOnly Property Caption As String
            Get
                Return "Problem Names"
            End Get
        End Property
        Protected Overrides ReadOnly Property FileType As String
            Get
                Return "ProblemNames"
            End Get
        End Property
        Protected Overrides ReadOnly Property ListName As String
            Get
                Return "Names"
            End Get
        End Property

        Protected Overrides Sub SetUpColumns()
            AddCheckColumn("Active", "Active")
            AddTextColumn("Name", "Name", 60)
            Dim gender As New DataGridViewComboBoxColumn With {.Name = "Gender", .HeaderText = "Gender", .FillWeight = 28}
            gender.Items.AddRange("male", "female")
            Grid.Columns.Add(gender)
        End Sub

        Protected Overrides Sub ListToGrid()
            For Each item As ProblemName In ProblemNames
                ' Any gender but "female", in any letter case, shows as "male", so each cell holds
                ' one of the combo's two items; e.g. "FEMALE" shows "female" and an empty gender
                ' "male".
                Grid.Rows.Add(item.Active, item.Name, If(String.Equals(item.Gender, "female", StringComparison.OrdinalIgnoreCase), "female", "male"))
            Next
        End Sub

        Protected Overrides Sub GridToList()
            Dim names As New TCollection(Of ProblemName)
            For Each row As DataGridViewRow In DataRows("Name")
                Dim item As New ProblemName
                ' Index is the row's position in the new list, so after deletions the indexes run
                ' 0, 1, 2 again.
                item.Index = names.Count
                item.Active = CBool(If(row.Cells("Active").Value, False))
                item.Name = CStr(row.Cells("Name").Value).Trim
                ' A row whose gender was never chosen is saved as male.
                item.Gender = If(CStr(row.Cells("Gender").Value), "male")
                ' Run after Gender is set, the same order LoadNames and MakeName use.
                item.SetPronouns()
                names.Add(item)
            Next
            ProblemNames = names
        End Sub

        Protected Overrides Sub WriteEntries(ByVal writer As XmlWriter)
            For Each item As ProblemName In ProblemNames
                item.WriteXml(writer)
            Next
        End Sub

        Protected Overrides Sub ReadList(ByVal navigator As XPathNavigator)
            ' FileOf turns the navigator back into a path so LoadNames reopens the same file;
            ' LoadNames itself falls back to the default names if it cannot read it.
            ProblemNames = ProblemUtilities.LoadNames(FileOf(navigator))
        End Sub
    End Class

    ''' <summary>Objects with their singular and plural.</summary>
    Public Class ProblemObjects1Editor
        Inherits GridListEditor

        Public Sub New(ByVal objects As TCollection(Of ProblemObject), ByVal filePath As String)
            MyBase.New(filePath)
            ProblemObjects = objects
        End Sub

        Protected Overrides ReadOnly Property Caption As String
            Get
                Return "Problem Objects"
            End Get
        End Property
        Protected Overrides ReadOnly Property FileType As String
            Get
                Return "ProblemObjects"
            End Get
        End Property
        Protected Overrides ReadOnly Property ListName As String
            Get
                Return "Objects"
            End Get
        End Property

        Protected Overrides Sub SetUpColumns()
            AddCheckColumn("Active", "Active")
            AddTextColumn("Singular", "Singular", 44)
            AddTextColumn("Plural", "Plural", 44)
        End Sub

        Protected Overrides Sub ListToGrid()
            For Each item As ProblemObject In ProblemObjects
                Grid.Rows.Add(item.Active, item.Singular, item.Plural)
            Next
        End Sub

        Protected Overrides Sub GridToList()
            Dim objects As New TCollection(Of ProblemObject)
            For Each row As DataGridViewRow In DataRows("Singular")
                Dim plural As String = CStr(row.Cells("Plural").Value)
                ' A blank plural becomes the trimmed singular plus "s", e.g. "pencil" gives
                ' "pencils"; irregular plurals such as "shelves" must be typed in.
                If plural Is Nothing OrElse plural.Trim = String.Empty Then plural = CStr(row.Cells("Singular").Value).Trim & "s"
                ' Index counts the objects already added, so it is the position in the new list.
                objects.Add(New ProblemObject With {.Index = objects.Count, .Active = CBool(If(row.Cells("Active").Value, False)), .Singular = CStr(row.Cells("Singular").Value).Trim, .Plural = plural.Trim})
            Next
            ProblemObjects = objects
        End Sub

        Protected Overrides Sub WriteEntries(ByVal writer As XmlWriter)
            For Each item As ProblemObject In ProblemObjects
                item.WriteXml(writer)
            Next
        End Sub

        Protected Overrides Sub ReadList(ByVal navigator As XPathNavigator)
            ProblemObjects = ProblemUtilities.LoadObjects(FileOf(navigator))
        End Sub
    End Class

    Friend Module GridListEditorUtilities
        ''' <summary>The path of the file an opened navigator was read from.</summary>
        Public Function FileOf(ByVal navigator As XPathNavigator) As String
            ' BaseURI is a URI; LocalPath turns a file URI back into a file system path, undoing
            ' escapes such as %20 for a space.
            Return New Uri(navigator.BaseURI).LocalPath
        End Function
    End Module
End Namespace

Namespace ConsumerMath
    ''' <summary>Shopping items with their price range.</summary>
    Public Class ShoppingItemsEditor
        Inherits WordProblems.GridListEditor

        Public Sub New(ByVal items As MyCollections.TCollection(Of ShoppingItem), ByVal filePath As String)
            MyBase.New(filePath)
            ProblemShoppingItems = items
        End Sub

        ''' <summary>
        ''' Callers read the edited list here after OK; it returns the same property that GridToList
        ''' replaces.
        ''' </summary>
        Public ReadOnly Property ShoppingItems As MyCollections.TCollection(Of ShoppingItem)
            Get
                Return ProblemShoppingItems
            End Get
        End Property

        Protected Overrides ReadOnly Property Caption As String
            Get
                Return "Shopping Items"
            End Get
        End Property
        Protected Overrides ReadOnly Property FileType As String
            Get
                Return "ShoppingItems"
            End Get
        End Property
        Protected Overrides ReadOnly Property ListName As String
            Get
                ' The same text as FileType; LoadShoppingItems looks for this element when it
                ' reads the file.
                Return "ShoppingItems"
            End Get
        End Property

        Protected Overrides Sub SetUpColumns()
            AddCheckColumn("Active", "Active")
            AddTextColumn("Singular", "Singular", 30)
            AddTextColumn("Plural", "Plural", 30)
            ' Prices are plain text columns and are parsed only in GridToList.
            AddTextColumn("LowPrice", "Low Price", 14)
            AddTextColumn("HighPrice", "High Price", 14)
        End Sub

        Protected Overrides Sub ListToGrid()
            For Each item As ShoppingItem In ProblemShoppingItems
                ' Prices are formatted in the current culture, which Decimal.TryParse in
                ' GridToList also uses, so a shown value reads back the same.
                Grid.Rows.Add(item.Active, item.Singular, item.Plural, item.LowPrice.ToString(Globalization.CultureInfo.CurrentCulture), item.HighPrice.ToString(Globalization.CultureInfo.CurrentCulture))
            Next
        End Sub

        Protected Overrides Sub GridToList()
            Dim items As New MyCollections.TCollection(Of ShoppingItem)
            For Each row As Windows.Forms.DataGridViewRow In DataRows("Singular")
                Dim item As New ShoppingItem
                item.Active = CBool(If(row.Cells("Active").Value, False))
                item.Singular = CStr(row.Cells("Singular").Value).Trim
                ' A plural cell still Nothing gets the singular plus "s", e.g. "notebook" gives
                ' "notebooks"; any text present is kept, trimmed.
                item.Plural = If(CStr(row.Cells("Plural").Value), item.Singular & "s").Trim
                ' A price that does not parse becomes 0, since TryParse sets its output to zero on
                ' failure.
                Decimal.TryParse(CStr(row.Cells("LowPrice").Value), item.LowPrice)
                Decimal.TryParse(CStr(row.Cells("HighPrice").Value), item.HighPrice)
                ' Keeps the range ordered; e.g. low 5 with high 3 becomes 5 to 5, and an unparsed
                ' high price of 0 is raised to the low one.
                If item.HighPrice < item.LowPrice Then item.HighPrice = item.LowPrice
                ' The unit price starts at the low price, as in GetDefaultShoppingItems;
                ' GetActiveShoppingItems sets the working price later.
                item.UnitPrice = item.LowPrice
                items.Add(item)
            Next
            ProblemShoppingItems = items
        End Sub

        Protected Overrides Sub WriteEntries(ByVal writer As Xml.XmlWriter)
            For Each item As ShoppingItem In ProblemShoppingItems
                item.WriteXml(writer)
            Next
        End Sub

        Protected Overrides Sub ReadList(ByVal navigator As Xml.XPath.XPathNavigator)
            ' Like the names and objects editors, this reopens the file by path through FileOf.
            ProblemShoppingItems = WordProblems.ProblemUtilities.LoadShoppingItems(WordProblems.FileOf(navigator))
        End Sub
    End Class
End Namespace
