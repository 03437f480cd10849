' Carries the three integers and the activity type for one exercise and moves them to and from a
' valueSet XML element. SetActivityType picks the type at random from a supplied list. WriteXml
' and ReadXml must agree on attribute order, because reading goes by position, not by name.
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath

Imports ZallaLor.MathResourceStudio7.MyMath

Public Class BeforeAfterBetweenValueSet

    Inherits Object

    Implements ICloneable

#Region "  ** Fields  "

    Private _value1 As Integer
    Private _value2 As Integer
    Private _value3 As Integer
    Private _activityType As String = String.Empty
    ''' <summary>
    ''' Answer is neither written nor read by the XML methods.
    ''' </summary>
    Private _answer As String

#End Region

#Region "  ** Properties  "

    Public Property Value1() As Integer
        Get
            Return Me._value1
        End Get
        Set(ByVal Value As Integer)
            Me._value1 = Value
        End Set
    End Property

    Public Property Value2() As Integer
        Get
            Return Me._value2
        End Get
        Set(ByVal Value As Integer)
            Me._value2 = Value
        End Set
    End Property

    Public Property Value3() As Integer
        Get
            Return Me._value3
        End Get
        Set(ByVal Value As Integer)
            Me._value3 = Value
        End Set
    End Property

    Public Property ActivityType() As String
        Get
            Return Me._activityType
        End Get
        Set(ByVal Value As String)
            Me._activityType = Value
        End Set
    End Property

    Public Property Answer() As String
        Get
            Return Me._answer
        End Get
        Set(ByVal Value As String)
            Me._answer = Value
        End Set
    End Property

#End Region

#Region "  ** Methods  "

    Public Sub SetActivityType(ByVal activityTypes As ArrayList)
        If activityTypes Is Nothing Then
            Throw New ArgumentNullException("activityTypes")
        End If

        ' The index comes from Utilities.GetRandomInteger with bounds 0 and the list count; the
        ' chosen item's ToString becomes the type.
        Dim index As Integer = Utilities.GetRandomInteger(0, activityTypes.Count)
        Me.ActivityType = activityTypes.Item(index).ToString()

    End Sub

    Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
        If Not writer Is Nothing Then
            writer.WriteStartElement("valueSet")
            ' Invariant culture keeps the numbers free of culture-specific formatting, matching
            ' the invariant conversion ReadXml uses; the attributes are written in the order
            ' value1, value2, value3, activityType.
            writer.WriteAttributeString("value1", Me._value1.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("value2", Me._value2.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("value3", Me._value3.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("activityType", Me._activityType)
            writer.WriteEndElement()
        End If

        ' Returns the same writer; a null writer writes nothing and is returned as is.
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If Not iterator Is Nothing Then
            ' Attributes are taken strictly in document order as value1, value2, value3 and
            ' activityType, so reordering WriteXml would put values into the wrong fields.
            iterator.Current.MoveToFirstAttribute()
            Me._value1 = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Me._value2 = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Me._value3 = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Me._activityType = iterator.Current.Value
        End If
    End Sub


#End Region

    Public Function Clone() As Object Implements System.ICloneable.Clone

        ' A shallow copy is enough because every field is an Integer or an immutable String.
        Dim valueSet As BeforeAfterBetweenValueSet = CType(Me.MemberwiseClone(), BeforeAfterBetweenValueSet)

        Return valueSet

    End Function

End Class
