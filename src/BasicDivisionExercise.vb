' Models a basic division exercise in which CalculateSolution divides Numbers(1), the dividend, by
' Numbers(0), the divisor, and stores the formatted quotient in NumberGroup.Solution. The label
' keyed "value1" shows the dividend and "value2" the divisor. Each layout override lets the base
' class place everything first, then repositions the labels and the divider line for the vertical
' orientation, using a standard or alternate layout chosen by VerticalDivisionFormat. Edit passes
' both numbers through BasicDivisionEditor in reverse index order and recalculates when the user
' confirms.
Imports ZallaLor.MathResourceStudio7.UI
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.UI.MainWindow
Imports ZallaLor.MathResourceStudio7.Enumerations

Public Class BasicDivisionExercise
    Inherits BasicOperationsExercise

#Region " Constructors "

    Public Sub New(ByVal numberGroup As MyMath.NumberGroup)
        MyBase.New(numberGroup)
    End Sub

#End Region

#Region " Fields "

    ''' <summary>
    ''' A Remainder of "Decimal" keeps a rounded fractional quotient, and any other value truncates.
    ''' </summary>
    Private _remainder As String = "Decimal"
    ''' <summary>
    ''' RoundAnswer is read with Val, which takes the leading number, so "2 Places" means 2 decimal
    ''' places.
    ''' </summary>
    Private _roundAnswer As String = "2 Places"

#End Region

#Region " Properties "

    Public Property Remainder() As String
        Get
            Return _remainder
        End Get
        Set(value As String)
            _remainder = value
        End Set
    End Property

    Public Property RoundAnswer() As String
        Get
            Return _roundAnswer
        End Get
        Set(value As String)
            _roundAnswer = value
        End Set
    End Property

#End Region

#Region " Methods "

    Public Overrides Sub CalculateSolution()

        'Set operation
        Operation = PossibleOperations.Division 'Simplify issues later

        'Alias numbers
        Dim value1 As Number = NumberGroup.Numbers(0) 'Divisor
        Dim value2 As Number = NumberGroup.Numbers(1) 'Dividend

        'Calculate value
        If value1.DecimalValue = 0 Then
            ' A zero divisor yields a quotient of 0 instead of raising a division error.
            NumberGroup.Solution.DecimalValue = 0
        Else
            ' A decimal remainder keeps the quotient, rounded to RoundAnswer places. Otherwise
            ' Decimal.Truncate drops the fraction toward zero. For example, 17 / 5 gives 3 and -7 / 2
            ' gives -3.
            If Remainder = "Decimal" Then
                ' Example: 1 / 8 = 0.125 with "2 Places" rounds the midpoint away from zero to
                ' 0.13.
                NumberGroup.Solution.DecimalValue = Decimal.Round(value2.DecimalValue / value1.DecimalValue, CInt(Val(RoundAnswer)), MidpointRounding.AwayFromZero)
            Else
                NumberGroup.Solution.DecimalValue = Decimal.Truncate(value2.DecimalValue / value1.DecimalValue)
            End If
        End If

        'Pass to solution
        NumberGroup.Solution.Currency = NumberGroup.Numbers(0).Currency
        ' Padding is off and the place count is taken from the computed quotient, so the displayed
        ' precision follows the value rather than a fixed count.
        NumberGroup.Solution.DecimalPadding = False
        NumberGroup.Solution.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(NumberGroup.Solution.DecimalValue)
        NumberGroup.Solution.SetFormatting()

    End Sub

    Public Overrides Function AcquireStringSolution() As String
        ' HiddenValue selects the hidden term: 0 is the dividend, 1 is the divisor, and anything
        ' else is the quotient.
        Select Case HiddenValue
            Case 0
                Return NumberGroup.Numbers(1).FormattedValue
            Case 1
                Return NumberGroup.Numbers(0).FormattedValue
            Case 2
                Return NumberGroup.Solution.FormattedValue
            Case Else
                Return NumberGroup.Solution.FormattedValue
        End Select
    End Function

    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        MyBase.RefreshStructureFormat(font, color, keyColor)
        ' The numbers are swapped here so the dividend goes on "value1" and the divisor on
        ' "value2". Widths are recomputed before the layout methods use them.
        Labels("value1").Text = NumberGroup.Numbers(1).FormattedValue
        Labels("value2").Text = NumberGroup.Numbers(0).FormattedValue
        Labels("value1").CalculateDimensions()
        Labels("value2").CalculateDimensions()
        ' In vertical form the operator text is cleared and the divider line takes the "division"
        ' style.
        If Orientation = OrientationEnumeration.Vertical Then
            Labels("operand").Text = String.Empty
            Lines("divider").Style = "division"
        End If
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        If Orientation = OrientationEnumeration.Vertical Then
            If FormWorkspace.AppSettings.VerticalDivisionFormat = 0 Then
                SetLocationLeftVertical(left)
            Else
                SetLocationLeftVerticalNonStandard(left)
            End If
        End If
    End Sub

    Private Sub SetLocationLeftVertical(ByVal left As Integer)

        Labels("value1").CalculateDimensions()
        Labels("value2").CalculateDimensions()
        Labels("answer").CalculateDimensions()

        ' The wider of dividend and quotient is right-aligned to the inner area's right edge, and
        ' the quotient ends where the dividend ends. Example: left 0, numbering width 20, inner
        ' width 100, dividend width 30 and quotient width 20 put the dividend at 90 and the
        ' quotient at 100.
        If (Labels("value1").Width >= Labels("answer").Width) Then
            Labels("value1").Left = left + ExerciseNumberingAreaWidth + Me.InnerWidth - Labels("value1").Width
            Labels("answer").Left = Labels("value1").Left + Labels("value1").Width - Labels("answer").Width
        Else
            Labels("answer").Left = left + ExerciseNumberingAreaWidth + Me.InnerWidth - Labels("answer").Width
            Labels("value1").Left = Labels("answer").Left
        End If
        ' The divisor sits left of the dividend with a 4-pixel gap, and the divider starts 2
        ' pixels before the dividend.
        Labels("value2").Left = Labels("value1").Left - Labels("value2").Width - 4

        'Reposition divider
        Lines("divider").X1 = Labels("value1").Left - 2
        Lines("divider").X2 = Labels("value1").Left + Labels("value1").Width

    End Sub

    Private Sub SetLocationLeftVerticalNonStandard(ByVal left As Integer)
        ' The dividend starts at the area's left edge, with the divisor 2 pixels to its right and
        ' the quotient under the divisor. These use the label widths as last computed.
        Labels("value1").Left = left + ExerciseNumberingAreaWidth
        Labels("value2").Left = Labels("value1").Left + Labels("value1").Width + 2
        Labels("answer").Left = Labels("value2").Left 'Original left alignment

        'Reposition divider
        Dim bottomNumberWidth As Integer
        ' The divider spans the wider of quotient and divisor so that it covers both rows.
        If Labels("answer").Width > Labels("value2").Width Then
            bottomNumberWidth = Labels("answer").Width
        Else
            bottomNumberWidth = Labels("value2").Width
        End If
        Lines("divider").X1 = Labels("value2").Left
        Lines("divider").X2 = Labels("value2").Left + bottomNumberWidth

    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        'Set top location
        If (Orientation = OrientationEnumeration.Vertical) Then
            If (FormWorkspace.AppSettings.VerticalDivisionFormat = 0) Then
                SetLocationTopVertical(top)
            Else
                SetLocationTopVerticalNonStandard(top)
            End If
        End If
    End Sub

    Private Sub SetLocationTopVertical(ByVal top As Integer)
        Dim tempTop As Integer
        With Labels("answer")
            ' The quotient takes the first row, and the divisor and dividend share the row below.
            ' The divider sits 1 pixel above the dividend, with arms at 80% and 10% of its height.
            tempTop = top
            .Top = top
            tempTop += .Height
        End With
        With Labels("value2") 'Divisor
            .Top = tempTop
        End With
        With Labels("value1") 'Dividend
            .Top = tempTop

        End With
        With Lines("divider")
            .Y1 = Labels("value1").Top - 1
            .Y2 = Labels("value1").Top - 1
            .ArmHeight = Labels("value1").Height * 0.8
            .ArmDepth = Labels("value1").Height * 0.1
        End With
    End Sub

    Private Sub SetLocationTopVerticalNonStandard(ByVal top As Integer)
        ' The dividend and divisor share the top row, and the quotient goes below with the divider
        ' 1 pixel above it.
        Labels("value1").Top = top
        Labels("value2").Top = top
        Labels("answer").Top = top + Labels("value2").Height
        With Lines("divider")
            .Y1 = Labels("answer").Top - 1
            .Y2 = Labels("answer").Top - 1
            .ArmHeight = Labels("value2").Height * 0.8
        End With
    End Sub

    Public Overrides Function Edit() As Boolean

        'Create editor object
        Using Editor As New BasicDivisionEditor
        Editor.GroupBox1.Text = ExerciseNumber.Text

        'Populate textboxes
        Dim i As Integer = 1
        Dim originalValue As Decimal

        ' The mapping is reversed: Numbers(0), the divisor, goes into TextBoxArray(1), and
        ' Numbers(1), the dividend, goes into TextBoxArray(0), as i counts down from 1.
        For x = 0 To NumberGroup.Numbers.Count - 1
            Editor.TextBoxArray(i).Text = NumberGroup.Numbers(x).DecimalValue
            Editor.TextBoxArray(i).Enabled = True
            i -= 1
        Next

        'Show form
        Dim Result As DialogResult = Editor.ShowDialog()

        'Process results on OK
        If (Result = DialogResult.OK) Then
            'Return to origin
            i = 1
            'Process values
            For x = 0 To NumberGroup.Numbers.Count - 1
                If Editor.TextBoxArray(x).Text <> String.Empty Then
                    ' The implicit string-to-Decimal conversion relies on the editor's closing
                    ' validation having accepted the text. Here i walks the boxes in reverse so
                    ' each number gets back its own box.
                    originalValue = Editor.TextBoxArray(i).Text
                    i -= 1
                    NumberGroup.Numbers(x).DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(originalValue)
                    NumberGroup.Numbers(x).GeneratedValue = Utilities.RemoveDecimals(originalValue)
                Else
                    NumberGroup.Numbers(x).GeneratedValue = 0
                End If
                ' ModifiedValue is reset to the new GeneratedValue before formatting so that both
                ' agree after an edit.
                NumberGroup.Numbers(x).ModifiedValue = NumberGroup.Numbers(x).GeneratedValue
                NumberGroup.Numbers(x).SetDecimalFormatting()
            Next

            'Recalculate
            CalculateSolution()

            Return True
        Else
            Return False
        End If
        End Using

    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone makes a shallow copy, which is then passed to the Clone overload that
        ' takes an object.
        Dim e = DirectCast(Me.MemberwiseClone(), BasicDivisionExercise)
        e = DirectCast(Me.Clone(e), BasicDivisionExercise)
        Return e
    End Function

#End Region

End Class
