' Holds one multiplication exercise: two fractions, their normalized product and a task number,
' with deep copying and an XML round trip. WriteXml emits a valueSet element carrying a task
' attribute, followed by child elements for Fraction1, Fraction2 and Solution in that order.
' ReadXml reads the three children back purely by position, so both methods must keep the same
' order.
Imports System.Xml.XPath

Namespace Fractions
Public Class MultiplicationXWholeNumbersValueSet
    Implements ICloneable

    Public Property Fraction1 As Fraction
    Public Property Fraction2 As Fraction
    Public Property Solution As Fraction
    Public Property Task As Integer

    Public Sub CalculateSolution()
        Dim result As Fraction = Fraction1 * Fraction2
        result.Normalize(True)
        Solution = result
    End Sub

    Public Function AcquireFormattedSolution() As String
        ' Solution is Nothing until CalculateSolution or ReadXml has run; calling this before then
        ' throws NullReferenceException.
        Return Solution.ToString
    End Function

#Region " Xml Functions "

    Public Function WriteXml(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        ' A null writer is returned unchanged and nothing is written.
        If (writer Is Nothing) Then
            'skip
        Else
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("task", CStr(Task))
            writer = Fraction1.WriteXml(writer)
            writer = Fraction2.WriteXml(writer)
            writer = Solution.WriteXml(writer)
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If (iterator Is Nothing) Then
            'skip
        Else
            'read the attributes
            iterator.Current.MoveToFirstAttribute()
            ' The task is taken from the first attribute, whatever its name.
            Task = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            ' Moves back from the attribute to the valueSet element so its child elements can be
            ' selected.
            iterator.Current.MoveToParent()
            Dim childIterator As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
            childIterator.MoveNext()
            Fraction1 = ReadFraction(childIterator)
            childIterator.MoveNext()
            Fraction2 = ReadFraction(childIterator)
            childIterator.MoveNext()
            Solution = ReadFraction(childIterator)
        End If
    End Sub

    Private Shared Function ReadFraction(iterator As XPathNodeIterator) As Fraction
        Dim wholeNumber As Integer
        Dim numerator As Integer
        Dim denominator As Integer
        'read the attributes
        iterator.Current.MoveToFirstAttribute()
        wholeNumber = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute()
        numerator = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute()
        denominator = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        iterator.Current.MoveToParent()
        Dim result As New Fraction(numerator, denominator, wholeNumber)
        Return result
    End Function

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim result As MultiplicationXWholeNumbersValueSet = CType(MemberwiseClone(), MultiplicationXWholeNumbersValueSet)
        ' MemberwiseClone copied only the references, so each fraction is replaced by the result
        ' of its own Clone.
        result.Fraction1 = CType(Fraction1.Clone, Fraction)
        result.Fraction2 = CType(Fraction2.Clone, Fraction)
        result.Solution = CType(Solution.Clone, Fraction)
        Return result
    End Function

#End Region

End Class
End Namespace
