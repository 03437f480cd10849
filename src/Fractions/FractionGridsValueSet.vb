' Holds the fraction and task number for one grid exercise and supplies its solution text. It
' writes both to a single "valueSet" element as attributes and reads them back. Clone copies the
' fraction as well, so a clone's fraction is separate from the original's.
Imports System.Xml
Imports System.Xml.XPath

Namespace Fractions
Public Class FractionGridsValueSet
    Implements ICloneable

#Region "Instance Fields"

    Public Property Fraction As Fraction

    Public Property Task As Integer

#End Region

    Public Function AcquireFormattedSolution() As String

        ' Every Task value, including any value outside 0 and 1, yields Fraction.ToString.
        Select Case Task
            Case 0
                Return Fraction.ToString
            Case 1
                Return Fraction.ToString
        End Select

        Return Fraction.ToString

    End Function

#Region "XML"

    Public Function WriteXml(ByVal writer As Xml.XmlWriter) As Xml.XmlWriter

        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("task", CStr(Task))
            writer.WriteAttributeString("numerator", CStr(Fraction.Numerator))
            writer.WriteAttributeString("denominator", CStr(Fraction.Denominator))
            writer.WriteEndElement()
        End If

        Return writer

    End Function

    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then

            ' Attributes are read by position, not by name: task, then numerator, then
            ' denominator, the order WriteXml writes them. Reordering either method breaks
            ' loading.
            iterator.Current.MoveToFirstAttribute()
            Task = CType(iterator.Current.Value, Integer)

            iterator.Current.MoveToNextAttribute()
            Dim numerator As Integer = CType(iterator.Current.Value, Integer)

            iterator.Current.MoveToNextAttribute()
            Dim denominator As Integer = CType(iterator.Current.Value, Integer)

            ' The third argument is always 0 on load, so only the numerator and denominator
            ' round-trip through XML.
            Fraction = New Fraction(numerator, denominator, 0)

        End If
    End Sub

#End Region

    Public Function Clone() As Object Implements ICloneable.Clone

        Dim c As FractionGridsValueSet = DirectCast((MyBase.MemberwiseClone), FractionGridsValueSet)

        c.Fraction = CType(Fraction.Clone, Fraction)

        Return c

    End Function

End Class

End Namespace
