Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath

Namespace Puzzles

    ''' <summary>One cell of an addition or multiplication box; Hidden cells are the answers.</summary>
    Public Class BoxValuesCell
        Implements ICloneable
        Public Property Row As Integer
        Public Property Column As Integer
        Public Property Value As Decimal
        Public Property Hidden As Boolean

        ''' <summary>
        ''' All four fields are value types, so MemberwiseClone yields a fully independent cell.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Return MemberwiseClone()
        End Function
    End Class

    ''' <summary>
    ''' The values of a box of n = boxSize + 2 rows and columns: row 0 holds the column numbers,
    ''' column 0 the row numbers, and each inner cell combines its row and column number. Cells
    ''' are stored row by row, (n + 1) x (n + 1), with the operation sign in cell 0.
    ''' </summary>
    Public MustInherit Class BoxValuesTable
        Implements ICloneable, IDisposable

        ''' <summary>
        ''' Cells are kept in row-major order, and Cell relies on that order to find a cell by row
        ''' and column.
        ''' </summary>
        Private _cells As New TCollection(Of BoxValuesCell)
        Private _size As Integer

        Public ReadOnly Property Cells() As TCollection(Of BoxValuesCell)
            Get
                Return _cells
            End Get
        End Property

        ''' <summary>Rows (and columns) of the table including the header row.</summary>
        Public ReadOnly Property Size() As Integer
            Get
                Return _size
            End Get
        End Property

        ''' <summary>
        ''' The sign that BoxTable shows in the corner cell.
        ''' </summary>
        Public MustOverride ReadOnly Property Symbol() As String
        ''' <summary>
        ''' Gives an inner cell's value from its row header and column header; CalculateAnswers
        ''' applies it to every inner cell.
        ''' </summary>
        Protected MustOverride Function Combine(ByVal rowValue As Decimal, ByVal columnValue As Decimal) As Decimal

        ''' <summary>
        ''' Size becomes boxSize + 3; for example, boxSize 2 gives 5 rows by 5 columns, or 25 cells
        ''' with the header row and column included. Rebuilding replaces every cell with a fresh
        ''' one, so ApplyValues and CalculateAnswers must run again afterwards.
        ''' </summary>
        Public Sub Build(ByVal boxSize As Integer)
            _size = boxSize + 3
            _cells.Clear()
            For r As Integer = 0 To _size - 1
                For c As Integer = 0 To _size - 1
                    _cells.Add(New BoxValuesCell With {.Row = r, .Column = c})
                Next
            Next
        End Sub

        ''' <summary>
        ''' The index is row * Size + column, which matches Build's order: with Size 5, Cell(2, 3)
        ''' is cells(13). Build must have run first.
        ''' </summary>
        Public Function Cell(ByVal row As Integer, ByVal column As Integer) As BoxValuesCell
            Return _cells(row * _size + column)
        End Function

        ''' <summary>
        ''' Draws the row and column numbers from low..high (with a decimal place count taken from
        ''' decimals, e.g. "0|1") and hides (hidden + 1) x 10 % of the inner cells.
        ''' </summary>
        Public Sub ApplyValues(ByVal low As Integer, ByVal high As Integer, ByVal hidden As Integer, ByVal random As Random,
                               ByVal distribution As DistributionEnumeration, ByVal decimals As String)
            Dim ranges As TCollection(Of DigitRange) = Utilities.SetRanges(low, high)
            ' Two decimal place counts are drawn per header position, and an empty decimals string
            ' counts as 0. With Size 5, eight counts are drawn, and position i uses places(2i - 2)
            ' for the row-0 header and places(2i - 1) for the column-0 header.
            Dim places As Integer() = Utilities.GetDecimalPlaces(If(String.IsNullOrEmpty(decimals), "0", decimals), 2 * (_size - 1))
            For i As Integer = 1 To _size - 1
                Cell(0, i).Value = GetValue(low, high, distribution, ranges, places(2 * i - 2))
                Cell(i, 0).Value = GetValue(low, high, distribution, ranges, places(2 * i - 1))
            Next
            ' Every Hidden flag is reset first, so a repeat call starts with no hidden cells.
            ' Header cells never enter inner, so they are never hidden.
            Dim inner As New List(Of BoxValuesCell)
            For Each item As BoxValuesCell In _cells
                item.Hidden = False
                If item.Row > 0 AndAlso item.Column > 0 Then inner.Add(item)
            Next
            ' Example: Size 5 gives 16 inner cells. With hidden 4, Math.Round(16 * 5 / 10) gives 8
            ' hidden cells; with hidden 1, Math.Round(3.2) gives 3.
            Dim count As Integer = CInt(Math.Round(inner.Count * (hidden + 1) / 10.0))
            ' At least one cell is hidden even when the count rounds to 0. Each picked cell is
            ' removed from inner, so no cell is chosen twice.
            For i As Integer = 1 To Math.Max(1, count)
                Dim index As Integer = random.Next(inner.Count)
                inner(index).Hidden = True
                inner.RemoveAt(index)
            Next
        End Sub

        ''' <summary>
        ''' Draws a whole number from the distribution, then adds a fraction with places digits; for
        ''' example, places 2 might give 7 + 37/100 = 7.37. The fraction is skipped when the whole
        ''' number already equals high.
        ''' </summary>
        Private Shared Function GetValue(ByVal low As Integer, ByVal high As Integer, ByVal distribution As DistributionEnumeration,
                                         ByVal ranges As TCollection(Of DigitRange), ByVal places As Integer) As Decimal
            Dim value As Decimal = Utilities.GetDistributedRandomInteger(low, high, distribution, ranges)
            If places > 0 AndAlso value < high Then
                ' Turns the place count into a divisor: 0 gives 1 and 2 gives 100.
                Dim scale As Integer = CInt(10 ^ places)
                value += CDec(Utilities.GetRandomInteger(1, scale)) / scale
            End If
            Return value
        End Function

        ''' <summary>
        ''' Fills every inner cell from its headers; for example, in an addition box, row header 3
        ''' and column header 4.5 give 7.5. ApplyValues must have set the headers first, and header
        ''' cells are left alone.
        ''' </summary>
        Public Sub CalculateAnswers()
            For r As Integer = 1 To _size - 1
                For c As Integer = 1 To _size - 1
                    Cell(r, c).Value = Combine(Cell(r, 0).Value, Cell(0, c).Value)
                Next
            Next
        End Sub

        ''' <summary>
        ''' Writes one cell element per cell, in the same row-major order that ReadXml relies on.
        ''' Values use the invariant culture, so a file reads the same under any locale.
        ''' </summary>
        Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
            If writer IsNot Nothing Then
                writer.WriteStartElement("values")
                For Each item As BoxValuesCell In _cells
                    writer.WriteStartElement("cell")
                    writer.WriteAttributeString("value", item.Value.ToString(CultureInfo.InvariantCulture))
                    writer.WriteAttributeString("hidden", item.Hidden.ToString(CultureInfo.InvariantCulture))
                    writer.WriteEndElement()
                Next
                writer.WriteEndElement()
            End If
            Return writer
        End Function

        ''' <summary>Reads the cells of the values element the iterator stands on (the table is built first).</summary>
        Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
            ' Cells are matched by position only, so the table must already be built at the saved
            ' size. Saved cells beyond Cells.Count are ignored, and cells with no saved entry keep
            ' their current values.
            If iterator Is Nothing Then Return
            Dim child As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
            Dim index As Integer = 0
            While child.MoveNext() AndAlso index < _cells.Count
                ' Parsing with the invariant culture matches how WriteXml wrote the value.
                _cells(index).Value = Decimal.Parse(child.Current.GetAttribute("value", String.Empty), CultureInfo.InvariantCulture)
                ' Boolean.Parse accepts the True and False text that Boolean.ToString writes.
                _cells(index).Hidden = Boolean.Parse(child.Current.GetAttribute("hidden", String.Empty))
                index += 1
            End While
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            ' MemberwiseClone would leave both tables sharing one cell collection, so the copy is
            ' given the collection returned by TCollection.Clone.
            Dim table As BoxValuesTable = CType(MemberwiseClone(), BoxValuesTable)
            table._cells = CType(_cells.Clone, TCollection(Of BoxValuesCell))
            Return table
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            _cells.Clear()
        End Sub
    End Class

    Public Class AdditionBoxValuesTable
        Inherits BoxValuesTable

        Public Overrides ReadOnly Property Symbol() As String
            Get
                Return My.Resources.SymbolAddition
            End Get
        End Property

        Protected Overrides Function Combine(ByVal rowValue As Decimal, ByVal columnValue As Decimal) As Decimal
            Return rowValue + columnValue
        End Function
    End Class

    Public Class MultiplicationBoxValuesTable
        Inherits BoxValuesTable

        Public Overrides ReadOnly Property Symbol() As String
            Get
                Return My.Resources.SymbolMultiplication
            End Get
        End Property

        Protected Overrides Function Combine(ByVal rowValue As Decimal, ByVal columnValue As Decimal) As Decimal
            Return rowValue * columnValue
        End Function
    End Class

    ''' <summary>The drawn box: the sign in the corner, numbers shown, hidden cells as answers.</summary>
    Public Class BoxTable
        Inherits CellGrid

        ''' <summary>
        ''' Lays out a Size x Size grid from a built values table. The corner holds the operation
        ''' sign and is shaded, header cells are bold, and each cell's Hidden flag is passed on to
        ''' SetCell.
        ''' </summary>
        Public Overloads Sub Build(ByVal values As BoxValuesTable)
            Build(values.Size, values.Size)
            SetCell(0, 0, values.Symbol, False)
            Cell(0, 0).Shaded = True
            For Each item As BoxValuesCell In values.Cells
                ' The stored Value of cell 0 is never shown, because the sign set above takes its
                ' place.
                If item.Row = 0 AndAlso item.Column = 0 Then Continue For
                ' Numbers are formatted in the current culture for display, unlike the invariant
                ' form used in the file.
                SetCell(item.Row, item.Column, Utilities.NumberToCurrentCultureFormat(item.Value), item.Hidden)
                If item.Row = 0 OrElse item.Column = 0 Then Cell(item.Row, item.Column).Bold = True
            Next
        End Sub
    End Class

    Public Class AdditionBoxTable
        Inherits BoxTable
    End Class

    Public Class MultiplicationBoxTable
        Inherits BoxTable
    End Class

End Namespace
