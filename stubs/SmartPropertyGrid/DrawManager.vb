' Stands in for VisualHint.SmartPropertyGrid (the property grid library): the draw manager type that the program's own manager derives from, and its text helper.
Namespace Global.VisualHint.SmartPropertyGrid

    Public Enum ButtonID
        None
        Up
        Down
    End Enum

    ''' <summary>
    ''' The grid paints its rows itself; a draw manager only holds the grid and the hooks a subclass overrides.
    ''' </summary>
    Public Class LightColorDrawManager

        Public Const DT_LEFT As Integer = &H0
        Public Const DT_RIGHT As Integer = &H2
        Public Const DT_VCENTER As Integer = &H4
        Public Const DT_SINGLELINE As Integer = &H20
        Public Const DT_NOPREFIX As Integer = &H800
        Public Const DT_RTLREADING As Integer = &H20000
        Public Const DT_WORD_ELLIPSIS As Integer = &H40000

        Private _grid As PropertyGrid

        Public Overridable Property Grid As PropertyGrid
            Get
                Return _grid
            End Get
            Set(value As PropertyGrid)
                _grid = value
            End Set
        End Property

        Public Overridable ReadOnly Property CommentsGapHeight As Integer
            Get
                Return 3
            End Get
        End Property

        Public Overridable ReadOnly Property ShowCategoryVerticalLine As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Every Draw hook here has an empty body, so a subclass that calls MyBase gets nothing
        ''' painted by the base. The library's draw manager, by contrast, paints its part of the
        ''' grid in these hooks.
        ''' </summary>
        Public Overridable Sub DrawPlusMinusSign(graphics As Graphics, control As Control, itemRect As Rectangle, propEnum As PropertyEnumerator)
        End Sub

        Public Overridable Sub DrawButton(graphics As Graphics, control As Control, buttonRect As Rectangle, drawPressed As Boolean, drawHoverEffect As Boolean, drawValueIn As PropertyValue.DrawValueIn)
        End Sub

        Public Overridable Sub DrawButtonsGap(graphics As Graphics, commentRect As Rectangle)
        End Sub

        Public Overridable Sub DrawButtonsBackground(graphics As Graphics, rect As Rectangle)
        End Sub

        Public Overridable Sub DrawCategoryLabelBackground(graphics As Graphics, rect As Rectangle, enumSelf As PropertyEnumerator)
        End Sub

        Public Overridable Sub DrawCategoryLabelText(graphics As Graphics, itemRect As Rectangle, labelRect As Rectangle, textColor As Color, enumSelf As PropertyEnumerator)
        End Sub

        Public Overridable Sub DrawCategoryValue(graphics As Graphics, valueRect As Rectangle, textColor As Color, enumSelf As PropertyEnumerator)
        End Sub

        Public Overridable Sub DrawCheckBox(graphics As Graphics, control As Control, buttonRect As Rectangle, drawChecked As Boolean, drawEnabled As Boolean, drawValueIn As PropertyValue.DrawValueIn)
        End Sub

        Public Overridable Sub DrawCheckBoxIndeterminate(graphics As Graphics, control As Control, buttonRect As Rectangle, drawEnabled As Boolean, drawValueIn As PropertyValue.DrawValueIn)
        End Sub

        Public Overridable Sub DrawCommentsBackground(graphics As Graphics, commentRect As Rectangle)
        End Sub

        Public Overridable Sub DrawCommentsGap(graphics As Graphics, rect As Rectangle)
        End Sub

        Public Overridable Sub DrawCommentText(graphics As Graphics, rect As Rectangle, enumerator As PropertyVisibleDeepEnumerator)
        End Sub

        Public Overridable Sub DrawDropDownButton(graphics As Graphics, control As Control, drawDown As Boolean, buttonRect As Rectangle, drawPressed As Boolean, drawHoverEffect As Boolean, drawValueIn As PropertyValue.DrawValueIn)
        End Sub

        Public Overridable Sub DrawGridBackground(graphics As Graphics, rect As Rectangle)
        End Sub

        Public Overridable Sub DrawGridNonClientArea(graphics As Graphics, rect As Rectangle)
        End Sub

        Public Overridable Sub DrawLeftColumnBackground(graphics As Graphics, rect As Rectangle, propEnum As PropertyEnumerator)
        End Sub

        Public Overridable Sub DrawProgressBar(graphics As Graphics, control As Control, valueRect As Rectangle, drawFrame As Boolean, value As Object, minValue As Object, maxValue As Object)
        End Sub

        Public Overridable Sub DrawPropertyHyperlinkLabelText(graphics As Graphics, labelColumnRect As Rectangle, textColor As Color, enumSelf As PropertyVisibleDeepEnumerator)
        End Sub

        Public Overridable Sub DrawPropertyLabelBackground(graphics As Graphics, labelRect As Rectangle, enumSelf As PropertyEnumerator)
        End Sub

        Public Overridable Sub DrawPropertyLabelText(graphics As Graphics, labelColumnRect As Rectangle, strRect As Rectangle, textColor As Color, enumSelf As PropertyVisibleDeepEnumerator)
        End Sub

        Public Overridable Sub DrawPropertyValueBackground(graphics As Graphics, rect As Rectangle, enumerator As PropertyEnumerator, drawValueIn As PropertyValue.DrawValueIn)
        End Sub

        Public Overridable Sub DrawRadioButton(graphics As Graphics, control As Control, radioRect As Rectangle, drawChecked As Boolean, drawEnabled As Boolean, drawValueIn As PropertyValue.DrawValueIn)
        End Sub

        Public Overridable Sub DrawRadioButtonIndeterminate(graphics As Graphics, control As Control, buttonRect As Rectangle, drawEnabled As Boolean, drawValueIn As PropertyValue.DrawValueIn)
        End Sub

        Public Overridable Sub DrawSeparationLines(graphics As Graphics, itemRect As Rectangle, labelRect As Rectangle, enumSelf As PropertyEnumerator)
        End Sub

        Public Overridable Sub DrawSubCategoryLabelBackground(graphics As Graphics, labelRectX As Integer, rect As Rectangle, enumSelf As PropertyEnumerator)
        End Sub

        Public Overridable Sub DrawSubCategoryLabelText(graphics As Graphics, itemRect As Rectangle, labelRect As Rectangle, textColor As Color, enumSelf As PropertyEnumerator)
        End Sub

        Public Overridable Sub DrawUpDownButton(graphics As Graphics, control As Control, buttonRect As Rectangle, pushedButton As ButtonID, overButton As ButtonID)
        End Sub

        Public Overridable Function GetButtonTextColor() As Color
            Return SystemColors.ControlText
        End Function

        Public Overridable Function GetDisplayName([property] As [Property], displayName As String) As String
            Return displayName
        End Function

        Public Overridable Function GetPropertyHeight([property] As [Property]) As Integer
            Return Grid.RowHeightOf([property])
        End Function

        Public Overridable Function GetPropertyHyperlinkLabelTextAlignment() As Integer
            Return 0
        End Function

        Public Overridable Function GetPropertyLabelFont([property] As [Property]) As Font
            Return Grid.Font
        End Function

        Public Overridable Function GetValueBackgroundColor(propEnum As PropertyEnumerator) As Color
            Return Grid.PropertyValueBackColor
        End Function

        Public Overridable Sub NcCalcSize(ByRef rect As Rectangle)
        End Sub
    End Class

    Public NotInheritable Class Win32Calls

        Private Sub New()
        End Sub

        ''' <summary>Draws text with DrawText-style flags through TextRenderer.</summary>
        Public Shared Sub DrawText(graphics As Graphics, text As String, rect As Rectangle, font As Font, color As Color, flags As Integer)
            ' Only these six DT_ flags reach TextRenderer, and DT_LEFT needs no mapping because it
            ' is zero. Any other bit a caller sets, such as DT_CENTER or DT_END_ELLIPSIS, is
            ' dropped here, whereas Win32 DrawText honours it.
            Dim f = TextFormatFlags.Default
            If (flags And LightColorDrawManager.DT_RIGHT) <> 0 Then f = f Or TextFormatFlags.Right
            If (flags And LightColorDrawManager.DT_VCENTER) <> 0 Then f = f Or TextFormatFlags.VerticalCenter
            If (flags And LightColorDrawManager.DT_SINGLELINE) <> 0 Then f = f Or TextFormatFlags.SingleLine
            If (flags And LightColorDrawManager.DT_NOPREFIX) <> 0 Then f = f Or TextFormatFlags.NoPrefix
            If (flags And LightColorDrawManager.DT_RTLREADING) <> 0 Then f = f Or TextFormatFlags.RightToLeft
            If (flags And LightColorDrawManager.DT_WORD_ELLIPSIS) <> 0 Then f = f Or TextFormatFlags.WordEllipsis
            TextRenderer.DrawText(graphics, text, font, rect, color, f)
        End Sub
    End Class

End Namespace
