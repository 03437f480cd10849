' Holds one randomly chosen shape for an exercise, its name and side count, together with the
' answer text derived from them for the current task. Name and sides are stored as XML attributes.
' The solution is not written and is rebuilt by CalculateSolution after loading.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyMath

Namespace Geometry
Public Class PolygonsValueSet
    Implements ICloneable

#Region "Fields"

    Private _imageKey As String = String.Empty
    Private _name As String = String.Empty
    Private _sides As Integer

    Private _solution As String

#End Region

#Region "Properties"

    Public Property Name As String
        Get
            Return _name
        End Get
        Set(Value As String)
            _name = Value
        End Set
    End Property
    
    Public Property Sides As Integer
        Get
            Return _sides
        End Get
        Set(Value As Integer)
            _sides = Value
        End Set
    End Property
    
    Public Property Solution As String
        Get
            Return _solution
        End Get
        Set(value As String)
            _solution = value
        End Set
    End Property

#End Region

#Region "Calculate Solution"

    ''' <summary>
    ''' Every polygon has as many vertices as sides, so both numbers come from Sides. Example:
    ''' Regular Hexagon under IdentifySidesVertices gives "Regular Hexagon S=6 V=6". Any other task
    ''' value leaves Solution unchanged.
    ''' </summary>
    Public Sub CalculateSolution(task As PolygonsTaskEnumeration)

        Select Case task
            Case PolygonsTaskEnumeration.Identify
                Me.Solution = Me.Name
            Case PolygonsTaskEnumeration.IdentifySidesVertices
                Me.Solution = Me.Name & " S=" & CStr(Me.Sides) & " V=" & CStr(Me.Sides)
        End Select

    End Sub

#End Region

#Region "IsEqual"

    ''' <summary>
    ''' Compares names only, so two entries with the same name count as equal whatever their side
    ''' counts.
    ''' </summary>
    Public Function IsEqual(target As PolygonsValueSet) As Boolean

        If target Is Nothing Then Throw New ArgumentNullException(NameOf(target))

        If target.Name = Me.Name Then
            Return True
        Else
            Return False
        End If

    End Function

#End Region

#Region "XML"

    Public Function WriteXml(writer As XmlWriter) As XmlWriter

        If writer IsNot Nothing Then

            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("imageKey", _imageKey)
            writer.WriteAttributeString("name", _name)
            writer.WriteAttributeString("sides", _sides.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteEndElement()

        End If

        Return writer

    End Function

    ''' <summary>
    ''' Attributes are read by position, so they must appear in the order WriteXml writes them:
    ''' imageKey, name, sides.
    ''' </summary>
    Public Sub ReadXml(iterator As XPathNodeIterator)

        If iterator IsNot Nothing Then

            iterator.Current.MoveToFirstAttribute()
            _imageKey = iterator.Current.Value

            iterator.Current.MoveToNextAttribute()
            _name = iterator.Current.Value

            iterator.Current.MoveToNextAttribute()
            _sides = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

        End If

    End Sub

#End Region

#Region "Icloneable"

    ''' <summary>
    ''' A shallow copy is enough here because every field is a string or an integer.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone

        Dim copy As PolygonsValueSet = CType(Me.MemberwiseClone, PolygonsValueSet)

        Return copy

    End Function

#End Region

End Class
End Namespace
