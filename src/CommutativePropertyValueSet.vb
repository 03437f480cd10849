' Holds four integer values, an answer and an integer operation code, and moves them to and from a
' valueSet XML element. WriteXml writes the attributes in a fixed order. ReadXml reads them back
' by position, not by name, so the two methods must keep the same attribute order. Clone gives a
' copy that shares no state with the original, because every field is an Integer.
Imports ZallaLor.MathResourceStudio7.MyMath
Imports System.Globalization
Imports System.Xml.XPath

Public Class CommutativePropertyValueSet
    Implements ICloneable

#Region "Declarations"

    ''' <summary>
    ''' Plain integer fields with no range checks. The operation is stored and serialized as a bare
    ''' number.
    ''' </summary>
    Private _value1 As Integer
    Private _value2 As Integer
    Private _value3 As Integer
    Private _value4 As Integer
    Private _answer1 As Integer
    Private _operation As Integer
#End Region

#Region "Properties"

    Public Property Value1() As Integer
        Get
            Return _value1
        End Get
        Set(ByVal Value As Integer)
            _value1 = Value
        End Set
    End Property

    Public Property Value2() As Integer
        Get
            Return _value2
        End Get
        Set(ByVal Value As Integer)
            _value2 = Value
        End Set
    End Property

    Public Property Value3() As Integer
        Get
            Return _value3
        End Get
        Set(ByVal Value As Integer)
            _value3 = Value
        End Set
    End Property

    Public Property Value4() As Integer
        Get
            Return _value4
        End Get
        Set(ByVal Value As Integer)
            _value4 = Value
        End Set
    End Property

    Public Property Answer1() As Integer
        Get
            Return _answer1
        End Get
        Set(ByVal Value As Integer)
            _answer1 = Value
        End Set
    End Property

    Public Property Operation() As Integer
        Get
            Return _operation
        End Get
        Set(ByVal Value As Integer)
            _operation = Value
        End Set
    End Property

#End Region

#Region "Xml"

    Public Function WriteXml(writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        ' A Nothing writer gets nothing written and is returned as Nothing. Otherwise the same
        ' writer is returned after the element is closed.
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            ' Invariant culture keeps the digits and minus sign independent of regional settings,
            ' so a file written under one culture reads back the same under another.
            writer.WriteAttributeString("value1", Value1.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("value2", Value2.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("value3", Value3.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("value4", Value4.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("answer1", Answer1.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("operation", Operation.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Sub ReadXml(iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            ' Attributes are consumed strictly in document order, whatever their names: the first
            ' goes to Value1, the next to Value2, and so on. A file with attributes reordered or
            ' missing would shift values into the wrong properties.
            iterator.Current.MoveToFirstAttribute()
            Value1 = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Value2 = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Value3 = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Value4 = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Answer1 = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Operation = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        End If
    End Sub

#End Region

#Region "Cloneable"

    Public Function Clone() As Object Implements ICloneable.Clone
        ' All six fields are Integers, so the memberwise copy is fully independent.
        Return CType(MemberwiseClone(), CommutativePropertyValueSet)
    End Function

#End Region

End Class
