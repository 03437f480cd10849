Imports System.Drawing

''' <summary>
''' One block of the document laid out as one, two or automatic columns. It owns its columns and
''' disposes them along with itself.
''' </summary>
Public Class DisplaySection
    Implements System.IDisposable

    Public Property SectionType As Enumerations.SectionTypeEnumeration

    Public Property Index As Integer

    Private _backgroundColor As Color = Color.White
    Public Property BackgroundColor As Color
        Get
            Return _backgroundColor
        End Get
        Set(ByVal value As Color)
            _backgroundColor = value
        End Set
    End Property

    Public Property Padding As New Properties.Common.PaddingProperties

    Public Property Border As New Properties.Common.BorderProperties

    Public ReadOnly Property Columns As New MyCollections.TCollection(Of DisplayColumn)

    Public Property ColumnSpacing As Integer = 16 'default

    Public Property BeginOnNewPage As Boolean

    Public Sub New(ByVal sectionType As Enumerations.SectionTypeEnumeration, ByVal pageWidth As Integer, ByVal padding As Properties.Common.PaddingProperties, ByVal border As Properties.Common.BorderProperties, ByVal columnSpacing As Integer, ByVal columnWidth As Integer, ByVal index As Integer, ByVal backgroundColor As Color, ByVal beginOnNewPage As Boolean)
        Me.SectionType = sectionType
        Me.Index = index
        ' Padding and Border have to be assigned before the layout below, because every layout
        ' method reads them to size the columns.
        Me.Padding = padding
        Me.Border = border
        Me.ColumnSpacing = columnSpacing
        Me.BackgroundColor = backgroundColor
        Me.BeginOnNewPage = beginOnNewPage

        ' AnswerBlock uses the one-column layout. Any type not listed here leaves Columns empty.
        Select Case sectionType

            Case Enumerations.SectionTypeEnumeration.OneColumn
                OneColumn(pageWidth, index)

            Case Enumerations.SectionTypeEnumeration.AnswerBlock
                OneColumn(pageWidth, index)

            Case Enumerations.SectionTypeEnumeration.TwoColumn
                TwoColumn(pageWidth, index, columnSpacing, columnWidth)

            Case Enumerations.SectionTypeEnumeration.AutoColumn
                AutoColumn(pageWidth, index, columnSpacing)

        End Select
    End Sub

    ''' <summary>
    ''' No column spacing is taken off here. The border width counts twice, once for each side. For
    ''' example, 800 - 20 - 20 - (2 * 2) = 756.
    ''' </summary>
    Private Sub OneColumn(ByVal pageWidth As Integer, ByVal index As Integer)
        Dim Col As New DisplayColumn
        Me.Columns.Add(Col)

        Me.Columns(0).Width = pageWidth - Me.Padding.Left - Me.Padding.Right - (Me.Border.LineWidth * 2)
        ' x and y are given later when rendering is performed. The object that sets the line will already have an x and y at top of page when One Column is processed.
        Me.Columns(0).SectionIndex = index
        Me.Columns(0).BackgroundColor = Me.BackgroundColor
    End Sub

    Private Sub TwoColumn(ByVal pageWidth As Integer, ByVal index As Integer, ByVal columnSpacing As Integer, ByVal columnWidth As Integer)
        For x As Integer = 0 To 1
            Dim Col As New DisplayColumn
            Me.Columns.Add(Col)
        Next

        Dim Width As Integer = pageWidth - columnSpacing - Me.Padding.Left - Me.Padding.Right - (Me.Border.LineWidth * 2)
        ' columnWidth is the first column's share in percent. For example, with 800 - 16 - 20 - 20
        ' - 4 = 740 and columnWidth 40, CInt(296.0) gives 296.
        Dim ColumnOneWidth As Integer = CInt(Width * (columnWidth * 0.01))
        ' The second column takes the remainder, 740 - 296 = 444, so the two widths always add up
        ' to Width whatever the rounding.
        Dim ColumnTwoWidth As Integer = Width - ColumnOneWidth

        Me.Columns(0).Width = ColumnOneWidth
        ' x and y are given later when rendering is performed. The object that sets the line will already have an x and y at top of page when Two Column is processed.
        Me.Columns(0).SectionIndex = index
        Me.Columns(0).BackgroundColor = Me.BackgroundColor

        Me.Columns(1).Width = ColumnTwoWidth
        Me.Columns(1).SectionIndex = index
        Me.Columns(1).BackgroundColor = Me.BackgroundColor
    End Sub

    Private Sub AutoColumn(ByVal pageWidth As Integer, ByVal index As Integer, ByVal columnSpacing As Integer)
        Dim Col As New DisplayColumn
        Me.Columns.Add(Col)

        ' One spacing is taken off as if there were two columns, and the single column starts at
        ' half the space. For example, 740 gives 370. CInt rounds halves to even.
        Dim AdjustedWidth As Integer = pageWidth - columnSpacing - Me.Padding.Left - Me.Padding.Right - (Me.Border.LineWidth * 2)
        Me.Columns(0).Width = CInt(AdjustedWidth * 0.5)         'actual pagewidth will be adjusted when renderer interfaces with objects and provides actual element widths
        ' x and y are given later when rendering is performed. The object that sets the line will already have an x and y when process is complete.
        Me.Columns(0).SectionIndex = index
        Me.Columns(0).BackgroundColor = Me.BackgroundColor
    End Sub

    Private disposedValue As Boolean

    ''' <summary>
    ''' disposedValue makes repeat calls do nothing, so the columns are disposed at most once.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' call .Dispose() on any managed objects on the heap
                Me._columns.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
