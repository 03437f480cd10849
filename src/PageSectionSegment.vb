' Turns one display section into its placed form on a page. The constructor copies the page's
' current top, inside bounds and remaining space, takes the section's spacing, padding, border and
' background, and creates columns according to the section type. As content is placed, each
' column's own position and height advance. Finish then sets the section height from the tallest
' column plus padding and border. Draw paints the background and border over that height and then
' each column, so Finish must run before Draw, otherwise Height is still zero.
Imports ZallaLor.MathResourceStudio7.Properties.Common
Imports ZallaLor.MathResourceStudio7.MyCollections

Public Class PageSectionSegment

    'New Code for spanning columns.
    Public Property Index As Integer
    Public Property SectionIndex As Integer
    Public Property SectionType As Enumerations.SectionTypeEnumeration
    Public Property PageNumber As Integer
    Public Property Width As Integer
    Public Property Height As Integer
    Public Property SpaceRemaining As Integer
    Public Property MaxUsableSpace As Integer
    Public Property Left As Integer
    Public Property Top As Integer
    Public Property PageInitialTop As Integer
    Public ReadOnly Property Columns As New TCollection(Of PageSectionColumn)
    Public Property CurrentColumn As PageSectionColumn

    'Section Formatting.
    Public Property ColumnSpacing As Integer = 16
    Public Property Padding As New PaddingProperties
    Public Property Border As New BorderProperties
    Public Property BackgroundColor As Color = Color.White

    'Methods.
    Public Sub New(currentPage As Page, displaySection As DisplaySection)
        Me.PageNumber = currentPage.Index
        Me.Width = currentPage.InsideWidth 'Page.Width, allotted width after padding and margins.
        Me.Left = currentPage.InsideLeft 'Page.Left, current page left after padding and margins.
        Me.Top = currentPage.CurrentTop 'Page.Top, current page top after any elements.
        Me.PageInitialTop = currentPage.InitialTop 'Page.InitialTop, initial current top.
        Me.MaxUsableSpace = currentPage.MaxUsableSpace
        Me.ColumnSpacing = displaySection.ColumnSpacing 'Section.ColumnSpacing.
        Me.BackgroundColor = displaySection.BackgroundColor 'Section.BackgroundColor.
        Me.Border = displaySection.Border 'Section.Border.
        Me.Padding = displaySection.Padding 'Section.Padding.
        Me.Border = displaySection.Border 'Section.Border.
        Me.SpaceRemaining = currentPage.SpaceRemaining 'Page.SpaceRemaining.
        Me.SectionIndex = displaySection.Index 'Section.Index.
        Me.SectionType = displaySection.SectionType 'Section.SectionType.

        Select Case Me.SectionType
            Case Enumerations.SectionTypeEnumeration.OneColumn
                Me.OneColumnSetup(displaySection)
            Case Enumerations.SectionTypeEnumeration.AnswerBlock
                Me.OneColumnSetup(displaySection)
            Case Enumerations.SectionTypeEnumeration.TwoColumn
                Me.TwoColumnSetup(displaySection)
            Case Enumerations.SectionTypeEnumeration.AutoColumn
                Me.AutoColumnSetup(displaySection)
        End Select
    End Sub

    ''' <summary>
    ''' Insets the column by padding and one border width on each side. For example, with Left 50,
    ''' Padding.Left 8 and LineWidth 2, the column Left is 60. With 700 remaining, padding 8 top and
    ''' 8 bottom and LineWidth 2, the column's SpaceRemaining is 700-16-4 = 680. AbsoluteTop stays
    ''' at the section's outer top, while CurrentTop starts inside the padding.
    ''' displaySection.Columns must hold at least one entry.
    ''' </summary>
    Private Sub OneColumnSetup(displaySection As DisplaySection)
        Dim firstWidth As Integer = displaySection.Columns(0).Width
        Dim column As New PageSectionColumn

        column.Index = 0
        column.PageNumber = Me.PageNumber
        column.Width = firstWidth
        column.Left = Me.Left + Me.Padding.Left + Me.Border.LineWidth
        column.Top = Me.Top + Me.Padding.Top + Me.Border.LineWidth
        column.AbsoluteTop = Me.Top
        column.IncrementedAbsoluteTop = Me.Top
        column.CurrentTop = Me.Top + Me.Padding.Top + Me.Border.LineWidth
        column.PageInitialTop = Me.PageInitialTop
        column.SpaceRemaining = Me.SpaceRemaining - Me.Padding.Top - Me.Padding.Bottom - (Me.Border.LineWidth * 2)
        column.MaxHeight = Me.SpaceRemaining - Me.Padding.Top - Me.Padding.Bottom - (Me.Border.LineWidth * 2)
        column.MaxUsableSpace = Me.MaxUsableSpace - Me.Padding.Top - Me.Padding.Bottom - (Me.Border.LineWidth * 2)
        Me.Columns.Add(column)
    End Sub

    ''' <summary>
    ''' Both columns get the same vertical budget because they sit side by side. The second column
    ''' starts after the first column's width and the column spacing. For example, with a first Left
    ''' of 60, width 200 and spacing 16, it starts at 276. displaySection.Columns must hold at least
    ''' two entries.
    ''' </summary>
    Private Sub TwoColumnSetup(displaySection As DisplaySection)
        Dim firstWidth As Integer = displaySection.Columns(0).Width
        Dim secondWidth As Integer = displaySection.Columns(1).Width
        Dim column As New PageSectionColumn

        column.Index = 0
        column.PageNumber = Me.PageNumber
        column.Width = firstWidth
        column.Left = Me.Left + Me.Padding.Left + Me.Border.LineWidth
        column.Top = Me.Top + Me.Padding.Top + Me.Border.LineWidth
        column.AbsoluteTop = Me.Top
        column.IncrementedAbsoluteTop = Me.Top
        column.CurrentTop = Me.Top + Me.Padding.Top + Me.Border.LineWidth
        column.PageInitialTop = Me.PageInitialTop
        column.SpaceRemaining = Me.SpaceRemaining - Me.Padding.Top - Me.Padding.Bottom - (Me.Border.LineWidth * 2)
        column.MaxHeight = Me.SpaceRemaining - Me.Padding.Top - Me.Padding.Bottom - (Me.Border.LineWidth * 2)
        column.MaxUsableSpace = Me.MaxUsableSpace - Me.Padding.Top - Me.Padding.Bottom - (Me.Border.LineWidth * 2)
        Me.Columns.Add(column)

        column = New PageSectionColumn
        column.Index = 1
        column.PageNumber = Me.PageNumber
        column.Width = secondWidth
        column.Left = Me.Left + Me.Padding.Left + Me.Border.LineWidth + firstWidth + Me.ColumnSpacing
        column.Top = Me.Top + Me.Padding.Top + Me.Border.LineWidth
        column.AbsoluteTop = Me.Top
        column.IncrementedAbsoluteTop = Me.Top
        column.CurrentTop = Me.Top + Me.Padding.Top + Me.Border.LineWidth
        column.PageInitialTop = Me.PageInitialTop
        column.SpaceRemaining = Me.SpaceRemaining - Me.Padding.Top - Me.Padding.Bottom - (Me.Border.LineWidth * 2)
        column.MaxHeight = Me.SpaceRemaining - Me.Padding.Top - Me.Padding.Bottom - (Me.Border.LineWidth * 2)
        column.MaxUsableSpace = Me.MaxUsableSpace - Me.Padding.Top - Me.Padding.Bottom - (Me.Border.LineWidth * 2)
        Me.Columns.Add(column)
    End Sub

    ''' <summary>
    ''' Only the first display column is read, and both columns take its width. Each column also
    ''' starts its SoftSpaceRemaining at the full inner budget, alongside SpaceRemaining.
    ''' </summary>
    Private Sub AutoColumnSetup(displaySection As DisplaySection)
        Dim firstWidth As Integer = displaySection.Columns(0).Width
        Dim column As PageSectionColumn

        column = New PageSectionColumn
        column.Index = 0
        column.PageNumber = Me.PageNumber
        column.Width = firstWidth
        column.Left = Me.Left + Me.Padding.Left + Me.Border.LineWidth
        column.Top = Me.Top + Me.Padding.Top + Me.Border.LineWidth
        column.CurrentTop = Me.Top + Me.Padding.Top + Me.Border.LineWidth
        column.AbsoluteTop = Me.Top
        column.IncrementedAbsoluteTop = Me.Top
        column.PageInitialTop = Me.PageInitialTop
        column.SpaceRemaining = Me.SpaceRemaining - Me.Padding.Top - Me.Padding.Bottom - (Me.Border.LineWidth * 2)
        column.SoftSpaceRemaining = Me.SpaceRemaining - Me.Padding.Top - Me.Padding.Bottom - (Me.Border.LineWidth * 2)
        column.MaxHeight = Me.SpaceRemaining - Me.Padding.Top - Me.Padding.Bottom - (Me.Border.LineWidth * 2)
        column.MaxUsableSpace = Me.MaxUsableSpace - Me.Padding.Top - Me.Padding.Bottom - (Me.Border.LineWidth * 2)
        Me.Columns.Add(column)

        column = New PageSectionColumn
        column.Index = 1
        column.PageNumber = Me.PageNumber
        column.Width = firstWidth
        ' Placed like the second two-column column, one width plus the spacing to the right of the
        ' first.
        column.Left = Me.Left + Me.Padding.Left + Me.Border.LineWidth + firstWidth + Me.ColumnSpacing
        column.Top = Me.Top + Me.Padding.Top + Me.Border.LineWidth
        column.CurrentTop = Me.Top + Me.Padding.Top + Me.Border.LineWidth
        column.AbsoluteTop = Me.Top
        column.IncrementedAbsoluteTop = Me.Top
        column.PageInitialTop = Me.PageInitialTop
        column.SpaceRemaining = Me.SpaceRemaining - Me.Padding.Top - Me.Padding.Bottom - (Me.Border.LineWidth * 2)
        column.SoftSpaceRemaining = Me.SpaceRemaining - Me.Padding.Top - Me.Padding.Bottom - (Me.Border.LineWidth * 2)
        column.MaxHeight = Me.SpaceRemaining - Me.Padding.Top - Me.Padding.Bottom - (Me.Border.LineWidth * 2)
        column.MaxUsableSpace = Me.MaxUsableSpace - Me.Padding.Top - Me.Padding.Bottom - (Me.Border.LineWidth * 2)
        Me.Columns.Add(column)
    End Sub

    ''' <summary>
    ''' Uses the same type-to-layout mapping as the constructor, so the columns Finish reads are the
    ''' ones created there.
    ''' </summary>
    Public Sub Finish()
        Select Case Me.SectionType
            Case Enumerations.SectionTypeEnumeration.OneColumn
                Me.FinishOneColumn()
            Case Enumerations.SectionTypeEnumeration.AnswerBlock
                Me.FinishOneColumn()
            Case Enumerations.SectionTypeEnumeration.TwoColumn
                Me.FinishTwoColumn()
            Case Enumerations.SectionTypeEnumeration.AutoColumn
                Me.FinishAutoColumn()
        End Select
    End Sub

    ''' <summary>
    ''' For example, a column height of 300 with padding 8 and 8 and LineWidth 2 gives a section
    ''' height of 320.
    ''' </summary>
    Private Sub FinishOneColumn()
        Me.Height = Me.Columns(0).Height
        Me.Height += Me.Padding.Top + Me.Padding.Bottom + (Me.Border.LineWidth * 2)
    End Sub

    ''' <summary>
    ''' Both columns are set to the taller height so they end level. For example, 300 and 340 both
    ''' become 340, and the section becomes 360 with 20 added for padding and border. On a tie the
    ''' Else branch gives the same result.
    ''' </summary>
    Public Sub FinishTwoColumn()
        If Me.Columns(0).Height > Me.Columns(1).Height Then
            Me.Height = Me.Columns(0).Height
            Me.Columns(1).Height = Me.Columns(0).Height
        Else
            Me.Height = Me.Columns(1).Height
            Me.Columns(0).Height = Me.Columns(1).Height
        End If

        Me.Height += Me.Padding.Top + Me.Padding.Bottom + (Me.Border.LineWidth * 2)
    End Sub

    ''' <summary>
    ''' Equalizes the two automatic columns exactly as FinishTwoColumn does, then adds padding and
    ''' the two border widths.
    ''' </summary>
    Private Sub FinishAutoColumn()
        If Me.Columns(0).Height > Me.Columns(1).Height Then
            Me.Height = Me.Columns(0).Height
            Me.Columns(1).Height = Me.Columns(0).Height
        Else
            Me.Height = Me.Columns(1).Height
            Me.Columns(0).Height = Me.Columns(1).Height
        End If

        Me.Height += Me.Padding.Top + Me.Padding.Bottom + (Me.Border.LineWidth * 2)
    End Sub

    ''' <summary>
    ''' The rectangle spans the outer Left and Top with the height set by Finish. The background is
    ''' drawn first and the columns last, so placed content paints over the fill and border.
    ''' </summary>
    Public Sub Draw(myGraphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        ' The null check runs before any drawing, so nothing is partly painted.
        If myGraphics Is Nothing Then Throw New ArgumentNullException("graphics")

        Dim y As Integer = Me.Top
        Dim x1 As Integer = Me.Left
        Dim x2 As Integer = Me.Left + Me.Width
        Dim sectionWidth As Integer = Me.Width
        Dim sectionHeight As Integer = Me.Height
        Dim y2 As Integer = Me.Top + Me.Height
        Dim borderLeft As Boolean = Me.Border.Left
        Dim borderRight As Boolean = Me.Border.Right
        Dim borderTop As Boolean = Me.Border.Top
        Dim borderBottom As Boolean = Me.Border.Bottom
        Dim lineWidth As Integer = Me.Border.LineWidth
        Dim borderColor As Color = Me.Border.MyColor

        'Draw the section background and border.
        If Not Me.Border.Rounded Then
            Utilities.DrawBackgroundRectangular(myGraphics, Me.BackgroundColor, x1, y, sectionWidth, sectionHeight, zoom, offsetLeft, offsetTop)
            Utilities.DrawBorderRectangular(myGraphics, x1, x2, y, y2, zoom, offsetLeft, offsetTop, borderLeft, borderRight, borderTop, borderBottom, lineWidth, borderColor)
        Else
            Utilities.DrawBackgroundRounded(myGraphics, Me.BackgroundColor, x1, y, sectionWidth, sectionHeight, lineWidth, zoom, offsetLeft, offsetTop)
            Utilities.DrawBorderRounded(myGraphics, x1, x2, y, y2, sectionHeight, zoom, offsetLeft, offsetTop, borderLeft, borderRight, borderTop, borderBottom, lineWidth, borderColor)
        End If

        'Draw all of the columns.
        For Each column In Me.Columns
            column.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Next

    End Sub

End Class
