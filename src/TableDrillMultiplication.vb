Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyMath
Imports VisualHint.SmartPropertyGrid

''' <summary>Table drill: each inner cell is the product of its row and column numbers.</summary>
Public Class TableDrillMultiplication
    Inherits TableDrill

    ''' <summary>
    ''' Factor1 holds the row settings and Factor2 the column settings; both use the addition
    ''' operand types, so the casts in Clone use those same types.
    ''' </summary>
    <System.ComponentModel.Browsable(True)>
    Public Property Factor1 As New TableDrillAdditionAddend1

    <System.ComponentModel.Browsable(True)>
    Public Property Factor2 As New TableDrillAdditionAddend2

    ''' <summary>
    ''' Instructions and title are set here as defaults; Title copies Name after Name is assigned.
    ''' </summary>
    Public Sub New()
        ElementName = "TableDrillMultiplication"
        Name = "Table Drill Multiplication"
        Instructions.Text = "Multiply."
        Title.Text = Name
    End Sub

    Protected Overrides ReadOnly Property Operation As OperationsEnumeration
        Get
            Return OperationsEnumeration.Multiplication
        End Get
    End Property

    ''' <summary>
    ''' Rows come from Factor1 and columns from Factor2; the product is the same either way, so
    ''' swapping them changes only the layout.
    ''' </summary>
    Protected Overrides Sub GetRowSettings(ByRef rangeLow As Integer, ByRef rangeHigh As Integer, ByRef order As OrderEnumeration)
        rangeLow = Factor1.RangeLow
        rangeHigh = Factor1.RangeHigh
        order = Factor1.Order
    End Sub

    Protected Overrides Sub GetColumnSettings(ByRef rangeLow As Integer, ByRef rangeHigh As Integer, ByRef order As OrderEnumeration)
        rangeLow = Factor2.RangeLow
        rangeHigh = Factor2.RangeHigh
        order = Factor2.Order
    End Sub

    ''' <summary>
    ''' Grid labels carry a space, while WriteOperands and ReadOperands use Factor1 and Factor2
    ''' without one; those two sets of XML names must stay identical to each other.
    ''' </summary>
    Protected Overrides Sub GetOperandProperties(ByVal propGrid As PropertyGrid, ByVal category As PropertyEnumerator)
        Factor1.GetProperties(propGrid, category, "Factor 1")
        Factor2.GetProperties(propGrid, category, "Factor 2")
    End Sub

    Protected Overrides Sub WriteOperands(ByVal writer As System.Xml.XmlWriter)
        XmlUtilities.WriteProperties(writer, Factor1, "Factor1")
        XmlUtilities.WriteProperties(writer, Factor2, "Factor2")
    End Sub

    Protected Overrides Sub ReadOperands(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        XmlUtilities.ReadProperties(iterator, Factor1, "Factor1")
        XmlUtilities.ReadProperties(iterator, Factor2, "Factor2")
    End Sub

    ''' <summary>
    ''' Returns a TableDrillMultiplicationExercise that holds the given values table.
    ''' </summary>
    Protected Overrides Function CreateExercise(ByVal valuesTable As ValuesTable) As TableExercise
        Return New TableDrillMultiplicationExercise(valuesTable)
    End Function

    ''' <summary>
    ''' Both factors are cloned because MemberwiseClone leaves them shared with the original; the
    ''' copy is then passed through CloneTableDrill, whose result is returned.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim copy As TableDrillMultiplication = CType(MemberwiseClone(), TableDrillMultiplication)
        copy.Factor1 = CType(Factor1.Clone, TableDrillAdditionAddend1)
        copy.Factor2 = CType(Factor2.Clone, TableDrillAdditionAddend2)
        Return CloneTableDrill(copy)
    End Function
End Class
