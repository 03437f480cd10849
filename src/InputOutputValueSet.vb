Imports System.Collections.ObjectModel
Imports System.Xml
Imports ZallaLor.MathResourceStudio7.MyCollections

Public Class InputOutputValueSet
  Implements ICloneable


#Region "Fields"

  Private _inputOutputValues As New TCollection(Of InputOutputValue)

#End Region

#Region "Properties"

  ''' <summary>
  ''' Collection of input-output values  
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Friend Property InputOutputValues As TCollection(Of InputOutputValue)
    Get
      Return _inputOutputValues
    End Get
    Set(value As TCollection(Of InputOutputValue))
      _inputOutputValues = value
    End Set
  End Property

#End Region

#Region "Methods"

#Region "XML Serialization"
  ''' <summary>
  ''' Writes an xml representation to the supplied XmlWriter
  ''' </summary>
  ''' <param name="writer"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function WriteXml(writer As XmlWriter) As XmlWriter
    ' With no writer, nothing is written and Nothing is returned.
    If writer IsNot Nothing Then
      writer.WriteStartElement("valueSet")

      writer.WriteStartElement("inputOutputValues")

      For Each iovalue In InputOutputValues
        writer = iovalue.WriteXml(writer)
      Next

      writer.WriteEndElement() 'inputOutputValues
      writer.WriteEndElement() 'valueSet
    End If

    Return writer

  End Function


  ''' <summary>
  ''' Populates the values in this class from the supplied XPathNodeIterator
  ''' </summary>
  ''' <param name="iterator"></param>
  ''' <remarks></remarks>
  Public Sub ReadXml(iterator As XPath.XPathNodeIterator)

    If iterator IsNot Nothing Then
      ' The iterator must sit on the valueSet element, whose first child element is taken as
      ' inputOutputValues, the layout WriteXml produces.
      iterator = iterator.Current.SelectChildren(XPath.XPathNodeType.Element)
      iterator.MoveNext()

      Dim ioValues = iterator.Current.SelectChildren(XPath.XPathNodeType.Element)
      If ioValues.Count > 0 Then
        Dim ioSubIterator As XPath.XPathNodeIterator

        While ioValues.MoveNext

          Dim ioValue As New InputOutputValue

          ' Each value reads from the child elements of its own element.
          ioSubIterator = ioValues.Current.SelectChildren(XPath.XPathNodeType.Element)

          ioValue.ReadXml(ioSubIterator)

          ' Values are appended, so reading into a set that already holds values keeps the old
          ' ones.
          Me.InputOutputValues.Add(ioValue)

        End While

      End If
    End If

  End Sub

#End Region

#Region "ICloneable"

  Public Function Clone() As Object Implements ICloneable.Clone
    ' MemberwiseClone copies only the field reference, so the clone is given its own value
    ' collection holding the same values.
    Dim cloned As InputOutputValueSet = CType(Me.MemberwiseClone(), InputOutputValueSet)
    cloned._inputOutputValues = New TCollection(Of InputOutputValue)
    For Each iovalue In Me.InputOutputValues
      cloned._inputOutputValues.Add(iovalue)
    Next

    Return cloned

  End Function


#End Region


#End Region

End Class
