Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.Fractions

''' <summary>Adds two fractions; each addend has its own denominators and cardinal numbers.</summary>
Public Class FractionsAddition
    Inherits FractionsOperations

    Public Property Addend1 As New FractionsAdditionAddend1
    Public Property Addend2 As New FractionsAdditionAddend2

    Public Sub New()
        MyBase.New("FractionsAddition", "Fractions Addition", "Add.")
    End Sub

    Protected Overrides Function CreateExercise(group As FractionGroup) As FractionExercise
        Return New FractionsAdditionExercise(group)
    End Function

    Protected Overrides Function GenerateGroup() As FractionGroup
        Dim group As New FractionGroup
        ' Addend 1 is added first, so it is the group's first fraction. Both addends pass False
        ' where division passes its Reducible setting.
        group.Fractions.Add(GetFraction(Addend1.Denominators, Addend1.LowestTerms, False, Addend1.CardinalNumbers))
        group.Fractions.Add(GetFraction(Addend2.Denominators, Addend2.LowestTerms, False, Addend2.CardinalNumbers))
        Return group
    End Function

    Protected Overrides Sub GetOperandProperties(propGrid As PropertyGrid, category As PropertyEnumerator)
        Addend1.GetProperties(propGrid, category, "Addend 1")
        Addend2.GetProperties(propGrid, category, "Addend 2")
    End Sub

    Protected Overrides Function WriteOperands(writer As XmlWriter) As XmlWriter
        ' Addend 1 is written before Addend 2, and each call returns the writer that the next call
        ' uses.
        writer = Addend1.WriteProperties(writer)
        Return Addend2.WriteProperties(writer)
    End Function

    Protected Overrides Sub ReadOperands(iterator As XPathNodeIterator)
        ' Both addends read from the same iterator, in the order in which they are written.
        Addend1.ReadProperties(iterator)
        Addend2.ReadProperties(iterator)
    End Sub

    Protected Overrides Sub CloneOperands(copy As FractionsOperations)
        ' The copy must be a FractionsAddition, or DirectCast throws. Cloning each addend keeps
        ' the copy from sharing addend settings with this activity.
        Dim addition As FractionsAddition = DirectCast(copy, FractionsAddition)
        addition.Addend1 = DirectCast(Addend1.Clone, FractionsAdditionAddend1)
        addition.Addend2 = DirectCast(Addend2.Clone, FractionsAdditionAddend2)
    End Sub

End Class
