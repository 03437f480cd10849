' Holds an ordered list of Fraction objects and moves it to and from XML. WriteXml wraps each
' fraction's own output in a "FractionGroup" element. ReadXml turns every element child of the
' iterator's current node into a new Fraction appended to the list. Clone replaces the copy's
' collection reference with the result of Fractions.Clone().
Imports System.Xml.Serialization
Imports System.Xml
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.MyCollections

Namespace Fractions
Public Class FractionGroup
    Implements ICloneable

    Private Const M_ModuleName As String = "FractionGroup"

    Private _fractions As New TCollection(Of Fraction)

    Public ReadOnly Property Fractions() As TCollection(Of Fraction)
        Get
            Return _fractions
        End Get
    End Property

#Region "Xml Docuemnt"

    Public Function WriteXml(writer As Xml.XmlWriter) As Xml.XmlWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement(M_ModuleName)

            For i = 0 To Fractions.Count - 1
                ' Each fraction returns the writer the next call uses. A Nothing writer skips all
                ' output and is returned as is.
                writer = Fractions(i).WriteXml(writer)
            Next i

            writer.WriteEndElement()
        End If

        Return writer
    End Function

    Public Sub ReadXml(myIterator As XPathNodeIterator)
        If myIterator Is Nothing Then Exit Sub

        ' Reads the children of Current without moving myIterator, so the caller must already have
        ' it on the group element. Any element child becomes a Fraction whatever its name. The
        ' list is not cleared first, so a second read appends to it.
        Dim fractionIterator As XPathNodeIterator = myIterator.Current.SelectChildren(XPathNodeType.Element)
        While fractionIterator.MoveNext()
            Dim newFraction As New Fraction
            newFraction.ReadXml(fractionIterator)
            Fractions.Add(newFraction)
        End While
    End Sub

#End Region

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim myFractionGroup As FractionGroup = MemberwiseClone()
        ' MemberwiseClone copied the _fractions reference, so without this line both groups would
        ' share one list.
        myFractionGroup._fractions = Fractions.Clone()
        Return myFractionGroup
    End Function

End Class

End Namespace
