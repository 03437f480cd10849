Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyMath
Imports VisualHint.SmartPropertyGrid

''' <summary>Table drill: each inner cell is the sum of its row and column numbers.</summary>
Public Class TableDrillAddition
    Inherits TableDrill

    ''' <summary>
    ''' Addend1 supplies the range and order for the row numbers through GetRowSettings, and
    ''' Browsable(True) keeps it visible in property grids.
    ''' </summary>
    <System.ComponentModel.Browsable(True)>
    Public Property Addend1 As New TableDrillAdditionAddend1

    <System.ComponentModel.Browsable(True)>
    Public Property Addend2 As New TableDrillAdditionAddend2

    ''' <summary>
    ''' Name is assigned before Title.Text copies it, so the title starts as "Table Drill Addition".
    ''' </summary>
    Public Sub New()
        ElementName = "TableDrillAddition"
        Name = "Table Drill Addition"
        Instructions.Text = "Add."
        Title.Text = Name
    End Sub

    Protected Overrides ReadOnly Property Operation As OperationsEnumeration
        Get
            Return OperationsEnumeration.Addition
        End Get
    End Property

    ''' <summary>
    ''' Fills the ByRef outputs with the first addend's low bound, high bound and order, as the row
    ''' settings.
    ''' </summary>
    Protected Overrides Sub GetRowSettings(ByRef rangeLow As Integer, ByRef rangeHigh As Integer, ByRef order As OrderEnumeration)
        rangeLow = Addend1.RangeLow
        rangeHigh = Addend1.RangeHigh
        order = Addend1.Order
    End Sub

    ''' <summary>
    ''' Works like GetRowSettings, but takes the column settings from Addend2.
    ''' </summary>
    Protected Overrides Sub GetColumnSettings(ByRef rangeLow As Integer, ByRef rangeHigh As Integer, ByRef order As OrderEnumeration)
        rangeLow = Addend2.RangeLow
        rangeHigh = Addend2.RangeHigh
        order = Addend2.Order
    End Sub

    ''' <summary>
    ''' Both addends add their properties under the same category, labelled "Addend 1" and "Addend
    ''' 2".
    ''' </summary>
    Protected Overrides Sub GetOperandProperties(ByVal propGrid As PropertyGrid, ByVal category As PropertyEnumerator)
        Addend1.GetProperties(propGrid, category, "Addend 1")
        Addend2.GetProperties(propGrid, category, "Addend 2")
    End Sub

    ''' <summary>
    ''' The element names "Addend1" and "Addend2" must match those in ReadOperands, or saved
    ''' settings will not load back into the right addend.
    ''' </summary>
    Protected Overrides Sub WriteOperands(ByVal writer As System.Xml.XmlWriter)
        XmlUtilities.WriteProperties(writer, Addend1, "Addend1")
        XmlUtilities.WriteProperties(writer, Addend2, "Addend2")
    End Sub

    Protected Overrides Sub ReadOperands(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        XmlUtilities.ReadProperties(iterator, Addend1, "Addend1")
        XmlUtilities.ReadProperties(iterator, Addend2, "Addend2")
    End Sub

    Protected Overrides Function CreateExercise(ByVal valuesTable As ValuesTable) As TableExercise
        Return New TableDrillAdditionExercise(valuesTable)
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies only references, so without the next two lines the copy would
        ' share its addend objects with this drill, and editing one would change both.
        Dim copy As TableDrillAddition = CType(MemberwiseClone(), TableDrillAddition)
        copy.Addend1 = CType(Addend1.Clone, TableDrillAdditionAddend1)
        copy.Addend2 = CType(Addend2.Clone, TableDrillAdditionAddend2)
        ' The copy is then handed to CloneTableDrill, and its result is returned.
        Return CloneTableDrill(copy)
    End Function
End Class
