' Holds one exercise's entered fraction, task kind and lowest-terms flag, along with the derived
' ReducedFraction that the solution text comes from. CalculateSolution must run again after
' Fraction or LowestTerms changes, and ReadXml calls it itself. WriteXml and ReadXml share one
' layout: a valueSet element whose first two attributes are task and lowestTerms, followed by the
' nested fraction.
Option Strict On
Option Explicit On

Namespace Fractions
Public Class FractionRectanglesValueSet
    Implements ICloneable

    Public Property Fraction As Fraction
    Public Property ReducedFraction As Fraction
    Public Property Task As FractionRectanglesTaskEnumeration = FractionRectanglesTaskEnumeration.IdentifyFraction
    Public Property LowestTerms As Boolean

    Public Sub CalculateSolution()

        If LowestTerms Then
            ' The clone is reduced so that Fraction keeps its values as entered.
            ReducedFraction = DirectCast(Fraction.Clone, Fraction)
            ReducedFraction.ToLowestTerms()
        Else
            ' Both properties now refer to the same object, so a later change made through either
            ' one shows in the other.
            ReducedFraction = Fraction
        End If

    End Sub

    Public Function AcquireFormattedSolution() As String

        ' Every branch and the fallback return the same text, so the task does not change the
        ' result.
        Select Case Task

            Case FractionRectanglesTaskEnumeration.IdentifyFraction

                Return ReducedFraction.ToString

            Case FractionRectanglesTaskEnumeration.ShadeFraction

                Return ReducedFraction.ToString

        End Select

        Return ReducedFraction.ToString()

    End Function

    Public Function WriteXml(writer As Xml.XmlWriter) As Xml.XmlWriter

        If writer IsNot Nothing Then

            writer.WriteStartElement("valueSet")
            ' Attribute order matters because ReadXml takes the first attribute as the task and
            ' the next one as the flag. CType writes the enum as its numeric text, which ReadXml
            ' converts back.
            writer.WriteAttributeString("task", CType(Me.Task, String))
            writer.WriteAttributeString("lowestTerms", CType(Me.LowestTerms, String))
            writer = Fraction.WriteXml(writer)
            writer.WriteEndElement()

        End If

        Return writer

    End Function

    Public Sub ReadXml(iterator As Xml.XPath.XPathNodeIterator)

        If iterator IsNot Nothing Then

            iterator.Current.MoveToFirstAttribute()
            Me.Task = CType(iterator.Current.Value, FractionRectanglesTaskEnumeration)
            iterator.Current.MoveToNextAttribute()
            Me.LowestTerms = CType(iterator.Current.Value, Boolean)
            ' Returns from the attributes to the valueSet element, so Fraction.ReadXml starts
            ' reading from it.
            iterator.Current.MoveToParent()

            'Fraction
            Fraction = New Fraction()
            Fraction.ReadXml(iterator)

            'Reduced Fraction
            CalculateSolution()

        End If

    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone

        'Clone the entire object
        'by using the default clone method.
        Dim myClone As FractionRectanglesValueSet = DirectCast(Me.MemberwiseClone, FractionRectanglesValueSet)

        'Clone each property that requires it.
        myClone.Fraction = DirectCast(Me.Fraction.Clone, Fraction)
        ' Only Fraction is given its own copy here.
        Return myClone

    End Function

End Class

End Namespace
