' Pushes document-wide font, color, answer-line and visibility settings onto the elements of the
' open document, then rebuilds the view. Values come from application settings, which the dialogs
' update. The per-category loops walk each section's DataElements. Each Element receives the
' category through ApplyFontChange or ApplyColorChange and then has its options saved. Every
' change path ends in one of three rebuild routines, which refresh all elements, only the active
' one, or none. Each rebuild also updates the toolbar buttons and adds one undo step.
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Utilities
Imports ZallaLor.MathResourceStudio7.Data
Imports ZallaLor.MathResourceStudio7.Printing
Imports System.Drawing.Drawing2D

Partial Public Class UDocumentView
    Inherits System.Windows.Forms.UserControl

#Region "Global Settings"

    ''' <summary>
    ''' Each set flag in fontApplies selects one category. The matching font is read from
    ''' AppSettings.MyDocumentFonts through FontUtilities.GetFontClone and pushed to every element.
    ''' Categories are handled in the fixed order below, with PauseForEvents(100) after each one. A
    ''' Nothing argument returns before the progress display or lock is touched. The Finally block
    ''' refreshes the property grid, rebuilds every element and releases the lock even if an element
    ''' throws midway, so partly applied fonts are still rebuilt and recorded as an undo step.
    ''' </summary>
    Private Sub ApplyGlobalFontChanges(ByVal fontApplies As GlobalFontApplies)
        If fontApplies Is Nothing Then Exit Sub
        Dim myFont As Font
        Try
            FormWorkspace.ProgressStart("Please wait while font changes are processed.")
            ' The lock is taken inside the Try, so the Finally below releases it whatever happens
            ' from here on.
            FormWorkspace.LockApplication(True)
            If fontApplies.ExerciseSets_Questions Then
                myFont = FontUtilities.GetFontClone(FormWorkspace.AppSettings.MyDocumentFonts.FontExercises)
                ApplyGlobalFontChange(FontChangeEnumeration.ExerciseSets_Questions, myFont)
                PauseForEvents(100)
            End If
            If fontApplies.ExerciseSets_Title Then
                myFont = FontUtilities.GetFontClone(FormWorkspace.AppSettings.MyDocumentFonts.FontTitle)
                ApplyGlobalFontChange(FontChangeEnumeration.ExerciseSets_Title, myFont)
                PauseForEvents(100)
            End If
            If fontApplies.ExerciseSets_AnswerBanks Then
                myFont = FontUtilities.GetFontClone(FormWorkspace.AppSettings.MyDocumentFonts.FontAnswerBanks)
                ApplyGlobalFontChange(FontChangeEnumeration.ExerciseSets_AnswerBanks, myFont)
                PauseForEvents(100)
            End If
            If fontApplies.ExerciseSets_Numbering Then
                myFont = FontUtilities.GetFontClone(FormWorkspace.AppSettings.MyDocumentFonts.FontNumbering)
                ApplyGlobalFontChange(FontChangeEnumeration.ExerciseSets_Numbering, myFont)
                PauseForEvents(100)
            End If
            If fontApplies.ExerciseSets_Instructions Then
                myFont = FontUtilities.GetFontClone(FormWorkspace.AppSettings.MyDocumentFonts.FontInstructions)
                ApplyGlobalFontChange(FontChangeEnumeration.ExerciseSets_Instructions, myFont)
                PauseForEvents(100)
            End If
            If fontApplies.ExerciseSets_Grids Then
                myFont = FontUtilities.GetFontClone(FormWorkspace.AppSettings.MyDocumentFonts.FontGridLabels)
                ApplyGlobalFontChange(FontChangeEnumeration.ExerciseSets_Grids, myFont)
                PauseForEvents(100)
            End If
            If fontApplies.DesignElements_TextBlocks Then
                myFont = FontUtilities.GetFontClone(FormWorkspace.AppSettings.MyDocumentFonts.FontTextBlocks)
                ApplyGlobalFontChange(FontChangeEnumeration.DesignElements_TextBlocks, myFont)
                PauseForEvents(100)
            End If
            If fontApplies.DesignElements_Titles Then
                myFont = FontUtilities.GetFontClone(FormWorkspace.AppSettings.MyDocumentFonts.FontTitles)
                ApplyGlobalFontChange(FontChangeEnumeration.DesignElements_Titles, myFont)
                PauseForEvents(100)
            End If
            If fontApplies.DesignElements_Epigraphs Then
                myFont = FontUtilities.GetFontClone(FormWorkspace.AppSettings.MyDocumentFonts.FontEpigraphs)
                ApplyGlobalFontChange(FontChangeEnumeration.DesignElements_Epigraphs, myFont)
                PauseForEvents(100)
            End If
            ' The number/fraction line category is fed the number-line label font from settings.
            If fontApplies.DesignElements_NumberFractionLines Then
                myFont = FontUtilities.GetFontClone(FormWorkspace.AppSettings.MyDocumentFonts.FontNumberLineLabels)
                ApplyGlobalFontChange(FontChangeEnumeration.DesignElements_NumberFractionLines, myFont)
                PauseForEvents(100)
            End If
            ' The TitleGroups_* flags map onto the DesignElements_TitleGroup* enumeration members,
            ' whose names differ in form from the flags.
            If fontApplies.DesignElements_TitleGroups_Fields Then
                myFont = FontUtilities.GetFontClone(FormWorkspace.AppSettings.MyDocumentFonts.FontTitleGroupFields)
                ApplyGlobalFontChange(FontChangeEnumeration.DesignElements_TitleGroupFields, myFont)
                PauseForEvents(100)
            End If
            If fontApplies.DesignElements_TitleGroups_Title Then
                myFont = FontUtilities.GetFontClone(FormWorkspace.AppSettings.MyDocumentFonts.FontTitleGroupTitle)
                ApplyGlobalFontChange(FontChangeEnumeration.DesignElements_TitleGroupTitle, myFont)
                PauseForEvents(100)
            End If
            If fontApplies.DesignElements_TitleGroups_Epigraph Then
                myFont = FontUtilities.GetFontClone(FormWorkspace.AppSettings.MyDocumentFonts.FontTitleGroupEpigraph)
                ApplyGlobalFontChange(FontChangeEnumeration.DesignElements_TitleGroupEpigraph, myFont)
                PauseForEvents(100)
            End If
            If fontApplies.DesignElements_TitleGroups_Instructions Then
                myFont = FontUtilities.GetFontClone(FormWorkspace.AppSettings.MyDocumentFonts.FontTitleGroupInstructions)
                ApplyGlobalFontChange(FontChangeEnumeration.DesignElements_TitleGroupInstructions, myFont)
                PauseForEvents(100)
            End If
            ' The answer section categories read the CumulativeAnswers fonts from settings.
            If fontApplies.AnswerSections_Title Then
                myFont = FontUtilities.GetFontClone(FormWorkspace.AppSettings.MyDocumentFonts.FontCumulativeAnswersTitle)
                ApplyGlobalFontChange(FontChangeEnumeration.AnswerSections_Title, myFont)
                PauseForEvents(100)
            End If
            If fontApplies.AnswerSections_SubTitles Then
                myFont = FontUtilities.GetFontClone(FormWorkspace.AppSettings.MyDocumentFonts.FontCumulativeAnswersSubTitles)
                ApplyGlobalFontChange(FontChangeEnumeration.AnswerSections_SubTitles, myFont)
                PauseForEvents(100)
            End If
            If fontApplies.AnswerSections_Numbering Then
                myFont = FontUtilities.GetFontClone(FormWorkspace.AppSettings.MyDocumentFonts.FontCumulativeAnswersNumbering)
                ApplyGlobalFontChange(FontChangeEnumeration.AnswerSections_Numbering, myFont)
                PauseForEvents(100)
            End If
            If fontApplies.AnswerSections_Answers Then
                myFont = FontUtilities.GetFontClone(FormWorkspace.AppSettings.MyDocumentFonts.FontCumulativeAnswersValues)
                ApplyGlobalFontChange(FontChangeEnumeration.AnswerSections_Answers, myFont)
                PauseForEvents(100)
            End If
        Finally
            ' The grid and elements are refreshed and the document rebuilt while the application
            ' is still locked; only then is the lock released and the progress display closed.
            Me.MyPropertyGrid1.Refresh()
            Me.MyPropertyGrid1.RefreshInPlaceCtrl()
            Me.RefreshAllElementsAndBuild()
            FormWorkspace.LockApplication(False)
            FormWorkspace.ProgressClose()
        End Try
    End Sub

    ''' <summary>
    ''' Offers the category and font to every element of every section, and each element's
    ''' ApplyFontChange decides whether the category concerns it. SaveElementOptions runs for each
    ''' element whether or not it changed. Nothing is rebuilt here, so a caller must follow with a
    ''' refresh such as RefreshAllElementsAndBuild for the view to show the change;
    ''' ApplyGlobalFontChanges does this in its Finally block.
    ''' </summary>
    Public Sub ApplyGlobalFontChange(ByVal applyChangeTo As FontChangeEnumeration, ByVal newFont As Font)
        For Each ds As Section In Me.DocumentData.Sections
            For Each de As Element In ds.DataElements
                de.ApplyFontChange(applyChangeTo, newFont)
                ' Options are saved inside the loop, so an exception from a later element leaves
                ' earlier elements already changed and saved.
                Me.SaveElementOptions(de)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Opens the global color dialog seeded with the current document colors. Only an OK result
    ''' copies the edited colors back to AppSettings and captures which categories to apply. The
    ''' Using block disposes the dialog before any change is applied.
    ''' </summary>
    Public Sub EditGlobalColors()
        Dim colorsApplied As GlobalColorApplies = Nothing
        Using FormGlobalColor As New FormGlobalColor
            FormGlobalColor.MyDocumentColors = FormWorkspace.AppSettings.MyDocumentColors
            Dim result As DialogResult
            ' An UnauthorizedAccessException from ShowDialog is swallowed. In that case result
            ' keeps its default value DialogResult.None, which fails the OK test below, so nothing
            ' is saved or applied.
            Try
                result = FormGlobalColor.ShowDialog()
            Catch ex As UnauthorizedAccessException

            End Try
            If result = Windows.Forms.DialogResult.OK Then
                FormWorkspace.AppSettings.MyDocumentColors = FormGlobalColor.MyDocumentColors
                colorsApplied = FormGlobalColor.MyGlobalColorApplies
            End If
        End Using
        PauseForEvents(100)
        ' colorsApplied stays Nothing on cancel or failure, which skips the apply step and its
        ' rebuild.
        If Not colorsApplied Is Nothing Then
            ApplyGlobalColorChanges(colorsApplied)
        End If
    End Sub

    ''' <summary>
    ''' Follows the same shape as ApplyGlobalFontChanges: take the lock, apply each flagged
    ''' category, then rebuild and unlock in the Finally. Each category's color is read from
    ''' AppSettings.MyDocumentColors at apply time. EditGlobalColors therefore stores the dialog's
    ''' colors in settings before calling here; otherwise the old colors would be applied.
    ''' </summary>
    Private Sub ApplyGlobalColorChanges(ByVal colorApplies As GlobalColorApplies)
        If colorApplies Is Nothing Then Exit Sub
        Try
            FormWorkspace.ProgressStart("Please wait while font changes are processed.")
            FormWorkspace.LockApplication(True)
            If colorApplies.ExerciseSets_Questions Then
                ApplyGlobalColorChange(ColorChangeEnumeration.ExerciseSets_Questions, FormWorkspace.AppSettings.MyDocumentColors.ColorExercises)
                PauseForEvents(100)
            End If
            If colorApplies.ExerciseSets_Title Then
                ApplyGlobalColorChange(ColorChangeEnumeration.ExerciseSets_Title, FormWorkspace.AppSettings.MyDocumentColors.ColorTitle)
                PauseForEvents(100)
            End If
            If colorApplies.ExerciseSets_AnswerBanks Then
                ApplyGlobalColorChange(ColorChangeEnumeration.ExerciseSets_AnswerBanks, FormWorkspace.AppSettings.MyDocumentColors.ColorAnswerBanks)
                PauseForEvents(100)
            End If
            If colorApplies.ExerciseSets_Numbering Then
                ApplyGlobalColorChange(ColorChangeEnumeration.ExerciseSets_Numbering, FormWorkspace.AppSettings.MyDocumentColors.ColorNumbering)
                PauseForEvents(100)
            End If
            If colorApplies.ExerciseSets_Instructions Then
                ApplyGlobalColorChange(ColorChangeEnumeration.ExerciseSets_Instructions, FormWorkspace.AppSettings.MyDocumentColors.ColorInstructions)
                PauseForEvents(100)
            End If
            If colorApplies.DesignElements_TextBlocks Then
                ApplyGlobalColorChange(ColorChangeEnumeration.DesignElements_TextBlocks, FormWorkspace.AppSettings.MyDocumentColors.ColorTextBlocks)
                PauseForEvents(100)
            End If
            If colorApplies.DesignElements_Titles Then
                ApplyGlobalColorChange(ColorChangeEnumeration.DesignElements_Titles, FormWorkspace.AppSettings.MyDocumentColors.ColorTitles)
                PauseForEvents(100)
            End If
            If colorApplies.DesignElements_Epigraphs Then
                ApplyGlobalColorChange(ColorChangeEnumeration.DesignElements_Epigraphs, FormWorkspace.AppSettings.MyDocumentColors.ColorEpigraphs)
                PauseForEvents(100)
            End If
            ' Grid labels, grid lines and graph lines are separate color categories, whereas the
            ' font path has a single grid category.
            If colorApplies.ExerciseSets_GridLabels Then
                ApplyGlobalColorChange(ColorChangeEnumeration.ExerciseSets_GridLabels, FormWorkspace.AppSettings.MyDocumentColors.ColorGridLabels)
                PauseForEvents(100)
            End If
            If colorApplies.ExerciseSets_GridLines Then
                ApplyGlobalColorChange(ColorChangeEnumeration.ExerciseSets_GridLines, FormWorkspace.AppSettings.MyDocumentColors.ColorGridLines)
                PauseForEvents(100)
            End If
            If colorApplies.ExerciseSets_GraphLines Then
                ApplyGlobalColorChange(ColorChangeEnumeration.ExerciseSets_GraphLines, FormWorkspace.AppSettings.MyDocumentColors.ColorGraphLines)
                PauseForEvents(100)
            End If
            ' The NumberFractionLines flags map to the NumberLines and NumberLineLabels
            ' enumeration members, so the lines and their labels are colored independently.
            If colorApplies.DesignElements_NumberFractionLines Then
                ApplyGlobalColorChange(ColorChangeEnumeration.DesignElements_NumberLines, FormWorkspace.AppSettings.MyDocumentColors.ColorNumberLines)
                PauseForEvents(100)
            End If
            If colorApplies.DesignElements_NumberFractionLineLabels Then
                ApplyGlobalColorChange(ColorChangeEnumeration.DesignElements_NumberLineLabels, FormWorkspace.AppSettings.MyDocumentColors.ColorNumberLineLabels)
                PauseForEvents(100)
            End If
            ' The TitleGroup_* flags map to the DesignElements_TitleGroup* color categories.
            If colorApplies.DesignElements_TitleGroup_Fields Then
                ApplyGlobalColorChange(ColorChangeEnumeration.DesignElements_TitleGroupFields, FormWorkspace.AppSettings.MyDocumentColors.ColorTitleGroupFields)
            End If
            If colorApplies.DesignElements_TitleGroup_Title Then
                ApplyGlobalColorChange(ColorChangeEnumeration.DesignElements_TitleGroupTitle, FormWorkspace.AppSettings.MyDocumentColors.ColorTitleGroupTitle)
                PauseForEvents(100)
            End If
            If colorApplies.DesignElements_TitleGroup_Epigraph Then
                ApplyGlobalColorChange(ColorChangeEnumeration.DesignElements_TitleGroupEpigraph, FormWorkspace.AppSettings.MyDocumentColors.ColorTitleGroupEpigraph)
                PauseForEvents(100)
            End If
            If colorApplies.DesignElements_TitleGroup_Instructions Then
                ApplyGlobalColorChange(ColorChangeEnumeration.DesignElements_TitleGroupInstructions, FormWorkspace.AppSettings.MyDocumentColors.ColorTitleGroupInstructions)
                PauseForEvents(100)
            End If
            If colorApplies.AnswerSections_Title Then
                ApplyGlobalColorChange(ColorChangeEnumeration.AnswerSections_Title, FormWorkspace.AppSettings.MyDocumentColors.ColorCumulativeAnswersTitle)
                PauseForEvents(100)
            End If
            If colorApplies.AnswerSections_SubTitles Then
                ApplyGlobalColorChange(ColorChangeEnumeration.AnswerSections_SubTitles, FormWorkspace.AppSettings.MyDocumentColors.ColorCumulativeAnswersSubTitles)
                PauseForEvents(100)
            End If
            If colorApplies.AnswerSections_Numbering Then
                ApplyGlobalColorChange(ColorChangeEnumeration.AnswerSections_Numbering, FormWorkspace.AppSettings.MyDocumentColors.ColorCumulativeAnswersNumbering)
                PauseForEvents(100)
            End If
            If colorApplies.AnswerSections_Answers Then
                ApplyGlobalColorChange(ColorChangeEnumeration.AnswerSections_Answers, FormWorkspace.AppSettings.MyDocumentColors.ColorCumulativeAnswersValues)
                PauseForEvents(100)
            End If
        Finally
            Me.MyPropertyGrid1.Refresh()
            Me.MyPropertyGrid1.RefreshInPlaceCtrl()
            Me.RefreshAllElementsAndBuild()
            FormWorkspace.LockApplication(False)
            FormWorkspace.ProgressClose()
        End Try
    End Sub

    ''' <summary>
    ''' Color counterpart of ApplyGlobalFontChange. Every element receives the category and color,
    ''' its ApplyColorChange decides whether to use them, and its options are saved. Nothing is
    ''' rebuilt here, so the caller must refresh afterwards.
    ''' </summary>
    Public Sub ApplyGlobalColorChange(ByVal applyChangeTo As ColorChangeEnumeration, ByVal newColor As Color)
        For Each ds As Section In Me.DocumentData.Sections
            For Each de As Element In ds.DataElements
                de.ApplyColorChange(applyChangeTo, newColor)
                Me.SaveElementOptions(de)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Only ExerciseSet elements receive the key color. Unlike the global font and color paths, no
    ''' element options are saved and no element is refreshed on its own. The document is rebuilt
    ''' with RefreshNoElementsAndBuild, which still adds an undo step.
    ''' </summary>
    Public Sub ApplyKeyColorChange(ByVal newColor As Color)
        For Each ds As Section In Me.DocumentData.Sections
            For Each de As Element In ds.DataElements
                If de.ElementType = ElementTypeEnumeration.ExerciseSet Then
                    de.ApplyKeyColorChange(newColor)
                End If
            Next
        Next
        Me.RefreshNoElementsAndBuild()
        Me.MyPropertyGrid1.Refresh()
    End Sub

    ''' <summary>
    ''' Makes the answer bank of each exercise set visible and leaves other element types alone. The
    ''' rebuild that follows skips per-element Refresh.
    ''' </summary>
    Public Sub ShowAnswerBanks()
        For Each ds As Section In Me.DocumentData.Sections
            For Each de As Element In ds.DataElements
                If de.ElementType = ElementTypeEnumeration.ExerciseSet Then
                    de.AnswerBank.Visible = True
                End If
            Next
        Next
        Me.RefreshNoElementsAndBuild()
        Me.MyPropertyGrid1.Refresh()
    End Sub

    ''' <summary>
    ''' Mirror of ShowAnswerBanks that clears AnswerBank.Visible on every exercise set.
    ''' </summary>
    Public Sub HideAnswerBanks()
        For Each ds As Section In Me.DocumentData.Sections
            For Each de As Element In ds.DataElements
                If de.ElementType = ElementTypeEnumeration.ExerciseSet Then
                    de.AnswerBank.Visible = False
                End If
            Next
        Next
        Me.RefreshNoElementsAndBuild()
        Me.MyPropertyGrid1.Refresh()
    End Sub

    ''' <summary>
    ''' Sets Title.Visible on every exercise set only, then rebuilds without refreshing elements.
    ''' </summary>
    Public Sub ShowTitles()
        For Each ds As Section In Me.DocumentData.Sections
            For Each de As Element In ds.DataElements
                If de.ElementType = ElementTypeEnumeration.ExerciseSet Then
                    de.Title.Visible = True
                End If
            Next
        Next
        Me.RefreshNoElementsAndBuild()
        Me.MyPropertyGrid1.Refresh()
    End Sub

    ''' <summary>
    ''' Mirror of ShowTitles that hides the title of every exercise set.
    ''' </summary>
    Public Sub HideTitles()
        For Each ds As Section In Me.DocumentData.Sections
            For Each de As Element In ds.DataElements
                If de.ElementType = ElementTypeEnumeration.ExerciseSet Then
                    de.Title.Visible = False
                End If
            Next
        Next
        Me.RefreshNoElementsAndBuild()
        Me.MyPropertyGrid1.Refresh()
    End Sub


#End Region

    ''' <summary>
    ''' Applies one answer-line setting (visibility, color, width, dash style) to every exercise
    ''' set. Elements are chosen by their ElementType tag before the CType cast, so the cast throws
    ''' InvalidCastException if that tag names ExerciseSet on an object of another type. A full
    ''' RefreshAllElementsAndBuild follows, so every element is refreshed before the rebuild, unlike
    ''' the show and hide routines.
    ''' </summary>
    Public Sub ApplyAnswerLineChange(ByVal visible As Boolean, ByVal lineColor As Color, ByVal lineWidth As Integer, ByVal lineStyle As DashStyle)
        Dim workingElement As ExerciseSet
        For Each ds As Section In Me.DocumentData.Sections
            For Each de As Element In ds.DataElements
                If de.ElementType = ElementTypeEnumeration.ExerciseSet Then
                    workingElement = CType(de, ExerciseSet)
                    workingElement.ApplyAnswerLineChange(visible, lineColor, lineWidth, lineStyle)
                End If
            Next
        Next
        Me.RefreshAllElementsAndBuild()
        Me.MyPropertyGrid1.Refresh()
    End Sub

    ''' <summary>
    ''' Ties the collapse, expand and save-options controls to whether the document has any
    ''' sections. A count of 0 (or below) disables all four, and any positive count enables them.
    ''' Each rebuild routine calls this first with the current section count.
    ''' </summary>
    Private Sub EnableElementOptionsButtons(ByVal sectionsCount As Integer)
        If sectionsCount > 0 Then
            Me.ButtonItemCollapseAll.Enabled = True
            Me.ButtonItemExpandAll.Enabled = True
            Me.ButtonItemSaveOptions.Enabled = True
            Me.CheckBoxItemSaveOptions.Enabled = True
        Else
            Me.ButtonItemCollapseAll.Enabled = False
            Me.ButtonItemExpandAll.Enabled = False
            Me.ButtonItemSaveOptions.Enabled = False
            Me.CheckBoxItemSaveOptions.Enabled = False
        End If
    End Sub

#Region "Managing Refreshes and Rebuilding Display"

    ''' <summary>
    ''' Heaviest rebuild: the numbering width is set first, then every element is refreshed before
    ''' the document is built.
    ''' </summary>
    Public Sub RefreshAllElementsAndBuild()
        Me.EnableElementOptionsButtons(Me.DocumentData.Sections.Count)
        Me.SetDocumentNumberingWidth()
        For Each ds As Section In Me.DocumentData.Sections
            For Each de As Element In ds.DataElements
                de.Refresh()
            Next
        Next
        ' When answer blocks are present, the document is built, the answer blocks are updated,
        ' and the document is built again, so the final layout is produced after the update. A
        ' document without answer blocks is built once.
        Me.BuildDocument(True)
        If Me.HasAnswerBlocks = True Then
            Me.UpdateAnswerBlocks()
            Me.BuildDocument(True)
        End If
        ' Post-build drawing, the button state updates and the undo entry come after the final
        ' build. Each call therefore adds exactly one undo step.
        Me.DrawPagePostBuild()
        FormWorkspace.UpdateEditButtons()
        FormWorkspace.UpdateMoveButtons()
        Me.AddUndo()
    End Sub

    ''' <summary>
    ''' Runs the same sequence as RefreshAllElementsAndBuild, but refreshes only the active element
    ''' of the active section. The singular HasAnswerBlock and UpdateAnswerBlock pair decides
    ''' whether a second build happens. If there is no active section or element, the refresh is
    ''' skipped and the document is still rebuilt and an undo step added.
    ''' </summary>
    Public Sub RefreshActiveElementAndBuild()
        Me.EnableElementOptionsButtons(Me.DocumentData.Sections.Count)
        Me.SetDocumentNumberingWidth()
        Dim ac_section As Section = Me.AcquireActiveDataSection()
        If Not ac_section Is Nothing Then
            Dim ac_element As Element = ac_section.AcquireActiveDataElement
            If Not ac_element Is Nothing Then
                ac_element.Refresh()
            End If
        End If
        Me.BuildDocument(True)
        If Me.HasAnswerBlock = True Then
            Me.UpdateAnswerBlock()
            Me.BuildDocument(True)
        End If
        Me.DrawPagePostBuild()
        FormWorkspace.UpdateEditButtons()
        FormWorkspace.UpdateMoveButtons()
        Me.AddUndo()
    End Sub

    ''' <summary>
    ''' Lightest rebuild: no element is refreshed and no answer-block update or second build
    ''' happens. It is called here after changes that only set visibility flags or key colors on
    ''' elements.
    ''' </summary>
    Public Sub RefreshNoElementsAndBuild()
        Me.EnableElementOptionsButtons(Me.DocumentData.Sections.Count)
        Me.SetDocumentNumberingWidth()
        Me.BuildDocument(True)
        Me.DrawPagePostBuild()
        FormWorkspace.UpdateEditButtons()
        FormWorkspace.UpdateMoveButtons()
        Me.AddUndo()
    End Sub

#End Region

End Class
