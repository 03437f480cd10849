Imports ZallaLor.MathResourceStudio7.MyMath

''' <summary>
''' Advanced division whose answers are whole quotients with their remainders ("7 R3").
''' </summary>
Public Class AdvancedDivisionRemainders : Inherits AdvancedDivision

    Public Sub New()
        ElementName = "AdvancedDivisionRemainders"
        Name = "Advanced Division - Remainders"
        IsActiveActivity = FormWorkspace.GetSetReferenceIsActive(ElementName)
        Title.Text = Name
        HasRoundAnswers = False
    End Sub

    Protected Overrides Function CreateExercise(ByVal numberGroup As NumberGroup) As AdvancedOperationsExercise
        Return New AdvancedDivisionRemaindersExercise(numberGroup)
    End Function

End Class
