' Holds two inputs, a result and an operation code, and saves or loads them as one
' "inputOutputValue" XML element with four attributes. ReadXml reads the attributes by position,
' not by name, so it depends on the order WriteXml writes them in.
Option Explicit On
Option Strict On

Imports System.Xml

Namespace BasicNumberOperations

  Public Class FactFamiliesValue

#Region "Constructors"

#End Region

#Region "Properties"

    Public Property Element1 As Integer

    Public Property Element2 As Integer

    Public Property Result As Integer

    Public Property Operation As Integer

#End Region

#Region "Public Routines"

    ''' <summary>
    ''' A null writer is returned unchanged and nothing is written.
    ''' </summary>
    Public Function WriteXml(writer As XmlWriter) As XmlWriter

      If writer IsNot Nothing Then

        writer.WriteStartElement("inputOutputValue")
        writer.WriteAttributeString("input1", CStr(Element1))
        writer.WriteAttributeString("input2", CStr(Element2))
        writer.WriteAttributeString("output", CStr(Result))
        writer.WriteAttributeString("operation", CStr(Operation))
        writer.WriteEndElement()

      End If

      Return writer

    End Function

    ''' <summary>
    ''' Takes the attributes in order as input1, input2, output, operation. A value that is not
    ''' numeric makes CInt throw.
    ''' </summary>
    Public Sub ReadXml(iterator As Xml.XPath.XPathNodeIterator)

      If iterator IsNot Nothing Then

        iterator.Current.MoveToFirstAttribute()
        Element1 = CInt(iterator.Current.Value)

        iterator.Current.MoveToNextAttribute()
        Element2 = CInt(iterator.Current.Value)

        iterator.Current.MoveToNextAttribute()
        Result = CInt(iterator.Current.Value)

        iterator.Current.MoveToNextAttribute()
        Operation = CInt(iterator.Current.Value)

      End If

    End Sub

#End Region

  End Class

End Namespace
