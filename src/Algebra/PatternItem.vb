' Represents a single pattern string with an on/off flag and saves or restores it as an XML
' element. WriteXml emits a pattern element whose value and active attributes ReadXml later reads
' back by position, so both methods must keep the same attribute order.
Imports System.Xml
Imports System.Xml.XPath

Namespace Algebra
	Public Class PatternItem
		Implements System.ICloneable

#Region "Data Members"

		Private _value As String
        Private _active As Boolean

#End Region

#Region "Constructors"

        Public Sub New()
        End Sub

#End Region

#Region "Properties"

		Public Property Value As String
			Get
				Return _value
			End Get
			Set(value As String)
				_value = value
			End Set
        End Property
        Public Property Active() As Boolean
            Get
                Return Me._active
            End Get
            Set(ByVal Value As Boolean)
                Me._active = Value
            End Set
        End Property

#End Region

#Region "ICloneable"

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return MemberwiseClone()
        End Function

#End Region

#Region "Object Methods"

        Public Function WriteXml(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
            If writer IsNot Nothing Then
                writer.WriteStartElement("pattern")

                writer.WriteAttributeString("value", Value)
                ' CStr on a Boolean writes True or False, which CBool in ReadXml parses back.
                writer.WriteAttributeString("active", CStr(Active))

                writer.WriteEndElement()
            End If

            Return writer
        End Function
        Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If iterator IsNot Nothing Then
                ' Working on a clone leaves the iterator's own position unchanged while this
                ' navigator walks the attributes. Value is taken from the first attribute and
                ' Active from the second.
                Dim nav As XPathNavigator = iterator.Current.Clone()
                nav.MoveToFirstAttribute()

                Value = nav.Value
                nav.MoveToNextAttribute()
                Active = CBool(nav.Value)
            End If
        End Sub

#End Region

    End Class

End Namespace
