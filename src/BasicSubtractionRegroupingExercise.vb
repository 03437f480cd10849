''' <summary>
''' A subtraction exercise of the regrouping set: the same layout, answer and editor as Basic
''' Subtraction; only the generated numbers differ.
''' </summary>
Public Class BasicSubtractionRegroupingExercise
    Inherits BasicSubtractionExercise

    Public Sub New(ByVal numberGroup As MyMath.NumberGroup)
        MyBase.New(numberGroup)
    End Sub

End Class
