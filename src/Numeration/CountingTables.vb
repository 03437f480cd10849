Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.MyCollections

Namespace Numeration

    ''' <summary>
    ''' One row of counts, a cell each; a cell whose hint is not active is an answer cell.
    ''' </summary>
    Public Class CountUpDownTable
        Inherits FlexTable

        Public Sub ApplyValues(ByVal values As TCollection(Of Integer))
            For i As Integer = 0 To Math.Min(values.Count, Cells.Count) - 1
                Cells(i).Text = MyMath.Utilities.NumberToCurrentCultureFormat(values(i))
            Next
        End Sub

        ''' <summary> Every cell of the row has a hint, the first one too. </summary>
        Public Shadows Sub ApplyHints(ByVal hints As MySystem.Hints)
            ApplyCountingHints(hints)
        End Sub

        ''' <summary> The table has no instructions line, so its height is the row's. </summary>
        Public Overloads Sub Refresh(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cellSize As Integer)
            Refresh(font, color, keyColor, cellSize, String.Empty)
            Height = TableHeight
        End Sub

        Public Sub SetLocationLeftForAnswerBlock(ByVal left As Integer)
            SetLocationLeftNoSpacing(left)
        End Sub

    End Class

    Public Class CountingPatternsTable
        Inherits CountUpDownTable
    End Class

End Namespace
