' Customizes the smart property grid's light color scheme: it keeps two category colors, two
' subcategory colors and a bold-font flag, and each public setter repaints the grid. Category rows
' and unselected subcategory rows get horizontal gradients from the first color to the second,
' with the colors swapped under right-to-left layout so the first color stays at the side where
' text starts. The expand sign is filled with the first subcategory color, and the left column
' with the first category color. Each custom draw method mirrors its rectangle for right-to-left
' layout, compares it with the clip bounds, and returns early when nothing is visible. The
' remaining overrides forward unchanged to the base class.
Imports VisualHint.SmartPropertyGrid

Public Class MyLightColorDrawManager
    Inherits LightColorDrawManager

    ''' <summary>
    ''' Start color of the category gradient, at the left edge in left-to-right layout and at the
    ''' right edge under right-to-left. It is also the solid fill of the left column.
    ''' </summary>
    Private _categoryBkgColor1 As Color
    ''' <summary>
    ''' End color of the category gradient, at the edge opposite the first category color.
    ''' </summary>
    Private _categoryBkgColor2 As Color
    ''' <summary>
    ''' Start color of the subcategory gradient, also used to fill the inside of the plus/minus sign
    ''' box.
    ''' </summary>
    Private _subCategoryBkgColor1 As Color
    ''' <summary>
    ''' End color of the subcategory gradient.
    ''' </summary>
    Private _subCategoryBkgColor2 As Color

    ''' <summary>
    ''' When True, category labels use a bold font built from the grid font's name and size;
    ''' otherwise they use the grid font's own style.
    ''' </summary>
    Private _useBoldFontForCategories As Boolean = False

    ''' <summary>
    ''' Each setter stores the value and then calls Grid.Refresh so the change shows at once. The
    ''' same holds for the four setters below, so they rely on a grid already being attached.
    ''' </summary>
    Public Property CategoryBkgColor1 As Color
        Get
            Return _categoryBkgColor1
        End Get
        Set
            _categoryBkgColor1 = Value
            Grid.Refresh()
        End Set
    End Property

    Public Property CategoryBkgColor2 As Color
        Get
            Return _categoryBkgColor2
        End Get
        Set
            _categoryBkgColor2 = Value
            Grid.Refresh()
        End Set
    End Property

    Public Property SubCategoryBkgColor1 As Color
        Get
            Return _subCategoryBkgColor1
        End Get
        Set
            _subCategoryBkgColor1 = Value
            Grid.Refresh()
        End Set
    End Property

    Public Property SubCategoryBkgColor2 As Color
        Get
            Return _subCategoryBkgColor2
        End Get
        Set
            _subCategoryBkgColor2 = Value
            Grid.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Read by DrawCategoryLabelText on every paint, so the refresh in the setter is enough to
    ''' switch the label font.
    ''' </summary>
    Public Property UseBoldFontForCategories As Boolean
        Get
            Return _useBoldFontForCategories
        End Get
        Set(value As Boolean)
            _useBoldFontForCategories = value
            Grid.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Sets both gradient ends and refreshes once, where two separate property sets would repaint
    ''' twice.
    ''' </summary>
    Public Sub SetCategoryBackgroundColors(clr1 As Color, clr2 As Color)
        _categoryBkgColor1 = clr1
        _categoryBkgColor2 = clr2

        Grid.Refresh()
    End Sub

    ''' <summary>
    ''' Same as SetCategoryBackgroundColors, applied to the subcategory gradient.
    ''' </summary>
    Public Sub SetSubCategoryBackgroundColors(clr1 As Color, clr2 As Color)
        _subCategoryBkgColor1 = clr1
        _subCategoryBkgColor2 = clr2

        Grid.Refresh()
    End Sub

    ''' <summary>
    ''' Gives derived classes read-only access to the same fields; the drawing code in this class
    ''' reads the fields directly.
    ''' </summary>
    Protected ReadOnly Property CategoryLeftBackgroundColor As Color
        Get
            Return _categoryBkgColor1
        End Get
    End Property

    Protected ReadOnly Property CategoryRightBackgroundColor As Color
        Get
            Return _categoryBkgColor2
        End Get
    End Property

    Protected ReadOnly Property SubCategoryLeftBackgroundColor As Color
        Get
            Return _subCategoryBkgColor1
        End Get
    End Property

    Protected ReadOnly Property SubCategoryRightBackgroundColor As Color
        Get
            Return _subCategoryBkgColor2
        End Get
    End Property

    ''' <summary>
    ''' All four colors start white, so every gradient is flat white until colors are set. The
    ''' fields are written directly, so no Grid.Refresh runs before a grid is attached.
    ''' </summary>
    Public Sub New()
        _categoryBkgColor1 = Color.White
        _categoryBkgColor2 = Color.White

        _subCategoryBkgColor1 = Color.White
        _subCategoryBkgColor2 = Color.White
    End Sub

    Public Overrides ReadOnly Property CommentsGapHeight As Integer
        Get
            Return MyBase.CommentsGapHeight
        End Get
    End Property

    ''' <summary>
    ''' Passes through to the base; the setters and every drawing method here reach the grid's
    ''' colors, fonts, focus state and mirroring through this property.
    ''' </summary>
    Public Overrides Property Grid As VisualHint.SmartPropertyGrid.PropertyGrid
        Get
            Return MyBase.Grid
        End Get
        Set(value As VisualHint.SmartPropertyGrid.PropertyGrid)
            MyBase.Grid = value
        End Set
    End Property

    Public Overrides ReadOnly Property ShowCategoryVerticalLine As Boolean
        Get
            Return MyBase.ShowCategoryVerticalLine
        End Get
    End Property

    ''' <summary>
    ''' Draws the expand/collapse glyph as a box filled with the first subcategory color and
    ''' outlined in the property's fore color. A horizontal bar is always drawn, and a vertical bar
    ''' turns it into a plus only while the property is collapsed.
    ''' </summary>
    Public Overrides Sub DrawPlusMinusSign(graphics As System.Drawing.Graphics, control As System.Windows.Forms.Control, itemRect As System.Drawing.Rectangle, propEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator)
        Dim bLightDraw As Boolean = True
        Dim prop As [Property] = propEnum.Property
        ' The sign rectangle comes from the property in left-to-right coordinates and is mirrored
        ' only where it is used for drawing.
        Dim signRect As Rectangle = prop.GetSignRect(itemRect, propEnum)

        ' no need to draw it if it does not appear in the update region
        If Rectangle.Intersect(Grid.TransformRectIfRTL(signRect), Rectangle.Round(graphics.ClipBounds)).IsEmpty Then
            Return
        End If

        ' Grows the sign box by one pixel on every side: a 9x9 box at (10,10) becomes 11x11 at
        ' (9,9).
        Dim fillRect As Rectangle = New Rectangle(signRect.X - 1, signRect.Y - 1, signRect.Width + 2, signRect.Height + 2)
        Using brush1 As Brush = New SolidBrush(SubCategoryBkgColor1)
            ' Moving the origin back by one and shrinking the size by one gives (10,10) 10x10 in
            ' the example. That covers exactly the pixels the 9x9 outline spans, because
            ' DrawRectangle paints one pixel past Width and Height.
            Dim filterRect1 As Rectangle = fillRect
            filterRect1.X = filterRect1.X + 1
            filterRect1.Y = filterRect1.Y + 1
            filterRect1.Width = filterRect1.Width - 1
            filterRect1.Height = filterRect1.Height - 1
            filterRect1 = Grid.TransformRectIfRTL(filterRect1)
            graphics.FillRectangle(brush1, filterRect1)
        End Using

        Using pen As Pen = New Pen(propEnum.Property.ForeColor)
            ' signRect is replaced by its mirrored form here, so the center point below is
            ' computed in drawing coordinates, not layout coordinates.
            signRect = Grid.TransformRectIfRTL(signRect)
            graphics.DrawRectangle(pen, signRect)
        End Using

        ' Width / 2 is a Double division, and the sum is converted back to Integer with
        ' half-to-even rounding. For X = 10 and Width = 9, 10 + 4.5 = 14.5 becomes 14.
        Dim centerPoint As Point = New Point(signRect.X + (signRect.Width / 2), signRect.Y + (signRect.Height / 2))

        Using pen As Pen = New Pen(propEnum.Property.ForeColor)
            ' The bar runs from three pixels left of center to three pixels right, seven pixels in
            ' all, and the vertical bar below has the same length.
            graphics.DrawLine(pen, centerPoint.X - 3, centerPoint.Y, centerPoint.X + 3, centerPoint.Y)
            If Not prop.Expanded Then
                graphics.DrawLine(pen, centerPoint.X, centerPoint.Y - 3, centerPoint.X, centerPoint.Y + 3)
            End If
        End Using
    End Sub

    Public Overrides Sub DrawButton(graphics As System.Drawing.Graphics, control As System.Windows.Forms.Control, buttonRect As System.Drawing.Rectangle, drawPressed As Boolean, drawHoverEffect As Boolean, drawValueIn As VisualHint.SmartPropertyGrid.PropertyValue.DrawValueIn)
        MyBase.DrawButton(graphics, control, buttonRect, drawPressed, drawHoverEffect, drawValueIn)
    End Sub

    Public Overrides Sub DrawButtonsGap(graphics As System.Drawing.Graphics, commentRect As System.Drawing.Rectangle)
        MyBase.DrawButtonsGap(graphics, commentRect)
    End Sub

    Public Overrides Sub DrawButtonsBackground(graphics As System.Drawing.Graphics, rect As System.Drawing.Rectangle)
        MyBase.DrawButtonsBackground(graphics, rect)
    End Sub

    ''' <summary>
    ''' Paints the whole category row with a horizontal gradient of the two category colors, after
    ''' first checking that the row intersects the clip area.
    ''' </summary>
    Public Overrides Sub DrawCategoryLabelBackground(graphics As System.Drawing.Graphics, rect As System.Drawing.Rectangle, enumSelf As VisualHint.SmartPropertyGrid.PropertyEnumerator)
        Dim bLightDraw As Boolean = True

        Dim interRect As Rectangle
        interRect = Rectangle.Intersect(Grid.TransformRectIfRTL(rect), Rectangle.Round(graphics.ClipBounds))
        If interRect.IsEmpty Then
            Return
        End If

        Dim labelRect As Rectangle = enumSelf.Property.GetLabelColumnRect(rect, enumSelf)
        Dim left As Integer

        ' Extends the row up by one pixel while keeping its bottom edge fixed: Y = 20, Height = 18
        ' becomes Y = 19, Height = 19, with the bottom still at 38.
        rect.Y -= 1
        rect.Height += 1

        interRect = rect
        left = enumSelf.Property.ParentGrid.GlobalTextMargin
        ' The gradient brush is built on the mirrored rectangle, so its left and right ends match
        ' what is actually filled.
        interRect = Grid.TransformRectIfRTL(interRect)

        Dim aBrush As Brush
        ' Swapping the colors under right-to-left keeps the first category color at the right,
        ' which is the leading edge of mirrored text. An angle of 0 makes the gradient run
        ' horizontally.
        If Me.Grid.RightToLeft = RightToLeft.Yes Then
            aBrush = New System.Drawing.Drawing2D.LinearGradientBrush(interRect, _categoryBkgColor2, _categoryBkgColor1, 0.0F)
        Else
            aBrush = New System.Drawing.Drawing2D.LinearGradientBrush(interRect, _categoryBkgColor1, _categoryBkgColor2, 0.0F)
        End If
        ' Fills the full row rather than only its visible part; the Graphics clip region limits
        ' what reaches the screen.
        graphics.FillRectangle(aBrush, interRect)
        aBrush.Dispose()

        Return
    End Sub

    ''' <summary>
    ''' Draws the category name with a font created for this call and disposed at the end, so
    ''' UseBoldFontForCategories takes effect on every repaint.
    ''' </summary>
    Public Overrides Sub DrawCategoryLabelText(graphics As System.Drawing.Graphics, itemRect As System.Drawing.Rectangle, labelRect As System.Drawing.Rectangle, textColor As System.Drawing.Color, enumSelf As VisualHint.SmartPropertyGrid.PropertyEnumerator)
        Dim bLightDraw As Boolean = True

        Dim myFont As Font = Nothing
        If Me.UseBoldFontForCategories Then
            ' Only the grid font's name and size are kept, so any other style bits such as italic
            ' are replaced by plain bold.
            myFont = New Font(Me.Grid.Font.Name, Me.Grid.Font.Size, FontStyle.Bold)
        Else
            myFont = New Font(Me.Grid.Font.Name, Me.Grid.Font.Size, Me.Grid.Font.Style)
        End If

        ' The label rectangle is mirrored before drawing so right-to-left text is placed on the
        ' mirrored side.
        labelRect = Grid.TransformRectIfRTL(labelRect)

        ' The incoming textColor is overwritten, so category names are always drawn in black
        ' whatever color the grid passes.
        textColor = Color.Black

        ' Draws a single line, centered vertically, with & shown literally. A word ellipsis is
        ' added only when the grid's EllipsisMode has the EllipsisOnLabels bit set, and
        ' right-to-left grids right-align the text with right-to-left reading order.
        Win32Calls.DrawText(graphics, enumSelf.Property.DisplayName, labelRect, myFont, textColor,
            DT_SINGLELINE Or DT_VCENTER Or DT_NOPREFIX Or If((Grid.EllipsisMode And VisualHint.SmartPropertyGrid.PropertyGrid.EllipsisModes.EllipsisOnLabels) <> 0, DT_WORD_ELLIPSIS, 0) _
             Or If(Grid.RightToLeft = Windows.Forms.RightToLeft.Yes, DT_RIGHT Or DT_RTLREADING, DT_LEFT))

        ' Releases the font created above once the text has been drawn.
        If myFont IsNot Nothing Then
            myFont.Dispose()
        End If

        Return
    End Sub

    ''' <summary>
    ''' Category value areas keep the base drawing; only the label background and text are
    ''' customized.
    ''' </summary>
    Public Overrides Sub DrawCategoryValue(graphics As System.Drawing.Graphics, valueRect As System.Drawing.Rectangle, textColor As System.Drawing.Color, enumSelf As VisualHint.SmartPropertyGrid.PropertyEnumerator)
        MyBase.DrawCategoryValue(graphics, valueRect, textColor, enumSelf)
    End Sub

    Public Overrides Sub DrawCheckBox(graphics As System.Drawing.Graphics, control As System.Windows.Forms.Control, buttonRect As System.Drawing.Rectangle, drawChecked As Boolean, drawEnabled As Boolean, drawValueIn As VisualHint.SmartPropertyGrid.PropertyValue.DrawValueIn)
        MyBase.DrawCheckBox(graphics, control, buttonRect, drawChecked, drawEnabled, drawValueIn)
    End Sub

    Public Overrides Sub DrawCheckBoxIndeterminate(graphics As System.Drawing.Graphics, control As System.Windows.Forms.Control, buttonRect As System.Drawing.Rectangle, drawEnabled As Boolean, drawValueIn As VisualHint.SmartPropertyGrid.PropertyValue.DrawValueIn)
        MyBase.DrawCheckBoxIndeterminate(graphics, control, buttonRect, drawEnabled, drawValueIn)
    End Sub

    Public Overrides Sub DrawCommentsBackground(graphics As System.Drawing.Graphics, commentRect As System.Drawing.Rectangle)
        MyBase.DrawCommentsBackground(graphics, commentRect)
    End Sub

    Public Overrides Sub DrawCommentsGap(graphics As System.Drawing.Graphics, rect As System.Drawing.Rectangle)
        MyBase.DrawCommentsGap(graphics, rect)
    End Sub

    Public Overrides Sub DrawCommentText(graphics As System.Drawing.Graphics, rect As System.Drawing.Rectangle, enumerator As VisualHint.SmartPropertyGrid.PropertyVisibleDeepEnumerator)
        MyBase.DrawCommentText(graphics, rect, enumerator)
    End Sub

    Public Overrides Sub DrawDropDownButton(graphics As System.Drawing.Graphics, control As System.Windows.Forms.Control, drawDown As Boolean, buttonRect As System.Drawing.Rectangle, drawPressed As Boolean, drawHoverEffect As Boolean, drawValueIn As VisualHint.SmartPropertyGrid.PropertyValue.DrawValueIn)
        MyBase.DrawDropDownButton(graphics, control, drawDown, buttonRect, drawPressed, drawHoverEffect, drawValueIn)
    End Sub

    Public Overrides Sub DrawGridBackground(graphics As System.Drawing.Graphics, rect As System.Drawing.Rectangle)
        MyBase.DrawGridBackground(graphics, rect)
    End Sub

    Public Overrides Sub DrawGridNonClientArea(graphics As System.Drawing.Graphics, rect As System.Drawing.Rectangle)
        MyBase.DrawGridNonClientArea(graphics, rect)
    End Sub

    ''' <summary>
    ''' Fills only the visible part of the mirrored left column with the first category color as a
    ''' solid color, not a gradient.
    ''' </summary>
    Public Overrides Sub DrawLeftColumnBackground(graphics As System.Drawing.Graphics, rect As System.Drawing.Rectangle, propEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator)
        Dim fillRect As Rectangle
        rect = Grid.TransformRectIfRTL(rect)
        fillRect = Rectangle.Intersect(rect, Rectangle.Round(graphics.ClipBounds))
        If fillRect.IsEmpty Then
            Return
        End If

        Using brush As New SolidBrush(_categoryBkgColor1)
            graphics.FillRectangle(brush, fillRect)
        End Using
        Return
    End Sub

    Public Overrides Sub DrawProgressBar(graphics As System.Drawing.Graphics, control As System.Windows.Forms.Control, valueRect As System.Drawing.Rectangle, drawFrame As Boolean, value As Object, minValue As Object, maxValue As Object)
        MyBase.DrawProgressBar(graphics, control, valueRect, drawFrame, value, minValue, maxValue)
    End Sub

    Public Overrides Sub DrawPropertyHyperlinkLabelText(graphics As System.Drawing.Graphics, labelColumnRect As System.Drawing.Rectangle, textColor As System.Drawing.Color, enumSelf As VisualHint.SmartPropertyGrid.PropertyVisibleDeepEnumerator)
        MyBase.DrawPropertyHyperlinkLabelText(graphics, labelColumnRect, textColor, enumSelf)
    End Sub

    ''' <summary>
    ''' Paints the label cell in two layers: first the whole cell in the grid's background color,
    ''' then an inset band in the selection color or the property's own background color.
    ''' </summary>
    Public Overrides Sub DrawPropertyLabelBackground(graphics As System.Drawing.Graphics, labelRect As System.Drawing.Rectangle, enumSelf As VisualHint.SmartPropertyGrid.PropertyEnumerator)
        If Rectangle.Intersect(Grid.TransformRectIfRTL(labelRect), Rectangle.Round(graphics.ClipBounds)).IsEmpty Then
            Return
        End If

        Dim brush As Brush

        Using backBrush As Brush = New SolidBrush(Me.Grid.GridBackColor)
            graphics.FillRectangle(backBrush, Grid.TransformRectIfRTL(labelRect))
        End Using

        ' The band starts half the global text margin to the left of the text and ends one pixel
        ' before the cell's right edge. With a margin of 6 it starts 3 pixels left, and CInt
        ' rounds half to even, so a margin of 5 gives 2.5, which becomes 2.
        Dim textRect As Rectangle = enumSelf.Property.GetLabelTextRect(labelRect, enumSelf)
        Dim left As Integer = enumSelf.Property.ParentGrid.GlobalTextMargin
        textRect.X = textRect.X - CInt(left / 2)
        textRect.Width = labelRect.Right - textRect.Left - 1
        ' Y + 1 and Height - 3 move the top down by one pixel and the bottom up by two, leaving a
        ' gap against the separation lines.
        textRect.Y = textRect.Y + 1
        textRect.Height = textRect.Height - 3

        If enumSelf.Property.Selected Then
            Dim clr As Color
            ' The focused selection color is used while the grid has focus or while this
            ' property's in-place editor is active; otherwise the unfocused selection color is
            ' used.
            If Me.Grid.GridContainsFocus OrElse enumSelf.Property.InPlaceCtrlInAction IsNot Nothing Then
                clr = Me.Grid.SelectedBackColor
            Else
                clr = Me.Grid.SelectedNotFocusedBackColor
            End If
            brush = New SolidBrush(clr)
        Else
            brush = New SolidBrush(enumSelf.Property.BackColor)
        End If
        ' The band's geometry is worked out in layout coordinates and mirrored only just before
        ' filling.
        textRect = Grid.TransformRectIfRTL(textRect)
        graphics.FillRectangle(brush, textRect)
        brush.Dispose()
    End Sub

    Public Overrides Sub DrawPropertyLabelText(graphics As System.Drawing.Graphics, labelColumnRect As System.Drawing.Rectangle, strRect As System.Drawing.Rectangle, textColor As System.Drawing.Color, enumSelf As VisualHint.SmartPropertyGrid.PropertyVisibleDeepEnumerator)
        MyBase.DrawPropertyLabelText(graphics, labelColumnRect, strRect, textColor, enumSelf)
    End Sub

    Public Overrides Sub DrawPropertyValueBackground(graphics As System.Drawing.Graphics, rect As System.Drawing.Rectangle, enumerator As VisualHint.SmartPropertyGrid.PropertyEnumerator, drawValueIn As VisualHint.SmartPropertyGrid.PropertyValue.DrawValueIn)
        MyBase.DrawPropertyValueBackground(graphics, rect, enumerator, drawValueIn)
    End Sub

    Public Overrides Sub DrawRadioButton(graphics As System.Drawing.Graphics, control As System.Windows.Forms.Control, radioRect As System.Drawing.Rectangle, drawChecked As Boolean, drawEnabled As Boolean, drawValueIn As VisualHint.SmartPropertyGrid.PropertyValue.DrawValueIn)
        MyBase.DrawRadioButton(graphics, control, radioRect, drawChecked, drawEnabled, drawValueIn)
    End Sub

    Public Overrides Sub DrawRadioButtonIndeterminate(graphics As System.Drawing.Graphics, control As System.Windows.Forms.Control, buttonRect As System.Drawing.Rectangle, drawEnabled As Boolean, drawValueIn As VisualHint.SmartPropertyGrid.PropertyValue.DrawValueIn)
        MyBase.DrawRadioButtonIndeterminate(graphics, control, buttonRect, drawEnabled, drawValueIn)
    End Sub

    Public Overrides Sub DrawSeparationLines(graphics As System.Drawing.Graphics, itemRect As System.Drawing.Rectangle, labelRect As System.Drawing.Rectangle, enumSelf As VisualHint.SmartPropertyGrid.PropertyEnumerator)
        MyBase.DrawSeparationLines(graphics, itemRect, labelRect, enumSelf)
    End Sub

    ''' <summary>
    ''' Fills a subcategory row from just after its expand sign to the right edge. Selected rows get
    ''' a solid selection color and other rows get the subcategory gradient.
    ''' </summary>
    Public Overrides Sub DrawSubCategoryLabelBackground(graphics As System.Drawing.Graphics, labelRectX As Integer, rect As System.Drawing.Rectangle, enumSelf As VisualHint.SmartPropertyGrid.PropertyEnumerator)
        Dim bLightDraw As Boolean = True

        Dim fillRect As Rectangle
        fillRect = Rectangle.Intersect(Grid.TransformRectIfRTL(rect), Rectangle.Round(graphics.ClipBounds))
        If fillRect.IsEmpty Then
            Return
        End If

        Dim innerLabelRect As Rectangle = enumSelf.Property.GetLabelColumnRect(rect, enumSelf)
        Dim innerLeft As Integer

        ' Insets the row by one pixel at the top and two at the bottom, as the property label band
        ' does.
        rect.Y = rect.Y + 1
        rect.Height = rect.Height - 3


        Dim signRect As Rectangle

        innerLeft = enumSelf.Property.ParentGrid.GlobalTextMargin
        fillRect = rect
        signRect = enumSelf.Property.GetSignRect(rect, enumSelf)

        ' With a sign present the fill starts half the margin past the sign's right edge,
        ' otherwise half the margin past the label column's left edge. The Double result is
        ' rounded half to even: a sign right edge of 25 with margin 5 gives 27.5, which becomes
        ' 28.
        If signRect <> Rectangle.Empty Then
            fillRect.X = signRect.Right + (innerLeft / 2)
        Else
            fillRect.X = innerLabelRect.Left + (innerLeft / 2)
        End If
        ' The width is measured from the new left edge to the row's original right edge, so
        ' changing X does not move the right edge.
        fillRect.Width = rect.Right - fillRect.Left
        fillRect = Grid.TransformRectIfRTL(fillRect)

        Dim brush As Brush
        If enumSelf.Property.Selected Then
            ' Unlike the property label band, only grid focus decides the selection color here; an
            ' active in-place editor is not checked.
            brush = New SolidBrush(If(Grid.GridContainsFocus, Grid.SelectedBackColor, Grid.SelectedNotFocusedBackColor))
        Else
            ' The same color swap as for categories keeps the first subcategory color on the
            ' leading edge under right-to-left layout.
            If Me.Grid.RightToLeft = RightToLeft.Yes Then
                brush = New System.Drawing.Drawing2D.LinearGradientBrush(fillRect, _subCategoryBkgColor2, _subCategoryBkgColor1, 0.0F)
            Else
                brush = New System.Drawing.Drawing2D.LinearGradientBrush(fillRect, _subCategoryBkgColor1, _subCategoryBkgColor2, 0.0F)
            End If
        End If
        graphics.FillRectangle(brush, fillRect)
        brush.Dispose()
    End Sub

    ''' <summary>
    ''' Subcategory text keeps the base drawing, so UseBoldFontForCategories does not affect it.
    ''' </summary>
    Public Overrides Sub DrawSubCategoryLabelText(graphics As System.Drawing.Graphics, itemRect As System.Drawing.Rectangle, labelRect As System.Drawing.Rectangle, textColor As System.Drawing.Color, enumSelf As VisualHint.SmartPropertyGrid.PropertyEnumerator)
        MyBase.DrawSubCategoryLabelText(graphics, itemRect, labelRect, textColor, enumSelf)
    End Sub

    Public Overrides Sub DrawUpDownButton(graphics As System.Drawing.Graphics, control As System.Windows.Forms.Control, buttonRect As System.Drawing.Rectangle, pushedButton As VisualHint.SmartPropertyGrid.ButtonID, overButton As VisualHint.SmartPropertyGrid.ButtonID)
        MyBase.DrawUpDownButton(graphics, control, buttonRect, pushedButton, overButton)
    End Sub

    Public Overrides Function GetButtonTextColor() As System.Drawing.Color
        Return MyBase.GetButtonTextColor()
    End Function

    ''' <summary>
    ''' Equals and GetHashCode both forward to the base, so they keep whatever comparison the base
    ''' defines and stay consistent with each other.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        Return MyBase.Equals(obj)
    End Function

    Public Overrides Function GetDisplayName([property] As VisualHint.SmartPropertyGrid.Property, displayName As String) As String
        Return MyBase.GetDisplayName([property], displayName)
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return MyBase.GetHashCode()
    End Function

    Public Overrides Function GetPropertyHeight([property] As VisualHint.SmartPropertyGrid.Property) As Integer
        Return MyBase.GetPropertyHeight([property])
    End Function

    Public Overrides Function GetPropertyHyperlinkLabelTextAlignment() As Integer
        Return MyBase.GetPropertyHyperlinkLabelTextAlignment()
    End Function

    ''' <summary>
    ''' Ordinary property labels keep the base font; only category labels use the bold setting.
    ''' </summary>
    Public Overrides Function GetPropertyLabelFont([property] As VisualHint.SmartPropertyGrid.Property) As System.Drawing.Font
        Return MyBase.GetPropertyLabelFont([property])
    End Function

    Public Overrides Function GetValueBackgroundColor(propEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator) As System.Drawing.Color
        Return MyBase.GetValueBackgroundColor(propEnum)
    End Function

    ''' <summary>
    ''' The rectangle is passed ByRef, so any adjustment the base makes to the non-client area
    ''' reaches the caller.
    ''' </summary>
    Public Overrides Sub NcCalcSize(ByRef rect As System.Drawing.Rectangle)
        MyBase.NcCalcSize(rect)
    End Sub

    Public Overrides Function ToString() As String
        Return MyBase.ToString()
    End Function
End Class
