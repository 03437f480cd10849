Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.Fractions
Imports ZallaLor.MathResourceStudio7.FractionWordProblems

''' <summary>Multiplies two fractions; each factor has its own settings.</summary>
Public Class FractionsMultiplication
    Inherits FractionsOperations

    ''' <summary>
    ''' Settings for the first factor: GenerateGroup puts the fraction drawn from them at index 0 of
    ''' each group, and the exercise multiplies it by the fraction at index 1.
    ''' </summary>
    Public Property Factor1 As New FractionsMultiplicationFactor
    Public Property Factor2 As New FractionsMultiplicationFactor

    Public Sub New()
        MyBase.New("FractionsMultiplication", "Fractions Multiplication", "Multiply.")
    End Sub

    Protected Overrides Function CreateExercise(group As FractionGroup) As FractionExercise
        Return New FractionsMultiplicationExercise(group)
    End Function

    Protected Overrides Function GenerateGroup() As FractionGroup
        Dim group As New FractionGroup
        ' Each factor is drawn with its own denominators, lowest-terms, reducible and cardinal
        ' settings, so the two fractions can follow different rules.
        group.Fractions.Add(GetFraction(Factor1.Denominators, Factor1.LowestTerms, Factor1.Reducible, Factor1.CardinalNumbers))
        group.Fractions.Add(GetFraction(Factor2.Denominators, Factor2.LowestTerms, Factor2.Reducible, Factor2.CardinalNumbers))
        Return group
    End Function

    Protected Overrides Sub GetOperandProperties(propGrid As PropertyGrid, category As PropertyEnumerator)
        Factor1.GetProperties(propGrid, category, "Factor 1")
        Factor2.GetProperties(propGrid, category, "Factor 2")
    End Sub

    Protected Overrides Function WriteOperands(writer As XmlWriter) As XmlWriter
        ' These element names must match the ones ReadOperands looks for, or saved factor settings
        ' are not restored on open.
        writer = Factor1.WriteProperties(writer, "Factor1")
        Return Factor2.WriteProperties(writer, "Factor2")
    End Function

    Protected Overrides Sub ReadOperands(iterator As XPathNodeIterator)
        Factor1.ReadProperties(iterator, "Factor1")
        Factor2.ReadProperties(iterator, "Factor2")
    End Sub

    Protected Overrides Sub CloneOperands(copy As FractionsOperations)
        ' The copy comes from MemberwiseClone in the base Clone, so its factor fields start as
        ' references to this set's factors; here they are replaced by the results of Factor1.Clone
        ' and Factor2.Clone.
        Dim multiplication As FractionsMultiplication = DirectCast(copy, FractionsMultiplication)
        multiplication.Factor1 = DirectCast(Factor1.Clone, FractionsMultiplicationFactor)
        multiplication.Factor2 = DirectCast(Factor2.Clone, FractionsMultiplicationFactor)
    End Sub

End Class
