' Holds one named item with singular and plural forms and an active flag, and round-trips it
' through XML as a "shopper" element whose attributes ReadXml maps back by name; Index is never
' written or read.
Option Explicit On
Option Strict On
Imports System.Xml
Imports System.Xml.XPath

Namespace WordProblems
    Public Class ProblemObject
        Implements ICloneable

        Public Property Index As Integer
        Public Property Active As Boolean = True
        Public Property Singular As String = String.Empty
        Public Property Plural As String = String.Empty

        ''' <summary>
        ''' Returns the same writer so calls can be chained; a Nothing writer writes nothing and
        ''' comes back as Nothing.
        ''' </summary>
        Public Function WriteXml(writer As XmlWriter) As XmlWriter
            If Not writer Is Nothing Then
                writer.WriteStartElement("shopper")
                ' CStr on a Boolean yields "True" or "False", which CBool in SelectAttribute reads
                ' back.
                writer.WriteAttributeString("active", CStr(Me.Active))
                writer.WriteAttributeString("singular", Me.Singular)
                writer.WriteAttributeString("plural", Me.Plural)
                writer.WriteEndElement()
            End If
            Return writer
        End Function

        Public Sub ReadXml(ByVal myIterator As XPathNodeIterator)
            If Not myIterator Is Nothing Then
                If myIterator.Current.HasAttributes Then
                    ' Moves the navigator onto the attributes and leaves it on the last one.
                    myIterator.Current.MoveToFirstAttribute()
                    SelectAttribute(myIterator.Current.Name, myIterator.Current.Value)
                    Do While myIterator.Current.MoveToNextAttribute()
                        SelectAttribute(myIterator.Current.Name, myIterator.Current.Value)
                    Loop
                End If
            End If
        End Sub

        Private Sub SelectAttribute(name As String, value As String)
            ' Names match case-insensitively and unknown attributes are ignored; a non-boolean
            ' "active" value makes CBool throw.
            Select Case name.ToLowerInvariant
                Case "active"
                    Me.Active = CBool(value)
                Case "singular"
                    Me.Singular = value
                Case "plural"
                    Me.Plural = value
            End Select
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            ' A shallow copy is enough here because the properties hold only value types and
            ' immutable strings.
            Return Me.MemberwiseClone()
        End Function

    End Class
End Namespace
