Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.MyCollections

Namespace AdvancedOps

''' <summary>
''' Edits the problem patterns of the multiple operations sets: a checked list (checked = active),
''' add, remove, preview with the set's number settings, and open or save a patterns file.
''' </summary>
Public Class PatternsEditor

    ''' <summary>
    ''' File-type tag that ButtonSave writes through WriteApplicationInfo and ButtonOpen checks with
    ''' DataFileTypeIsMatch. If it changes, files saved under the old tag fail the open check.
    ''' </summary>
    Private Const PatternsFileType As String = "MultipleOperationsPatterns"

    ''' <summary>
    ''' The checked list box mirrors this collection index for index. ItemCheck, ButtonRemove and
    ''' ButtonPreview address both by the same index, so only code that changes both together may
    ''' add or remove items. ButtonOpen swaps in a new collection, so callers should read this
    ''' property back after the dialog closes.
    ''' </summary>
    Public Property Patterns As TCollection(Of PatternItem)
    Public Property PatternsFilePath As String
    ''' <summary>
    ''' RangeHigh through MaxDecimalPlaces are only handed on to the template checker in
    ''' ButtonPreview. This form never edits them, so the caller sets them before showing the
    ''' dialog.
    ''' </summary>
    Public Property RangeHigh As Integer
    Public Property RangeLow As Integer
    Public Property DecimalPlaces As String
    Public Property Exponents As String
    Public Property MaxDecimalPlaces As String

    Public Sub New(ByVal patterns As TCollection(Of PatternItem), ByVal patternsFilePath As String)
        InitializeComponent()
        Dim messageFont As Font = SystemFonts.MessageBoxFont
        ' Keeps the message-box font's family and style but fixes the size at 9 points.
        Me.Font = New Font(messageFont.Name, 9, messageFont.Style)
        Me.Patterns = patterns
        Me.PatternsFilePath = patternsFilePath
        ' Must come after Patterns is assigned, because FillList reads that property.
        FillList()
    End Sub

    Private Sub FillList()
        ' Clearing first lets ButtonOpen refill the list after replacing Patterns without keeping
        ' rows from the old collection.
        CheckedListBoxPatterns.Items.Clear()
        For Each pattern As PatternItem In Patterns
            CheckedListBoxPatterns.Items.Add(pattern.Value, pattern.Active)
        Next
    End Sub

    Private Sub CheckedListBoxPatterns_ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs) Handles CheckedListBoxPatterns.ItemCheck
        ' ItemCheck fires before the box changes, so NewValue gives the state being set, not the
        ' current one. Anything other than Checked, including Indeterminate, marks the pattern
        ' inactive.
        Patterns(e.Index).Active = (e.NewValue = CheckState.Checked)
    End Sub

    Private Sub ButtonAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonAdd.Click
        ' Trimmed so surrounding spaces are neither validated nor stored.
        Dim pattern As String = TextBoxPattern.Text.Trim
        If Not MultipleOperationsUtilities.IsValidPattern(pattern) Then
            Utilities.ShowInfoMessage(Me, "Not a valid pattern.")
            Exit Sub
        End If
        ' A new pattern starts active and is appended to both the collection and the list, so
        ' their indexes stay aligned.
        Patterns.Add(New PatternItem With {.Value = pattern, .Active = True})
        CheckedListBoxPatterns.Items.Add(pattern, True)
        ' The box is cleared only after a successful add, so rejected text stays there to be
        ' corrected.
        TextBoxPattern.Clear()
    End Sub

    Private Sub ButtonRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonRemove.Click
        Dim index As Integer = CheckedListBoxPatterns.SelectedIndex
        ' SelectedIndex is -1 when nothing is selected, and nothing is then removed.
        If index < 0 Then Exit Sub
        Patterns.RemoveAt(index)
        CheckedListBoxPatterns.Items.RemoveAt(index)
    End Sub

    Private Sub ButtonPreview_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonPreview.Click
        Dim pattern As String = TextBoxPattern.Text.Trim
        ' Text in the box wins. The selected pattern is previewed only when the trimmed box is
        ' empty and a row is selected.
        If pattern = String.Empty AndAlso CheckedListBoxPatterns.SelectedIndex >= 0 Then pattern = Patterns(CheckedListBoxPatterns.SelectedIndex).Value
        If pattern = String.Empty Then
            Utilities.ShowInfoMessage(Me, "There is no pattern text to check.")
            Exit Sub
        End If
        ' Using disposes the checker dialog once its modal ShowDialog returns.
        Using checker As New MultipleOperationsTemplateChecker
            checker.TemplateText = pattern
            checker.RangeHigh = RangeHigh
            checker.RangeLow = RangeLow
            checker.DecimalPlaces = DecimalPlaces
            checker.Exponents = Exponents
            checker.MaxDecimalPlaces = MaxDecimalPlaces
            checker.ShowDialog(Me)
        End Using
    End Sub

    Private Sub ButtonOpen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOpen.Click
        Using openDialog As New OpenFileDialog
            openDialog.Filter = "Patterns Collection (*.xml)|*.xml"
            ' Cancelling leaves the current patterns and path unchanged.
            If openDialog.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            Dim document As XmlDocument = MultipleOperationsUtilities.GetXmlDocument(openDialog.FileName)
            ' A document that comes back Nothing, or one with a different file-type tag, is
            ' rejected before anything is replaced.
            If document Is Nothing OrElse Not XmlUtilities.DataFileTypeIsMatch(document.CreateNavigator, PatternsFileType) Then
                Utilities.ShowWarningMessage("The file is not a patterns collection.")
                Exit Sub
            End If
            Dim opened As New TCollection(Of PatternItem)
            ' The loader expects the layout ButtonSave writes: a Patterns element in this
            ' namespace, whose child elements each carry "active" and "value" attributes.
            Dim iterator As XPathNodeIterator = document.CreateNavigator.SelectDescendants("Patterns", "http://www.zallalor.com", True)
            iterator.MoveNext()
            iterator = iterator.Current.SelectChildren(XPathNodeType.Element)
            While iterator.MoveNext()
                ' CBool parses the "True" or "False" text that CStr wrote in ButtonSave.
                opened.Add(New PatternItem With {.Active = CBool(iterator.Current.GetAttribute("active", String.Empty)),
                    .Value = iterator.Current.GetAttribute("value", String.Empty)})
            End While
            ' Patterns and the path are replaced only after every element has been read, and
            ' FillList then rebuilds the list from the new collection.
            Patterns = opened
            PatternsFilePath = openDialog.FileName
            FillList()
        End Using
    End Sub

    Private Sub ButtonSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonSave.Click
        Using saveDialog As New SaveFileDialog
            saveDialog.Filter = "Patterns Collection (*.xml)|*.xml"
            If saveDialog.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            Try
                ' Encoding.Unicode writes the file as UTF-16.
                Using writer As New XmlTextWriter(saveDialog.FileName, System.Text.Encoding.Unicode)
                    writer.Formatting = Formatting.Indented
                    writer.WriteStartDocument()
                    writer.WriteComment(My.Resources.MessageXMLWarning)
                    ' Root PatternCollection holds the application info and then the Patterns
                    ' element, which is the nesting that ButtonOpen reads back with
                    ' SelectDescendants.
                    writer.WriteStartElement("PatternCollection", "http://www.zallalor.com")
                    XmlUtilities.WriteApplicationInfo(writer, PatternsFileType)
                    writer.WriteStartElement("Patterns", "http://www.zallalor.com")
                    For Each pattern As PatternItem In Patterns
                        writer.WriteStartElement("pattern")
                        ' CStr of a Boolean gives "True" or "False", which ButtonOpen turns back
                        ' into a Boolean with CBool.
                        writer.WriteAttributeString("active", CStr(pattern.Active))
                        writer.WriteAttributeString("value", pattern.Value)
                        writer.WriteEndElement()
                    Next
                    writer.WriteEndElement()
                    writer.WriteEndElement()
                    writer.WriteEndDocument()
                End Using
                ' The path changes only after the writer has closed without an IOException.
                PatternsFilePath = saveDialog.FileName
            Catch ex As IO.IOException
                ' Only IOException is caught and reported. Any other exception leaves this
                ' handler.
                Utilities.ShowWarningMessage("Patterns file could not be saved. Reason: " & ex.Message)
            End Try
        End Using
    End Sub

    Private Sub PatternsEditor_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only closing with OK is checked, and it is refused while no pattern is active, including
        ' when the list is empty. Setting Cancel keeps the dialog open.
        If DialogResult = DialogResult.OK AndAlso Not Patterns.Any(Function(pattern) pattern.Active) Then
            Utilities.ShowInfoMessage(Me, "Select at least one pattern.")
            e.Cancel = True
        End If
    End Sub

End Class

End Namespace
