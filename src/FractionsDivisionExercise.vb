' Represents one fraction division exercise: two operand fractions held in FractionValueGroup, a
' division sign and a computed solution. The constructor and Edit both push the group's values
' into the displayed fractions through UpdateValues, and Edit then recomputes the solution, so the
' display and the answer follow the data. RefreshStructureFormat only restyles the parts already
' built.
Imports ZallaLor.MathResourceStudio7.Fractions

Public Class FractionsDivisionExercise : Inherits FractionExercise

#Region " CONSTRUCTOR "

    Public Sub New(ByVal fractionValueGroup As FractionGroup)
        Me.FractionValueGroup = fractionValueGroup
        UpdateValues(fractionValueGroup)
    End Sub

#End Region 'CONSTRUCTOR

#Region " OVERRIDDEN METHODS "

    Public Overrides Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal reducedFont As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color)
        'CHANGE THE FONT OF EACH FRACTION
        Me.Fraction1.Update(font, reducedFont, color, keyColor)
        Me.Fraction2.Update(font, reducedFont, color, keyColor)
        ' The solution gets the key color for both of its color arguments, which sets it apart
        ' from the operands.
        Me.Solution.Update(font, reducedFont, keyColor, keyColor)

        Me.Labels.Item("operand").Text = ZallaLor.MathResourceStudio7.MyMath.Utilities.GetHorizontalDivisionFormat()
        Me.Labels.Item("operand").Font = font
        Me.Labels.Item("operand").Color = color
        Me.Labels.Item("operand").Alignment = StringAlignment.Center

        ' The equals label is restyled only for horizontal layout.
        If Me.Orientation = Enumerations.OrientationEnumeration.Horizontal Then
            Me.Labels.Item("equals").Text = My.Resources.SymbolEquivalent
            Me.Labels.Item("equals").Font = font
            Me.Labels.Item("equals").Color = color
            Me.Labels.Item("equals").Alignment = StringAlignment.Center
        End If


        'CHANGE THE COLOR OF THE LINES
        For Each line As MathResourceStudio7.Components.XLine In Me.Lines
            line.Color = color
        Next 'line
    End Sub

    ''' <summary>
    ''' Divides the first fraction by the second and optionally reduces the result. It then converts
    ''' the result to mixed or improper form, depending on the answer settings, before copying the
    ''' numerator, denominator and whole part into the solution display.
    ''' </summary>
    Public Overrides Sub CalculateSolution()
        Dim f1 As Fraction = FractionValueGroup.Fractions(0)
        Dim f2 As Fraction = FractionValueGroup.Fractions(1)
        Dim solutionFraction As Fraction = f1 / f2
        If AnswerInLowestTerms Then
            solutionFraction.ToLowestTerms()
        End If
        If AnswerAsMixedNumber Then
            solutionFraction.ToMixedNumber()
        Else
            solutionFraction.ToImproperFraction()
        End If
        Me.Solution.SetValues(solutionFraction.Numerator, solutionFraction.Denominator, solutionFraction.CardinalNumber)
    End Sub

    Public Overrides Function Edit() As Boolean
        Using editor As New FractionsDivisionEditor
        editor.GroupBox1.Text = Me.ExerciseNumber.Text
        editor.Setup(Me.FractionValueGroup)
        ' The group is replaced only on OK; a return of True tells the caller that the exercise
        ' changed.
        Dim result As System.Windows.Forms.DialogResult = editor.ShowDialog
        If result = Windows.Forms.DialogResult.OK Then
            Me.FractionValueGroup = editor.AcquireEditedValues
            UpdateValues(Me.FractionValueGroup)
            CalculateSolution()
            Return True
        Else
            Return False
        End If
        End Using
    End Function

    Public Overrides Function Clone() As Object
        ' Starts from a member-by-member copy and lets the base class finish copying it.
        Dim newCopy As FractionsDivisionExercise = Me.MemberwiseClone()
        newCopy = DirectCast(MyBase.Clone(newCopy), FractionsDivisionExercise)
        Return newCopy
    End Function

#End Region 'OVERRIDDEN METHODS

End Class
