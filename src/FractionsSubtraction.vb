Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.Fractions

''' <summary>Subtracts one fraction from another; the minuend is never the smaller.</summary>
Public Class FractionsSubtraction
    Inherits FractionsOperations

    ''' <summary>
    ''' Minuend settings drive the first fraction drawn, but after the comparison in GenerateGroup
    ''' that fraction may end up second.
    ''' </summary>
    Public Property Minuend As New FractionWordProblems.FractionsSubtraction
    Public Property Subtrahend As New FractionWordProblems.FractionsSubtraction

    Public Sub New()
        MyBase.New("FractionsSubtraction", "Fractions Subtraction", "Subtract.")
    End Sub

    Protected Overrides Function CreateExercise(group As FractionGroup) As FractionExercise
        Return New FractionsSubtractionExercise(group)
    End Function

    Protected Overrides Function GenerateGroup() As FractionGroup
        Dim group As New FractionGroup
        ' Reducible is passed as False for both fractions, so GetFraction never uses
        ' FractionUtilities.GetNumerator here.
        Dim minuendFraction As Fraction = GetFraction(Minuend.Denominators, Minuend.LowestTerms, False, Minuend.CardinalNumbers)
        Dim subtrahendFraction As Fraction = GetFraction(Subtrahend.Denominators, Subtrahend.LowestTerms, False, Subtrahend.CardinalNumbers)
        ' The larger fraction is stored first, so the exercise's difference is never negative. For
        ' example, a minuend of 1/3 and a subtrahend of 1/2 are stored as 1/2 then 1/3. Equal
        ' fractions keep their order and give zero.
        If minuendFraction < subtrahendFraction Then
            group.Fractions.Add(subtrahendFraction)
            group.Fractions.Add(minuendFraction)
        Else
            group.Fractions.Add(minuendFraction)
            group.Fractions.Add(subtrahendFraction)
        End If
        Return group
    End Function

    Protected Overrides Sub GetOperandProperties(propGrid As PropertyGrid, category As PropertyEnumerator)
        Minuend.GetProperties(propGrid, category, "Minuend")
        Subtrahend.GetProperties(propGrid, category, "Subtrahend")
    End Sub

    Protected Overrides Function WriteOperands(writer As XmlWriter) As XmlWriter
        ' These element names must match the ones ReadOperands looks for, or saved minuend and
        ' subtrahend settings are lost on open.
        writer = Minuend.WriteProperties(writer, "Minuend")
        Return Subtrahend.WriteProperties(writer, "Subtrahend")
    End Function

    Protected Overrides Sub ReadOperands(iterator As XPathNodeIterator)
        Minuend.ReadProperties(iterator, "Minuend")
        Subtrahend.ReadProperties(iterator, "Subtrahend")
    End Sub

    Protected Overrides Sub CloneOperands(copy As FractionsOperations)
        ' The copy comes from MemberwiseClone in the base Clone, so its minuend and subtrahend
        ' fields start as references to this set's objects; here they are replaced by the results
        ' of their Clone calls.
        Dim subtraction As FractionsSubtraction = DirectCast(copy, FractionsSubtraction)
        subtraction.Minuend = DirectCast(Minuend.Clone, FractionWordProblems.FractionsSubtraction)
        subtraction.Subtrahend = DirectCast(Subtrahend.Clone, FractionWordProblems.FractionsSubtraction)
    End Sub

End Class
