Imports System.Drawing.Printing
Imports System.Reflection

''' <summary>
''' Base of the small document dialogs: controls stacked top to bottom, OK and Cancel at the foot.
''' </summary>
Public Class FormDocumentDialog
    Inherits Form

    ''' <summary>
    ''' Vertical cursor for the next control, starting 12 pixels below the top of the client area.
    ''' AddControl moves it down past each control it places, and AddButtons uses it both to place
    ''' the button row and to set the final height of the form.
    ''' </summary>
    Private _nextTop As Integer = 12

    ''' <summary>
    ''' The client width of 380 is the width AddControl stretches controls to, so a subclass that
    ''' wants another width must set ClientSize before its first AddControl call, as FormGlobalFont
    ''' does. The height of 100 is only temporary, because AddButtons replaces it.
    ''' </summary>
    Public Sub New()
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        Font = SystemFonts.MessageBoxFont
        ClientSize = New Size(380, 100)
    End Sub

    ''' <summary>
    ''' With a caption, the label goes at x = 12 and the control starts at x = 150, or 6 pixels past
    ''' the label's right edge if the label is wider. The control then stretches to 12 pixels short
    ''' of the right edge. For example, with a width of 380 and a label ending at 120, the control
    ''' sits at 150 and is 380 - 150 - 12 = 218 wide. Without a caption, the control starts at x =
    ''' 12.
    ''' </summary>
    Protected Function AddControl(caption As String, control As Control) As Control
        If caption <> String.Empty Then
            ' The label sits 3 pixels lower than the control so that its text lines up with the
            ' text inside the control.
            Dim label As New Label With {.Text = caption, .AutoSize = True, .Location = New Point(12, _nextTop + 3)}
            Controls.Add(label)
            Dim left As Integer = Math.Max(150, label.Right + 6)
            control.Location = New Point(left, _nextTop)
            control.Width = ClientSize.Width - left - 12
        Else
            control.Location = New Point(12, _nextTop)
            ' A caption-less control keeps its own width unless that width is under 10. The
            ' picture boxes are sized at 155 or 200, so they stay as they are, while a narrower
            ' control is stretched to 380 - 24 = 356.
            If control.Width < 10 Then control.Width = ClientSize.Width - 24
        End If
        Controls.Add(control)
        ' Leaves an 8-pixel gap before the next control, so controls appear in the order they are
        ' added.
        _nextTop += control.Height + 8
        Return control
    End Function

    ''' <summary>
    ''' Must come after every AddControl call, because it reads the final cursor. With _nextTop at
    ''' 200, both buttons sit at y = 204 and the client height becomes 240. With default 75-pixel
    ''' buttons and a width of 380, OK spans 206 to 281 and Cancel spans 290 to 365.
    ''' </summary>
    Protected Sub AddButtons()
        Dim ok As New Button With {.Text = "OK", .Location = New Point(ClientSize.Width - 174, _nextTop + 4)}
        ' Cancel closes the form through its own DialogResult and never runs AcceptValues. OK has
        ' no DialogResult, so whether it closes the form depends on ButtonOK_Click.
        Dim cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(ClientSize.Width - 90, _nextTop + 4)}
        AddHandler ok.Click, AddressOf ButtonOK_Click
        Controls.Add(ok)
        Controls.Add(cancel)
        ' Enter triggers the OK button's click and so passes through the same validation; Escape
        ' acts as Cancel.
        AcceptButton = ok
        CancelButton = cancel
        ClientSize = New Size(ClientSize.Width, _nextTop + 40)
    End Sub

    ''' <summary>
    ''' Called before OK closes the dialog; False keeps it open.
    ''' </summary>
    Protected Overridable Function AcceptValues() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Setting DialogResult closes a modal form. When AcceptValues returns False, the result is
    ''' left unset and the dialog stays open with the user's input intact.
    ''' </summary>
    Private Sub ButtonOK_Click(sender As Object, e As System.EventArgs)
        If AcceptValues() Then DialogResult = DialogResult.OK
    End Sub

End Class

''' <summary>
''' Names a document saved as a template, showing its first page.
''' </summary>
Public Class FormAddTemplate
    Inherits FormDocumentDialog

    ''' <summary>
    ''' Zoom mode keeps the page's proportions inside the 155 by 200 box. The box is wider than 10,
    ''' so AddControl keeps its width.
    ''' </summary>
    Public ReadOnly Property PictureBox As New PictureBox With {.Size = New Size(155, 200), .SizeMode = PictureBoxSizeMode.Zoom, .BorderStyle = BorderStyle.FixedSingle}
    Public ReadOnly Property TextBoxName As New TextBox

    Public Sub New()
        Text = "Save As Template"
        AddControl(String.Empty, PictureBox)
        AddControl("Template name:", TextBoxName)
        AddButtons()
    End Sub

    Protected Overrides Function AcceptValues() As Boolean
        ' OK closes the dialog only when the typed name passes the file-name check.
        Return FileNameIsValid(TextBoxName.Text)
    End Function

    ''' <summary>
    ''' Rejects a name that is empty or only whitespace, or that contains any character from
    ''' Path.GetInvalidFileNameChars, and shows a warning each time it rejects one. Trimming is used
    ''' only for the emptiness test, so "  a" passes with its spaces kept. It is Shared so that
    ''' FormAddDesignObject can apply the same rule.
    ''' </summary>
    Friend Shared Function FileNameIsValid(name As String) As Boolean
        If name.Trim() = String.Empty OrElse name.IndexOfAny(IO.Path.GetInvalidFileNameChars()) >= 0 Then
            Utilities.ShowWarningMessage("Enter a name that can be used as a file name.")
            Return False
        End If
        Return True
    End Function

End Class

''' <summary>
''' Names a section saved as a design group, showing its thumbnail.
''' </summary>
Public Class FormAddDesignObject
    Inherits FormDocumentDialog

    Public ReadOnly Property PictureBoxThumbnail As New PictureBox With {.Size = New Size(200, 200), .SizeMode = PictureBoxSizeMode.Zoom, .BorderStyle = BorderStyle.FixedSingle}
    Public ReadOnly Property TextBoxName As New TextBox

    Public Sub New()
        Text = "Save Design Group"
        AddControl(String.Empty, PictureBoxThumbnail)
        AddControl("Design group name:", TextBoxName)
        AddButtons()
    End Sub

    Protected Overrides Function AcceptValues() As Boolean
        ' Design group names follow the same file-name rule as template names.
        Return FormAddTemplate.FileNameIsValid(TextBoxName.Text)
    End Function

End Class

''' <summary>
''' Edits the default document fonts and picks the document parts the new fonts are applied to.
''' </summary>
Public Class FormGlobalFont
    Inherits FormDocumentDialog

    ''' <summary>
    ''' Must be assigned before the form is shown, because OnLoad clones it.
    ''' </summary>
    Public Property CurrentDefaultFonts As DocumentFonts
    ''' <summary>
    ''' The clone that the property grid edits. Changes in the grid land here, so
    ''' CurrentDefaultFonts is untouched when the user cancels.
    ''' </summary>
    Public Property NewDefaultFonts As DocumentFonts
    ''' <summary>
    ''' Assigned only when OK is accepted; after Cancel it keeps whatever value it had before.
    ''' </summary>
    Public Property MyGlobalFontApplies As GlobalFontApplies

    Private ReadOnly _grid As New PropertyGrid With {.Height = 260, .ToolbarVisible = False, .HelpVisible = False}
    Private ReadOnly _parts As New CheckedListBox With {.Height = 160, .CheckOnClick = True}

    Public Sub New()
        Text = "Global Fonts"
        ' Widened before any AddControl call so that the full-width grid and list use 460 - 24 =
        ' 436.
        ClientSize = New Size(460, 100)
        AddControl(String.Empty, _grid)
        AddControl(String.Empty, New Label With {.Text = "Apply the fonts to:", .AutoSize = True})
        AddControl(String.Empty, _parts)
        ' The list shows the property names of GlobalFontApplies, found by reflection.
        ' AcceptValues maps the checked names back to properties by name, so each of these
        ' properties must accept True.
        For Each part As PropertyInfo In GetType(GlobalFontApplies).GetProperties()
            _parts.Items.Add(part.Name)
        Next
        AddButtons()
    End Sub

    Protected Overrides Sub OnLoad(e As System.EventArgs)
        ' Runs on load rather than in the constructor because the caller assigns
        ' CurrentDefaultFonts after construction.
        NewDefaultFonts = DirectCast(CurrentDefaultFonts.Clone(), DocumentFonts)
        _grid.SelectedObject = NewDefaultFonts
        MyBase.OnLoad(e)
    End Sub

    Protected Overrides Function AcceptValues() As Boolean
        ' A fresh instance on every accept, so checks from an earlier accept never carry over.
        ' Parts left unchecked keep the values that a new GlobalFontApplies has.
        MyGlobalFontApplies = New GlobalFontApplies
        For Each part As String In _parts.CheckedItems
            GetType(GlobalFontApplies).GetProperty(part).SetValue(MyGlobalFontApplies, True)
        Next
        Return True
    End Function

End Class

''' <summary>
''' Chooses the printer, the pages, the copies of the document and of the answer key, collation
''' and regeneration between copies. A printer change is reported through OnPrinterChanged.
''' </summary>
Public Class FormPrintDialog
    Inherits FormDocumentDialog

    ''' <summary>
    ''' Raised only when the user picks a printer after PrepareDialog has finished. It carries
    ''' MyPrinterSettings with the new PrinterName.
    ''' </summary>
    Public Event OnPrinterChanged As EventHandler(Of PrinterChangeEventArgs)

    ''' <summary>
    ''' Built by PrepareDialog as a copy of the document's settings. AcceptValues writes FromPage
    ''' and ToPage into it.
    ''' </summary>
    Public Property MyPrinterSettings As PrinterSettings

    Public ReadOnly Property RadDropDownListPages As New Telerik.WinControls.UI.RadDropDownList With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Public ReadOnly Property RadDropDownListCollating As New Telerik.WinControls.UI.RadDropDownList With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Public ReadOnly Property RadCheckBoxRegenerate As New Telerik.WinControls.UI.RadCheckBox With {.Text = "Regenerate exercises between copies", .AutoSize = True}

    Private ReadOnly _printers As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Private ReadOnly _fromPage As New NumericUpDown With {.Minimum = 1}
    Private ReadOnly _toPage As New NumericUpDown With {.Minimum = 1}
    ''' <summary>
    ''' A minimum of 0 lets the user print answer keys without documents, or documents without
    ''' answer keys.
    ''' </summary>
    Private ReadOnly _documentCopies As New NumericUpDown With {.Minimum = 0, .Maximum = 999, .Value = 1}
    Private ReadOnly _answerKeyCopies As New NumericUpDown With {.Minimum = 0, .Maximum = 999, .Value = 1}
    Private _currentPage As Integer = 1
    ''' <summary>
    ''' True while PrepareDialog fills the printer list, so that its own selection does not raise
    ''' OnPrinterChanged.
    ''' </summary>
    Private _preparing As Boolean

    Public ReadOnly Property DocumentCopies As Integer
        Get
            Return CInt(_documentCopies.Value)
        End Get
    End Property

    Public ReadOnly Property AnswerKeyCopies As Integer
        Get
            Return CInt(_answerKeyCopies.Value)
        End Get
    End Property

    Public Sub New()
        Text = "Print"
        AddControl("Printer:", _printers)
        AddControl("Pages:", RadDropDownListPages)
        AddControl("From page:", _fromPage)
        AddControl("To page:", _toPage)
        AddControl("Document copies:", _documentCopies)
        AddControl("Answer key copies:", _answerKeyCopies)
        AddControl("Copies:", RadDropDownListCollating)
        AddControl(String.Empty, RadCheckBoxRegenerate)
        ' Items 3 and 4 are the even and odd pages, which the document's print job steps by two.
        RadDropDownListPages.Items.AddRange(New Object() {"All pages", "Current page", "Page range", "Even pages", "Odd pages"})
        RadDropDownListCollating.Items.AddRange(New Object() {"Collated", "Uncollated"})
        AddButtons()
        AddHandler _printers.SelectedIndexChanged, AddressOf Printers_SelectedIndexChanged
        AddHandler RadDropDownListPages.SelectedIndexChanged, AddressOf Pages_SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Takes a copy of the document's printer settings; the pages run from its MinimumPage to
    ''' MaximumPage.
    ''' </summary>
    Public Sub PrepareDialog(document As PrintDocument, currentPage As Integer)
        ' Must be called before the dialog is shown, since AcceptValues and the printer handler
        ' both use MyPrinterSettings. The document's margins, paper size and orientation are
        ' copied into the clone so that the dialog works on one object and the document stays
        ' unchanged.
        If document Is Nothing Then Throw New ArgumentNullException(NameOf(document))
        _preparing = True
        MyPrinterSettings = DirectCast(document.PrinterSettings.Clone(), PrinterSettings)
        MyPrinterSettings.DefaultPageSettings.Margins = DirectCast(document.DefaultPageSettings.Margins.Clone(), Margins)
        MyPrinterSettings.DefaultPageSettings.PaperSize = document.DefaultPageSettings.PaperSize
        MyPrinterSettings.DefaultPageSettings.Landscape = document.DefaultPageSettings.Landscape
        _currentPage = currentPage
        _printers.Items.Clear()
        For Each printerName As String In PrinterSettings.InstalledPrinters
            _printers.Items.Add(printerName)
        Next
        _printers.SelectedItem = MyPrinterSettings.PrinterName
        ' Math.Max keeps the range at least 1, matching the Minimum of the page boxes. A document
        ' with MaximumPage 7 gives a range of 1 to 7; one with 0 gives 1 to 1.
        _fromPage.Maximum = Math.Max(1, document.PrinterSettings.MaximumPage)
        _toPage.Maximum = _fromPage.Maximum
        _fromPage.Value = 1
        _toPage.Value = _toPage.Maximum
        ' Index 0 is All pages. The range boxes are enabled only while index 2 is selected.
        RadDropDownListPages.SelectedIndex = 0
        RadDropDownListCollating.SelectedIndex = 0
        _preparing = False
    End Sub

    Private Sub Printers_SelectedIndexChanged(sender As Object, e As System.EventArgs)
        ' Skips selections made by PrepareDialog itself and the empty selection left when the list
        ' is cleared.
        If _preparing OrElse _printers.SelectedItem Is Nothing Then Return
        MyPrinterSettings.PrinterName = CStr(_printers.SelectedItem)
        RaiseEvent OnPrinterChanged(Me, New PrinterChangeEventArgs(MyPrinterSettings))
    End Sub

    Private Sub Pages_SelectedIndexChanged(sender As Object, e As System.EventArgs)
        Dim isRange As Boolean = RadDropDownListPages.SelectedIndex = 2
        _fromPage.Enabled = isRange
        _toPage.Enabled = isRange
    End Sub

    Protected Overrides Function AcceptValues() As Boolean
        ' The last page is the document's MaximumPage, or 1 as fixed in PrepareDialog.
        Dim lastPage As Integer = CInt(_toPage.Maximum)
        Select Case RadDropDownListPages.SelectedIndex
            Case 1
                MyPrinterSettings.FromPage = _currentPage
                MyPrinterSettings.ToPage = _currentPage
            Case 2
                ' A range whose first and last page are equal is allowed; only a reversed range is
                ' refused.
                If _fromPage.Value > _toPage.Value Then
                    Utilities.ShowWarningMessage("The first page must not come after the last page.")
                    Return False
                End If
                MyPrinterSettings.FromPage = CInt(_fromPage.Value)
                MyPrinterSettings.ToPage = CInt(_toPage.Value)
            Case 3
                ' Even pages start at page 2, or at page 1 for a one-page document. With 7 pages
                ' the range is 2 to 7, and stepping by two prints 2, 4 and 6.
                MyPrinterSettings.FromPage = Math.Min(2, lastPage)
                MyPrinterSettings.ToPage = lastPage
            ' All pages, Odd pages and no selection all give 1 to lastPage. Only the public
            ' RadDropDownListPages.SelectedIndex tells All and Odd apart; with 7 pages, Odd prints
            ' 1, 3, 5 and 7.
            Case Else
                MyPrinterSettings.FromPage = 1
                MyPrinterSettings.ToPage = lastPage
        End Select
        Return True
    End Function

End Class
