Imports System.Globalization
Imports System.Xml

''' <summary>
''' One row of an input/output table: the input, the output the rule gives for it, and which of the
''' two the pupil fills in.
''' </summary>
Public Class InputOutputValue
    Implements ICloneable

    Public Property Input As Decimal
    Public Property Output As Decimal
    Public Property InputHidden As Boolean
    Public Property OutputHidden As Boolean

    Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("inputOutputValue")
            writer.WriteElementString("input", Input.ToString(CultureInfo.InvariantCulture))
            writer.WriteElementString("output", Output.ToString(CultureInfo.InvariantCulture))
            writer.WriteElementString("inputHidden", CStr(InputHidden))
            writer.WriteElementString("outputHidden", CStr(OutputHidden))
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary> Reads the child elements WriteXml writes, by name. </summary>
    Public Sub ReadXml(ByVal iterator As XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        While iterator.MoveNext()
            Dim text As String = iterator.Current.Value
            Select Case iterator.Current.LocalName
                Case "input" : Input = Decimal.Parse(text, CultureInfo.InvariantCulture)
                Case "output" : Output = Decimal.Parse(text, CultureInfo.InvariantCulture)
                Case "inputHidden" : InputHidden = CBool(text)
                Case "outputHidden" : OutputHidden = CBool(text)
            End Select
        End While
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function

End Class
