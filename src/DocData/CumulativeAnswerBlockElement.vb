Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items

Namespace DocData

    ''' <summary>
    ''' The answers of the active activities above it (back to the previous answer block), set by
    ''' set under each set's title, AnswersPerRow to a row.
    ''' </summary>
    Public Class CumulativeAnswerBlockElement
        Inherits Element

        ''' <summary>
        ''' Heading text drawn centred above all the answers; when it is empty, AddTextRow adds no
        ''' row, so the block begins directly with the first set's subtitle.
        ''' </summary>
        <Browsable(True)>
        Public Property TitleText As String = "Answers"

        ''' <summary>
        ''' The grid holds this between 1 and 10, yet the layout still divides by Math.Max(1,
        ''' AnswersPerRow), so a value of 0 read from a file cannot cause a division by zero.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {1, 10})>
        Public Property AnswersPerRow As Integer = 5

        ''' <summary>
        ''' These fonts and colours have no Browsable attribute. They start from the application's
        ''' document settings in the constructor and change only through ApplyFontChange and
        ''' ApplyColorChange.
        ''' </summary>
        Public Property TitleFont As Font
        Public Property TitleColor As Color
        Public Property SubTitleFont As Font
        Public Property SubTitleColor As Color
        Public Property NumberingFont As Font
        Public Property NumberingColor As Color
        Public Property AnswersFont As Font
        Public Property AnswersColor As Color

        ''' <summary>
        ''' One ItemCollection per activity, in the order UpdateAnswerBlockSegments received them.
        ''' Refresh and AddToDisplayColumn only read this list; nothing in this class fills it
        ''' except that method and Clone.
        ''' </summary>
        Private _answerSets As New List(Of ItemCollection)

        Public Sub New()
            ElementName = "CumulativeAnswerBlockElement"
            Name = "Answer Block"
            ElementType = ElementTypeEnumeration.DesignElement
            ' Marked as an active activity with no answer bank of its own, because its content is
            ' the answers of other sets.
            IsActiveActivity = True
            HasAnswerBank = False
            With My.Forms.FormWorkspace.AppSettings
                TitleFont = FontUtilities.GetFontClone(.MyDocumentFonts.FontCumulativeAnswersTitle)
                SubTitleFont = FontUtilities.GetFontClone(.MyDocumentFonts.FontCumulativeAnswersSubTitles)
                NumberingFont = FontUtilities.GetFontClone(.MyDocumentFonts.FontCumulativeAnswersNumbering)
                AnswersFont = FontUtilities.GetFontClone(.MyDocumentFonts.FontCumulativeAnswersValues)
                TitleColor = .MyDocumentColors.ColorCumulativeAnswersTitle
                SubTitleColor = .MyDocumentColors.ColorCumulativeAnswersSubTitles
                NumberingColor = .MyDocumentColors.ColorCumulativeAnswersNumbering
                AnswersColor = .MyDocumentColors.ColorCumulativeAnswersValues
            End With
        End Sub

        ''' <summary>
        ''' Replaces the block's content wholesale. Passing Nothing gives an empty list, so Refresh
        ''' and layout simply produce a title with no sets.
        ''' </summary>
        Public Sub UpdateAnswerBlockSegments(answerSets As List(Of ItemCollection))
            _answerSets = If(answerSets, New List(Of ItemCollection))
        End Sub

        ''' <summary>
        ''' Pushes the current answer and numbering font and colour into every answer item. The
        ''' typed For Each variable means each item must convert to CumulativeAnswerBlockItem, or an
        ''' InvalidCastException is thrown.
        ''' </summary>
        Public Overrides Sub Refresh()
            For Each answerSet As ItemCollection In _answerSets
                For Each answer As CumulativeAnswerBlockItem In answerSet
                    answer.RefreshFormat(AnswersFont, AnswersColor, NumberingFont, NumberingColor)
                Next
            Next
        End Sub

        ''' <summary>
        ''' Lays out a centred title, then for each set a left-aligned subtitle followed by rows of
        ''' answers in equal cells. The element's height is the sum of its rows, and that height is
        ''' added to the column.
        ''' </summary>
        Public Overrides Sub AddToDisplayColumn(column As DisplayColumn)
            Dim displayElement As New DisplayElement
            displayElement.DataElementIndex = Index
            displayElement.DataSectionIndex = column.SectionIndex
            displayElement.Width = column.Width

            AddTextRow(displayElement, column, TitleText, TitleFont, TitleColor, AlignmentEnumeration.Center)
            ' Example: a column 500 wide with 5 answers per row gives cells 100 wide, so the
            ' answer at position 3 in a row starts at x = 300.
            Dim cellWidth As Integer = column.Width \ Math.Max(1, AnswersPerRow)
            For Each answerSet As ItemCollection In _answerSets
                ' Letter and title are joined by a space and trimmed. Letter "B" with an empty
                ' title gives "B". When both are empty the result is empty and AddTextRow skips
                ' the subtitle row.
                Dim subTitle As String = (answerSet.SetLetter & " " & answerSet.SetTitle).Trim()
                AddTextRow(displayElement, column, subTitle, SubTitleFont, SubTitleColor, AlignmentEnumeration.Left)
                ' Each pass starts one display row. For example, 12 answers at 5 per row give rows
                ' holding 5, 5 and 2 answers.
                For first As Integer = 0 To answerSet.Count - 1 Step Math.Max(1, AnswersPerRow)
                    Dim row As New DisplayRow(column.Width, 0) With {.SectionIndex = column.SectionIndex}
                    For i As Integer = first To Math.Min(first + AnswersPerRow, answerSet.Count) - 1
                        Dim answer As Item = answerSet(i)
                        ' Tags each answer with this element and the column's section, and sizes
                        ' it to the cell before placing it. Its left edge is relative to the row,
                        ' and its top is 0 within that row.
                        answer.ElementIndex = Index
                        answer.SectionIndex = column.SectionIndex
                        answer.SetWidth(cellWidth)
                        answer.CalculateHeight()
                        answer.SetLocationLeft((i - first) * cellWidth, cellWidth)
                        answer.SetLocationTop(0)
                        row.MyItems.Add(answer)
                    Next
                    ' The row's height comes from its tallest item. Unlike the text rows, no extra
                    ' spacing is added below answer rows.
                    row.AcquireActualRowHeight()
                    displayElement.Height += row.Height
                    displayElement.Rows.Add(row)
                Next
            Next
            column.Height += displayElement.Height
            column.Elements.Add(displayElement)
        End Sub

        ''' <summary>
        ''' Wraps text to the full column width as one display row with one line item per wrapped
        ''' line. Empty text adds nothing, and the element's height is left unchanged.
        ''' </summary>
        Private Sub AddTextRow(displayElement As DisplayElement, column As DisplayColumn, text As String, textFont As Font, textColor As Color, alignment As AlignmentEnumeration)
            If text = String.Empty Then Return
            Dim row As New DisplayRow(column.Width, 0) With {.SectionIndex = column.SectionIndex}
            Dim lineHeight As Integer = FontUtilities.GetFontHeight(textFont)
            For Each line As String In Utilities.GetTextLines(text, column.Width, textFont)
                Dim lineItem As New TextLineItem(line, textFont, textColor, column.Width, alignment)
                lineItem.ItemType = ItemTypeEnumeration.AnswerBlock
                lineItem.ElementIndex = Index
                lineItem.SectionIndex = column.SectionIndex
                lineItem.SetLocationLeft(0, column.Width)
                lineItem.SetLocationTop(row.CurrentTop)
                lineItem.Height = lineHeight
                row.MyItems.Add(lineItem)
                row.CurrentTop += lineHeight
                row.Height += lineHeight
            Next
            ' Adds a third of a line below the text as a gap; for example, a font 18 high adds 6.
            row.Height += lineHeight \ 3
            displayElement.Height += row.Height
            displayElement.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' Only the title and the number of answers per row are offered in the grid. Both are
        ''' tagged Refresh.
        ''' </summary>
        Public Overrides Sub GetProperties(propGrid As PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))
            Dim category As PropertyEnumerator = propGrid.AppendRootCategory(1, "Answer Block Options")
            category.Property.Tag = PropertyTagEnumeration.Category
            Dim prop As PropertyEnumerator = propGrid.AppendProperty(category, 1, "Title", Me, "TitleText", "")
            prop.Property.Tag = PropertyTagEnumeration.Refresh
            prop.Property.Comment = "The title shown above the answers."
            prop = propGrid.AppendProperty(category, 5, "Answers per Row", Me, "AnswersPerRow", "")
            prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            prop.Property.Tag = PropertyTagEnumeration.Refresh
            prop.Property.Comment = "Sets the number of answers placed side by side. Valid range is 1 to 10."
        End Sub

        ''' <summary>
        ''' Does nothing, like the generate, update and setup hooks below. The block holds no data
        ''' of its own to build; its answers arrive only through UpdateAnswerBlockSegments.
        ''' </summary>
        Public Overrides Sub Load()
        End Sub

        Public Overrides Sub ExerciseSetGenerate()
        End Sub

        Public Overrides Sub ExerciseSetUpdate()
        End Sub

        Public Overrides Sub SetupAfterOpen(width As Integer)
        End Sub

        ''' <summary>
        ''' Returns False for both overloads, because nothing in the block can be edited through the
        ''' grid's buttons or by clicking an item.
        ''' </summary>
        Public Overrides Function EditItem(propertyId As PropertyIdEnumeration) As Boolean
            Return False
        End Function

        Public Overrides Function EditItem(item As Item) As Boolean
            Return False
        End Function

        ''' <summary>
        ''' A Nothing font is ignored, as is any change meant for other kinds of element, so
        ''' document-wide font changes can be passed to every element.
        ''' </summary>
        Public Overrides Sub ApplyFontChange(applyChangeTo As FontChangeEnumeration, newFont As Font)
            If newFont Is Nothing Then Return
            Select Case applyChangeTo
                Case FontChangeEnumeration.AnswerSections_Title
                    TitleFont = newFont
                Case FontChangeEnumeration.AnswerSections_SubTitles
                    SubTitleFont = newFont
                Case FontChangeEnumeration.AnswerSections_Numbering
                    NumberingFont = newFont
                Case FontChangeEnumeration.AnswerSections_Answers
                    AnswersFont = newFont
            End Select
        End Sub

        ''' <summary>
        ''' Colours that belong to other element kinds fall through the Select and leave this block
        ''' unchanged.
        ''' </summary>
        Public Overrides Sub ApplyColorChange(applyChangeTo As ColorChangeEnumeration, newColor As Color)
            Select Case applyChangeTo
                Case ColorChangeEnumeration.AnswerSections_Title
                    TitleColor = newColor
                Case ColorChangeEnumeration.AnswerSections_SubTitles
                    SubTitleColor = newColor
                Case ColorChangeEnumeration.AnswerSections_Numbering
                    NumberingColor = newColor
                Case ColorChangeEnumeration.AnswerSections_Answers
                    AnswersColor = newColor
            End Select
        End Sub

        ''' <summary>
        ''' Wraps the General properties and the base class's content in an element named by
        ''' ElementName, in the document's XML namespace.
        ''' </summary>
        Public Overrides Function WriteElement(writer As XmlWriter) As XmlWriter
            If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)
            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' Unlike WriteElement, this writes no wrapping element of its own.
        ''' </summary>
        Public Overrides Function WriteOptions(writer As XmlWriter) As XmlWriter
            If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            Return MyBase.WriteOptions(writer)
        End Function

        ''' <summary>
        ''' A Nothing iterator leaves the element as it is. The properties are read under
        ''' "AnswerBlockProperties" before the base class reads its own part.
        ''' </summary>
        Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
            If iterator Is Nothing Then Return
            XmlUtilities.ReadProperties(iterator, Me, "General", "AnswerBlockProperties")
            MyBase.ReadElement(iterator)
        End Sub

        ''' <summary>
        ''' Options are read exactly as a saved element is.
        ''' </summary>
        Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
            ReadElement(iterator)
        End Sub

        ''' <summary>
        ''' The copy gets its own list of cloned answer sets. Without this, laying out the copy
        ''' would rewrite ElementIndex and the positions on items shared with the original.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim copy As CumulativeAnswerBlockElement = DirectCast(MemberwiseClone(), CumulativeAnswerBlockElement)
            copy._answerSets = New List(Of ItemCollection)
            For Each answerSet As ItemCollection In _answerSets
                copy._answerSets.Add(DirectCast(answerSet.Clone(), ItemCollection))
            Next
            Return Clone(copy)
        End Function

    End Class

End Namespace
