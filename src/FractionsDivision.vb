Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.Fractions

''' <summary>Divides one fraction by another; dividend and divisor have their own settings.</summary>
Public Class FractionsDivision
    Inherits FractionsOperations

    Public Property Dividend As New FractionsDivisionProperties
    Public Property Divisor As New FractionsDivisionProperties

    Public Sub New()
        MyBase.New("FractionsDivision", "Fractions Division", "Divide.")
    End Sub

    Protected Overrides Function CreateExercise(group As FractionGroup) As FractionExercise
        Return New FractionsDivisionExercise(group)
    End Function

    Protected Overrides Function GenerateGroup() As FractionGroup
        Dim group As New FractionGroup
        ' The dividend is the group's first fraction and the divisor its second.
        group.Fractions.Add(GetFraction(Dividend.Denominators, Dividend.LowestTerms, Dividend.Reducible, Dividend.CardinalNumbers))
        Dim divisorFraction As Fraction
        ' A divisor of 0 is drawn again.
        Do
            divisorFraction = GetFraction(Divisor.Denominators, Divisor.LowestTerms, Divisor.Reducible, Divisor.CardinalNumbers)
        Loop While divisorFraction.ToDecimal = 0
        group.Fractions.Add(divisorFraction)
        Return group
    End Function

    Protected Overrides Sub GetOperandProperties(propGrid As PropertyGrid, category As PropertyEnumerator)
        Dividend.GetProperties(propGrid, category, "Dividend")
        Divisor.GetProperties(propGrid, category, "Divisor")
    End Sub

    Protected Overrides Function WriteOperands(writer As XmlWriter) As XmlWriter
        ' The dividend and the divisor share one properties type, so the name passed here is what
        ' tells the two sets apart in the file.
        writer = Dividend.WriteProperties(writer, "Dividend")
        Return Divisor.WriteProperties(writer, "Divisor")
    End Function

    Protected Overrides Sub ReadOperands(iterator As XPathNodeIterator)
        Dividend.ReadProperties(iterator, "Dividend")
        ' Reads back using the same names that WriteOperands writes.
        Divisor.ReadProperties(iterator, "Divisor")
    End Sub

    Protected Overrides Sub CloneOperands(copy As FractionsOperations)
        ' The copy must be a FractionsDivision, or DirectCast throws. Each operand is cloned, so
        ' the copy does not share settings objects with this activity.
        Dim division As FractionsDivision = DirectCast(copy, FractionsDivision)
        division.Dividend = DirectCast(Dividend.Clone, FractionsDivisionProperties)
        division.Divisor = DirectCast(Divisor.Clone, FractionsDivisionProperties)
    End Sub

End Class
