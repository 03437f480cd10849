' Holds one exercise's pattern and solution text, saves them as attributes of a valueSet element,
' reads them back and copies itself.
Imports System.Xml
Imports System.Xml.XPath

Public Class NumberPatternsValueSet
  Implements ICloneable

  ' Object Variables
  Private _pattern As String
  Private _solution As String

  ' Property Variables
  Public Property Pattern As String
    Get
      Return _pattern
    End Get
    Set(ByVal value As String)
      _pattern = value
    End Set
  End Property

  Public Property Solution As String
    Get
      Return _solution
    End Get
    Set(ByVal value As String)
      _solution = value
    End Set
  End Property

#Region " Methods "

  ''' <summary>
  ''' With a null writer nothing is written; either way the same writer is returned.
  ''' </summary>
  Public Function WriteXml(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
    If writer IsNot Nothing Then
      ' Write values
      writer.WriteStartElement("valueSet")
      writer.WriteAttributeString("pattern", Pattern)
      writer.WriteAttributeString("solution", Solution)
      writer.WriteEndElement()
    End If

    Return writer

  End Function

  Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
    If iterator IsNot Nothing Then
      ' Read attributes for valueSet element
      iterator.Current.MoveToFirstAttribute()
      ' Attributes are taken by position, not by name: first Pattern, then Solution, which is the
      ' order WriteXml writes them.
      Pattern = iterator.Current.Value
      iterator.Current.MoveToNextAttribute()
      Solution = iterator.Current.Value
    End If
  End Sub

  Public Function Clone() As Object Implements System.ICloneable.Clone

    Dim myValueSet As NumberPatternsValueSet
    ' Both fields are immutable strings, so a shallow copy gives values that change independently.
    myValueSet = DirectCast(Me.MemberwiseClone, NumberPatternsValueSet)   ' Shallow copy

    Return myValueSet

  End Function
#End Region

End Class
