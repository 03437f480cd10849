Imports System.Windows.Forms
Imports DevComponents.DotNetBar
Imports ZallaLor.AYTRichTextBoxPrintControl
Imports ZallaLor.MathResourceStudio7.MyCollections

Namespace CustomWordProblems

    ''' <summary>
    ''' The editor's commands: the collection (new, open, save, save as, defaults), the item buttons
    ''' (active, preview, delete), the tag buttons that write into the current text box, the edit
    ''' menu and the preview of a template.
    ''' </summary>
    Partial Public Class WordProblemsTemplateEditor

        ''' <summary>
        ''' Open checks FileType with DataFileTypeIsMatch and searches for ListName, while
        ''' SaveCollection writes both. Changing either string stops existing files from opening.
        ''' </summary>
        Private Const FileType As String = "CustomWordProblemTemplates"
        Private Const ListName As String = "WordProblemTemplates"
        Private Const Caption As String = "Custom Word Problem Templates"

#Region "Collection"

        ''' <summary>
        ''' Only the question boxes are tested, which matches DisplayToCollection: a row with a
        ''' formula but a blank question is not kept.
        ''' </summary>
        Private Function AtLeastOneItemExists() As Boolean
            For Each box As RichTextBoxControl In m_arrayTemplateTextBox
                If box.Text.Trim <> String.Empty Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' A checked active button means inactive, so Not Checked selects active rows. The result
        ''' is True when some non-blank row is active.
        ''' </summary>
        Private Function AtLeastOneItemActive() As Boolean
            For i As Integer = 0 To m_arrayTemplateTextBox.Count - 1
                If m_arrayTemplateTextBox(i).Text.Trim <> String.Empty AndAlso Not m_arrayButtonActive(i).Checked Then Return True
            Next
            Return False
        End Function

        ''' <summary>True when nothing is unsaved, the user saves, or the user discards the changes.</summary>
        Private Function OkToClose() As Boolean
            ' The result tells the caller whether it may replace the current collection. Save can
            ' return False (dialog cancelled or no items), and that keeps the collection open.
            If Not m_documentIsChanged Then Return True
            Select Case Utilities.ShowQuestionMessageYesNoCancel(Me, My.Resources.MessageSaveChangesToCollection)
                Case DialogResult.Yes
                    Return Save()
                Case DialogResult.No
                    Return True
                Case Else
                    Return False
            End Select
        End Function

        ''' <summary>
        ''' The changed flag is cleared last so that any change mark raised while
        ''' CollectionToDisplay fills the boxes does not survive. A freshly shown collection
        ''' therefore counts as unsaved-free.
        ''' </summary>
        Private Sub ShowCollection(ByVal templates As TCollection(Of WordProblemTemplate), ByVal path As String)
            _problemTemplates = templates
            FilePath = path
            If FilePath <> String.Empty Then
                Me.Text = Caption & ":  " & System.IO.Path.GetFileName(FilePath)
            Else
                ' An empty path arrives from NewCollection and ReloadDefault. A later Save then
                ' goes to SaveAs.
                Me.Text = Caption & ":  default templates"
            End If
            CollectionToDisplay()
            DocumentIsChanged(False)
        End Sub

        Private Sub NewCollection()
            If Not OkToClose() Then Return
            ShowCollection(New TCollection(Of WordProblemTemplate), String.Empty)
            ' New collections also have an empty path, so the default-templates title
            ' ShowCollection set is replaced with the bare caption.
            Me.Text = Caption
        End Sub

        Private Sub ReloadDefault()
            If Not OkToClose() Then Return
            ShowCollection(WordProblemsUtilities.GetDefaultTemplates(), String.Empty)
        End Sub

        Private Sub Open()
            If Not OkToClose() Then Return
            Using dialog As New OpenFileDialog With {.Filter = Caption & " (*.xml)|*.xml", .InitialDirectory = FileUtilities.AcquireDataDirectory}
                If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
                Dim document As System.Xml.XmlDocument = XmlUtilities.GetNewXmlDocumentForRead(dialog.FileName)
                ' If the file cannot be read into a document, the current collection and path stay
                ' as they were.
                If document Is Nothing Then Return
                Dim navigator As System.Xml.XPath.XPathNavigator = document.CreateNavigator
                If Not XmlUtilities.DataFileTypeIsMatch(navigator, FileType) Then
                    Utilities.ShowWarningMessage("The problem templates file cannot be opened. The file may be damaged or is not a custom word problem templates file.")
                    Return
                End If
                ' The same reading as MyWordProblems.Load.
                Dim iterator As System.Xml.XPath.XPathNodeIterator = navigator.SelectDescendants(ListName, "http://www.zallalor.com", True)
                iterator.MoveNext()
                Dim templates As New TCollection(Of WordProblemTemplate)
                templates.ReadXml(iterator, ListName, "CustomWordProblems.WordProblemTemplate")
                ' ShowCollection runs only after the type check and the read, so a rejected file
                ' leaves the shown collection untouched.
                ShowCollection(templates, dialog.FileName)
            End Using
        End Sub

        Private Function Save() As Boolean
            ' When every question is blank this returns False with no message. The ribbon handlers
            ' show their message before calling, but OkToClose does not.
            If Not AtLeastOneItemExists() Then Return False
            If FilePath = String.Empty Then Return SaveAs()
            Return SaveCollection(FilePath)
        End Function

        Private Function SaveAs() As Boolean
            Using dialog As New SaveFileDialog With {.Filter = Caption & " (*.xml)|*.xml", .DefaultExt = ".xml", .AddExtension = True, .OverwritePrompt = True,
                                                      .FileName = "custom word problem templates", .InitialDirectory = FileUtilities.AcquireDataDirectory}
                If dialog.ShowDialog(Me) <> DialogResult.OK Then Return False
                ' FilePath and the title change only after a successful write, so a failed write
                ' keeps the previous path.
                If Not SaveCollection(dialog.FileName) Then Return False
                FilePath = dialog.FileName
                Me.Text = Caption & ":  " & System.IO.Path.GetFileName(FilePath)
                Return True
            End Using
        End Function

        Private Function SaveCollection(ByVal path As String) As Boolean
            ' The rows are copied into _problemTemplates first, so the file holds what is on
            ' screen, minus rows with blank questions. The rows themselves are not rebuilt here.
            DisplayToCollection()
            ' The lambda writes the entries inside the list SaveList creates. The changed flag is
            ' cleared only when SaveList reports success.
            If Not WordProblems.ProblemUtilities.SaveList(path, FileType, ListName, Sub(writer) _problemTemplates.WriteXml(writer, ListName)) Then Return False
            DocumentIsChanged(False)
            Return True
        End Function

#End Region

#Region "Item buttons"

        Private Sub ButtonActiveClick(ByVal sender As Object, ByVal e As EventArgs)
            ' The toggle only marks the change; the active state is read from Checked when the
            ' collection is next built.
            DocumentIsChanged(True)
        End Sub

        Private Sub ButtonViewClick(ByVal sender As Object, ByVal e As EventArgs)
            ' The index is found by reference in the list rather than taken from the button's Tag.
            ' It therefore stays right after rows above it are removed and the lists shift.
            Dim index As Integer = m_arrayButtonView.IndexOf(CType(sender, ButtonX))
            If index < 0 Then Return
            ShowPreview(m_arrayTemplateTextBox(index).Text, m_arrayFormulaTextBox(index).Text, m_arrayAnswerTextBox(index).Text)
        End Sub

        ''' <summary>Blanks the item and redisplays the collection, which leaves out blank items.</summary>
        Private Sub ButtonDeleteClick(ByVal sender As Object, ByVal e As EventArgs)
            Dim index As Integer = m_arrayButtonDelete.IndexOf(CType(sender, ButtonX))
            If index < 0 Then Return
            ' A blank question makes DisplayToCollection drop the row, and CollectionToDisplay
            ' then rebuilds and renumbers all rows. Deleting row 2 of 3 leaves two rows numbered 1
            ' and 2; deleting the only row leaves one blank row.
            m_arrayTemplateTextBox(index).Text = String.Empty
            DisplayToCollection()
            CollectionToDisplay()
            DocumentIsChanged(True)
        End Sub

        Private Sub ButtonCheckTemplate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonCheckTemplate.Click
            ' This previews the input boxes above the list, not a listed row.
            ShowPreview(TextBoxTemplate.Text, TextBoxFormula.Text, TextBoxAnswer.Text)
        End Sub

        ''' <summary>Generates one problem from the template, as the exercise set does, and shows it.</summary>
        Private Sub ShowPreview(ByVal question As String, ByVal formula As String, ByVal answer As String)
            If question.Trim = String.Empty Then
                Utilities.ShowInfoMessage(Me, "There is no template text to check.")
                Return
            End If
            Dim template As New WordProblemTemplate
            template.Active = True
            template.QuestionTemplate = question
            template.Formula = formula
            template.AnswerTemplate = answer
            Dim preview As New MyWordProblems
            ' The preview has a single template, so the one generated problem comes from it.
            preview.ProblemTemplates = New TCollection(Of WordProblemTemplate) From {template}
            ' Names, objects, number format and the fractional-answer setting are the editor's
            ' current ones, so the preview uses the same settings.
            preview.ProblemNames = ProblemNames
            preview.ProblemObjects1 = ProblemObjects1
            preview.ProblemObjects2 = ProblemObjects2
            preview.NumberFormat = NumberFormat
            preview.FavorNonFractionalAnswers = FavorNonFractionalAnswers
            preview.NumberOfExercises = 1
            preview.GenerateNewData()
            ' If generation yields no value set, nothing is shown.
            If preview.ValueSets.Count = 0 Then Return
            Utilities.ShowInfoMessage(Me, preview.ValueSets(0).QuestionText & vbCrLf & vbCrLf & "Answer: " & preview.ValueSets(0).AnswerText)
        End Sub

#End Region

#Region "Tag buttons and text boxes"

        Private Sub InsertTag(ByVal tag As String)
            ' With no box focused yet, tags go into the template input box.
            If CurrentRichTextBox Is Nothing Then CurrentRichTextBox = TextBoxTemplate
            ' Setting SelectedText replaces the selection, or inserts at the caret when nothing is
            ' selected.
            CurrentRichTextBox.SelectedText = tag
            CurrentRichTextBox.Focus()
        End Sub

        Private Sub TagButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonObject1.Click, ButtonObject2.Click, ButtonName.Click, ButtonNameMale.Click,
            ButtonNameFemale.Click, ButtonFixedValue.Click, ButtonAddition.Click, ButtonSubtraction.Click, ButtonMultiplication.Click, ButtonDivision.Click,
            ButtonParenthesisLeft.Click, ButtonParenthesisRight.Click, ButtonBracketLeft.Click, ButtonBracketRight.Click, ButtonPi.Click, ButtonExponent.Click,
            ButtonAnswerObject1.Click, ButtonAnswerObject2.Click, ButtonAnswerName.Click, ButtonAnswerNameMale.Click, ButtonAnswerNameFemale.Click
            ' The button's caption is the text inserted, so changing a caption changes the tag.
            InsertTag(CType(sender, ButtonX).Text)
        End Sub

        ''' <summary>Inserts the next number tag, e.g. "&lt;num2(3:15)&gt;", with the range the user enters.</summary>
        Private Sub ButtonNumber_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonNumber.Click
            Using editor As New WordProblemsNumberEditor
                If editor.ShowDialog(Me) <> DialogResult.OK Then Return
                ' The tag number counts "<num" plus a digit in TextBoxTemplate only, wherever the
                ' tag goes. With "<num1(1:10)>" and "<num2(3:15)>" present there are 2 matches, so
                ' "<num3(low:high)>" is inserted. The range text is used as typed, trimmed.
                Dim index As Integer = System.Text.RegularExpressions.Regex.Matches(TextBoxTemplate.Text, "<num\d").Count + 1
                InsertTag("<num" & index & "(" & editor.TextBoxLowRange.Text.Trim & ":" & editor.TextBoxHighRange.Text.Trim & ")>")
            End Using
        End Sub

        ''' <summary>Inserts the formula's next number tag, e.g. "&lt;num2&gt;" for the question's "&lt;num2(3:15)&gt;".</summary>
        Private Sub ButtonFormulaNum_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonFormulaNum.Click
            ' The formula counts its own tags, so "<num1>+<num2>" gets "<num3>" next, matching the
            ' question's third number tag.
            InsertTag("<num" & (System.Text.RegularExpressions.Regex.Matches(TextBoxFormula.Text, "<num\d").Count + 1) & ">")
        End Sub

        ''' <summary>Inserts the answer tag with the decimal places the user enters, e.g. "&lt;ans(0:2)&gt;".</summary>
        Private Sub ButtonAnswer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonAnswer.Click
            Using editor As New WordProblemsAnswerEditor
                If editor.ShowDialog(Me) <> DialogResult.OK Then Return
                ' The minimum and maximum decimal places come from the two integer inputs in that
                ' order.
                InsertTag("<ans(" & editor.IntegerInputMinDecimals.Value & ":" & editor.IntegerInputMaxDecimals.Value & ")>")
            End Using
        End Sub

        Private Sub RichTextBoxEnter(ByVal sender As Object, ByVal e As EventArgs)
            ' The box set here is the one the tag buttons, paste and the edit menu act on.
            CurrentRichTextBox = CType(sender, RichTextBoxControl)
        End Sub

        Private Sub TextBoxFormulaAnswer_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles TextBoxFormula.Enter, TextBoxAnswer.Enter
            CurrentRichTextBox = CType(sender, RichTextBoxControl)
        End Sub

        ''' <summary>Editing the text of a listed item changes the collection.</summary>
        Private Sub _currentRichTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _currentRichTextBox.TextChanged
            ' Only row boxes mark the document changed. The input boxes above the list are not
            ' part of the collection until Add copies them in.
            If m_arrayTemplateTextBox.Contains(_currentRichTextBox) OrElse m_arrayFormulaTextBox.Contains(_currentRichTextBox) OrElse m_arrayAnswerTextBox.Contains(_currentRichTextBox) Then
                DocumentIsChanged(True)
            End If
        End Sub

        ''' <summary>Ctrl+V pastes the clipboard's text without its formatting, as the Paste menu item does.</summary>
        Private Sub _currentRichTextBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles _currentRichTextBox.KeyDown
            If e.Control AndAlso e.KeyCode = Keys.V Then
                ' SuppressKeyPress stops the box's own Ctrl+V, which would paste formatted
                ' content.
                e.SuppressKeyPress = True
                PasteToolStripMenuItem_Click(sender, e)
            End If
        End Sub

#End Region

#Region "Edit menu"

        Private Sub ContextMenuStrip1_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
            ' With no current box, or one disposed when its row was removed, the menu items keep
            ' their previous enabled state.
            If CurrentRichTextBox Is Nothing OrElse CurrentRichTextBox.IsDisposed Then Return
            Dim hasSelection As Boolean = CurrentRichTextBox.SelectionLength > 0
            CutToolStripMenuItem.Enabled = hasSelection
            CopyToolStripMenuItem.Enabled = hasSelection
            ' Paste depends only on the clipboard, not on a selection.
            PasteToolStripMenuItem.Enabled = ClipboardWrapper.ContainsAnyText
            UndoToolStripMenuItem.Enabled = CurrentRichTextBox.CanUndo
            RedoToolStripMenuItem.Enabled = CurrentRichTextBox.CanRedo
        End Sub

        Private Sub UndoToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles UndoToolStripMenuItem.Click
            If CurrentRichTextBox.CanUndo Then CurrentRichTextBox.Undo()
        End Sub

        Private Sub RedoToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RedoToolStripMenuItem.Click
            If CurrentRichTextBox.CanRedo Then CurrentRichTextBox.Redo()
        End Sub

        Private Sub CutToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CutToolStripMenuItem.Click
            CurrentRichTextBox.Cut()
        End Sub

        Private Sub CopyToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CopyToolStripMenuItem.Click
            CurrentRichTextBox.Copy()
        End Sub

        ''' <summary>Pastes the clipboard's text without its formatting.</summary>
        Private Sub PasteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PasteToolStripMenuItem.Click
            If ClipboardWrapper.ContainsAnyText Then CurrentRichTextBox.SelectedText = ClipboardWrapper.GetAnyText
        End Sub

#End Region

    End Class

End Namespace
