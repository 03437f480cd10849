' Holds the inputs and answers for one perimeter/area exercise: grid size, cell lists, perimeter,
' area, task and unit. VisibleCells and EnclosedCells are "|"-separated strings. Area is derived
' from VisibleCells by CalculateArea, while Perimeter is only ever assigned from outside. WriteXml
' wraps the XmlUtilities property output in a ValueSet element, and ReadXml reads the properties
' back. Clone copies the set for independent exercises.
Namespace Geometry
    Public Class AreaShapesValueSet
        Implements ICloneable

        Public Sub New()

        End Sub

#Region " Public Data "

        ''' <summary>
        ''' Used as both the row and column count when the exercise builds its table.
        ''' </summary>
        Private _areaSize As Integer
        <System.ComponentModel.Browsable(True)> Public Property AreaSize() As Integer
            Get
                Return _areaSize
            End Get
            Set(ByVal Value As Integer)
                _areaSize = Value
            End Set
        End Property

        ''' <summary>
        ''' Initialised so Split in CalculateArea has a string to work on even when the property is
        ''' never set.
        ''' </summary>
        Private _visibleCells As String = String.Empty
        <System.ComponentModel.Browsable(True)> Public Property VisibleCells() As String
            Get
                Return _visibleCells
            End Get
            Set(ByVal Value As String)
                _visibleCells = Value
            End Set
        End Property

        Private _enclosedCells As String = String.Empty
        <System.ComponentModel.Browsable(True)> Public Property EnclosedCells() As String
            Get
                Return _enclosedCells
            End Get
            Set(ByVal Value As String)
                _enclosedCells = Value
            End Set
        End Property

        ''' <summary>
        ''' Nothing in this class computes it; it must be assigned or loaded from XML.
        ''' </summary>
        Private _perimeter As Integer
        <System.ComponentModel.Browsable(True)> Public Property Perimeter() As Integer
            Get
                Return _perimeter
            End Get
            Set(ByVal Value As Integer)
                _perimeter = Value
            End Set
        End Property

        ''' <summary>
        ''' No default value, so it stays Nothing until CalculateArea runs or XML sets it. The
        ''' exercise's labels and solution then show no number.
        ''' </summary>
        Private _area As String
        <System.ComponentModel.Browsable(True)> Public Property Area() As String
            Get
                Return _area
            End Get
            Set(ByVal Value As String)
                _area = Value
            End Set
        End Property

        Private _task As PerimeterAreaTaskEnumeration
        <System.ComponentModel.Browsable(True)> Public Property Task() As PerimeterAreaTaskEnumeration
            Get
                Return _task
            End Get
            Set(ByVal Value As PerimeterAreaTaskEnumeration)
                _task = Value
            End Set
        End Property

        Private _measurementUnit As String = String.Empty
        <System.ComponentModel.Browsable(True)> Public Property MeasurementUnit() As String
            Get
                Return _measurementUnit
            End Get
            Set(ByVal Value As String)
                _measurementUnit = Value
            End Set
        End Property
#End Region

        ''' <summary>
        ''' Area is the number of "|"-separated entries in VisibleCells, so each entry counts as one
        ''' unit square. For example, "3|4|8" gives "3". An empty VisibleCells gives "0",
        ''' because empty entries are not counted.
        ''' </summary>
        Public Sub CalculateArea()
            Dim cellArray() As String
            Dim cellDelimiterChar As Char = "|"c
            ' Empty entries are dropped, so "3||4|" also counts as 2 rather than 4.
            cellArray = VisibleCells.Split(New Char() {cellDelimiterChar}, StringSplitOptions.RemoveEmptyEntries)
            Area = CStr(cellArray.Length())
        End Sub

#Region " XML Related "
        Public Function WriteXml(ByVal myWriter As Xml.XmlWriter) As Xml.XmlWriter
            ' The properties are nested in a ValueSet element, and the writer is returned so calls
            ' can be chained.
            myWriter.WriteStartElement("ValueSet")
            myWriter = XmlUtilities.WriteProperties(myWriter, Me, "General")
            myWriter.WriteEndElement()
            Return myWriter
        End Function

        Public Sub ReadXml(ByVal myIterator As Xml.XPath.XPathNodeIterator)
            ' A Nothing iterator leaves every current value unchanged.
            If myIterator IsNot Nothing Then XmlUtilities.ReadProperties(myIterator, Me, "General", False)
        End Sub
#End Region

#Region "ICloneable Interface"
        Public Function Clone() As Object Implements ICloneable.Clone
            ' Every field is an Integer, an enum or an immutable String, so this shallow copy
            ' shares no mutable state with the original.
            Return MemberwiseClone()

        End Function

#End Region
    End Class
End Namespace
