Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyMath
Imports VisualHint.SmartPropertyGrid

''' <summary>Table drill: each inner cell is its column number (the minuend) minus its row number (the subtrahend).</summary>
Public Class TableDrillSubtraction
    Inherits TableDrill

    <System.ComponentModel.Browsable(True)>
    Public Property Subtrahend As New TableDrillSubtractionSubtrahend

    <System.ComponentModel.Browsable(True)>
    Public Property Minuend As New TableDrillSubtractionMinuend

    Public Sub New()
        ElementName = "TableDrillSubtraction"
        Name = "Table Drill Subtraction"
        Instructions.Text = "Subtract."
        Title.Text = Name
    End Sub

    Protected Overrides ReadOnly Property Operation As OperationsEnumeration
        Get
            Return OperationsEnumeration.Subtraction
        End Get
    End Property

    ''' <summary>
    ''' Rows take their range and order from Subtrahend, so a subtrahend range of 1 to 5 yields row
    ''' values 1 through 5.
    ''' </summary>
    Protected Overrides Sub GetRowSettings(ByRef rangeLow As Integer, ByRef rangeHigh As Integer, ByRef order As OrderEnumeration)
        rangeLow = Subtrahend.RangeLow
        rangeHigh = Subtrahend.RangeHigh
        order = Subtrahend.Order
    End Sub

    ''' <summary>
    ''' Columns take their range and order from Minuend, the other operand of each cell's
    ''' subtraction.
    ''' </summary>
    Protected Overrides Sub GetColumnSettings(ByRef rangeLow As Integer, ByRef rangeHigh As Integer, ByRef order As OrderEnumeration)
        rangeLow = Minuend.RangeLow
        rangeHigh = Minuend.RangeHigh
        order = Minuend.Order
    End Sub

    ''' <summary>
    ''' Minuend is added to the grid before Subtrahend under the same category, with its own label.
    ''' </summary>
    Protected Overrides Sub GetOperandProperties(ByVal propGrid As PropertyGrid, ByVal category As PropertyEnumerator)
        Minuend.GetProperties(propGrid, category, "Minuend")
        Subtrahend.GetProperties(propGrid, category, "Subtrahend")
    End Sub

    ''' <summary>
    ''' The labels "Minuend" and "Subtrahend" written here must match those passed in ReadOperands
    ''' so that saved values load back into the same operand.
    ''' </summary>
    Protected Overrides Sub WriteOperands(ByVal writer As System.Xml.XmlWriter)
        XmlUtilities.WriteProperties(writer, Minuend, "Minuend")
        XmlUtilities.WriteProperties(writer, Subtrahend, "Subtrahend")
    End Sub

    Protected Overrides Sub ReadOperands(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        XmlUtilities.ReadProperties(iterator, Minuend, "Minuend")
        XmlUtilities.ReadProperties(iterator, Subtrahend, "Subtrahend")
    End Sub

    ''' <summary>
    ''' The filled values table is handed to the subtraction-specific exercise type.
    ''' </summary>
    Protected Overrides Function CreateExercise(ByVal valuesTable As ValuesTable) As TableExercise
        Return New TableDrillSubtractionExercise(valuesTable)
    End Function

    ''' <summary>
    ''' MemberwiseClone is shallow, so the copy would otherwise share the two operand objects with
    ''' this drill; each is replaced with its own clone before CloneTableDrill completes the copy.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim copy As TableDrillSubtraction = CType(MemberwiseClone(), TableDrillSubtraction)
        copy.Subtrahend = CType(Subtrahend.Clone, TableDrillSubtractionSubtrahend)
        copy.Minuend = CType(Minuend.Clone, TableDrillSubtractionMinuend)
        Return CloneTableDrill(copy)
    End Function
End Class
