' Holds one fact family: two values, their result, and a type code where 0 means addition and any
' other value means multiplication. CalculateSolution derives the result from the two values and
' the type. WriteXml and ReadXml move the four fields to and from a "valueSet" element. ReadXml
' reads the attributes by position, in the order WriteXml writes them. Every field is an Integer,
' so the memberwise Clone gives a fully independent copy.
Option Explicit On
Option Strict On

Imports System.Xml

Namespace BasicNumberOperations

  Public Class FactFamiliesValueSet
    Implements ICloneable

#Region "Constructors"

#End Region

#Region "Properties"

    Public Property Value1 As Integer

    Public Property Value2 As Integer

    Public Property ValueResult As Integer

    Public Property FactFamilyType As Integer

#End Region

#Region "Public Routines"

    ''' <summary>
    ''' With values 3 and 4, type 0 gives 7 and any other type gives 12.
    ''' </summary>
    Public Sub CalculateSolution()

      If FactFamilyType = 0 Then
        ValueResult = Value1 + Value2
      Else
        ValueResult = Value1 * Value2
      End If


    End Sub

    Public Function WriteXml(writer As XmlWriter) As XmlWriter

      If writer IsNot Nothing Then

        writer.WriteStartElement("valueSet")
        writer.WriteAttributeString("value1", CStr(Value1))
        writer.WriteAttributeString("value2", CStr(Value2))
        writer.WriteAttributeString("valueResult", CStr(ValueResult))
        writer.WriteAttributeString("factFamilyType", CStr(FactFamilyType))
        writer.WriteEndElement()

      End If

      Return writer

    End Function

    ''' <summary>
    ''' Assigns the attributes in order as value1, value2, valueResult, factFamilyType. A reordered
    ''' element would fill the wrong fields, and a value that is not numeric makes CInt throw.
    ''' </summary>
    Public Sub ReadXml(iterator As Xml.XPath.XPathNodeIterator)

      If iterator IsNot Nothing Then

        iterator.Current.MoveToFirstAttribute()
        Value1 = CInt(iterator.Current.Value)

        iterator.Current.MoveToNextAttribute()
        Value2 = CInt(iterator.Current.Value)

        iterator.Current.MoveToNextAttribute()
        ValueResult = CInt(iterator.Current.Value)

        iterator.Current.MoveToNextAttribute()
        FactFamilyType = CInt(iterator.Current.Value)

      End If

    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone

      Dim temp = CType(MemberwiseClone(), FactFamiliesValueSet)

      Return temp

    End Function

#End Region

  End Class

End Namespace
