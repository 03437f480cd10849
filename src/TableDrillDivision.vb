Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyMath
Imports VisualHint.SmartPropertyGrid

''' <summary>Table drill: each inner cell is its column number (the dividend) divided by its row number (the divisor), with any remainder.</summary>
Public Class TableDrillDivision
    Inherits TableDrill

    ''' <summary>
    ''' Divisor supplies the row settings and Dividend the column settings, so a cell in row r and
    ''' column c holds c divided by r.
    ''' </summary>
    <System.ComponentModel.Browsable(True)>
    Public Property Divisor As New TableDrillDivisionDivisor

    <System.ComponentModel.Browsable(True)>
    Public Property Dividend As New TableDrillDivisionDividend

    ''' <summary>
    ''' Title takes Name only after Name is assigned, so both show the same text.
    ''' </summary>
    Public Sub New()
        ElementName = "TableDrillDivision"
        Name = "Table Drill Division"
        Instructions.Text = "Divide."
        Title.Text = Name
    End Sub

    Protected Overrides ReadOnly Property Operation As OperationsEnumeration
        Get
            Return OperationsEnumeration.Division
        End Get
    End Property

    ''' <summary>
    ''' Rows read the divisor's bounds and order; swapping this with GetColumnSettings would divide
    ''' rows by columns instead.
    ''' </summary>
    Protected Overrides Sub GetRowSettings(ByRef rangeLow As Integer, ByRef rangeHigh As Integer, ByRef order As OrderEnumeration)
        rangeLow = Divisor.RangeLow
        rangeHigh = Divisor.RangeHigh
        order = Divisor.Order
    End Sub

    Protected Overrides Sub GetColumnSettings(ByRef rangeLow As Integer, ByRef rangeHigh As Integer, ByRef order As OrderEnumeration)
        rangeLow = Dividend.RangeLow
        rangeHigh = Dividend.RangeHigh
        order = Dividend.Order
    End Sub

    ''' <summary>
    ''' Dividend is appended first, so its subcategory appears above the divisor's in the grid.
    ''' </summary>
    Protected Overrides Sub GetOperandProperties(ByVal propGrid As PropertyGrid, ByVal category As PropertyEnumerator)
        Dividend.GetProperties(propGrid, category, "Dividend")
        Divisor.GetProperties(propGrid, category, "Divisor")
    End Sub

    ''' <summary>
    ''' The element names written here must match the ones ReadOperands looks up, or the saved
    ''' operand settings are not read back.
    ''' </summary>
    Protected Overrides Sub WriteOperands(ByVal writer As System.Xml.XmlWriter)
        XmlUtilities.WriteProperties(writer, Dividend, "Dividend")
        XmlUtilities.WriteProperties(writer, Divisor, "Divisor")
    End Sub

    Protected Overrides Sub ReadOperands(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        XmlUtilities.ReadProperties(iterator, Dividend, "Dividend")
        XmlUtilities.ReadProperties(iterator, Divisor, "Divisor")
    End Sub

    ''' <summary>
    ''' Each exercise gets its own TableDrillDivisionExercise around the given values table.
    ''' </summary>
    Protected Overrides Function CreateExercise(ByVal valuesTable As ValuesTable) As TableExercise
        Return New TableDrillDivisionExercise(valuesTable)
    End Function

    ''' <summary>
    ''' MemberwiseClone copies only references, so both operand objects are cloned here; otherwise
    ''' editing the copy's settings would change the original's. The copy is then passed through
    ''' CloneTableDrill, whose result is returned.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim copy As TableDrillDivision = CType(MemberwiseClone(), TableDrillDivision)
        copy.Divisor = CType(Divisor.Clone, TableDrillDivisionDivisor)
        copy.Dividend = CType(Dividend.Clone, TableDrillDivisionDividend)
        Return CloneTableDrill(copy)
    End Function
End Class
