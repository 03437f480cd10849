Option Explicit On
Option Strict On
Imports System.Globalization
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.MyMath

''' <summary>
''' Inherits from the exercise class
''' This class contains methods that are specific to the Division with remainders type exercises
''' </summary>
''' <remarks></remarks>
Public Class AdvancedDivisionRemaindersExercise
    Inherits AdvancedOperationsExercise

#Region "Constructors"

    Public Sub New(ByVal numberGroup As NumberGroup)
        MyBase.New(numberGroup)
    End Sub

#End Region

#Region "Calculation Functions"

    ''' <summary>
    ''' Quotient is truncated toward zero and the remainder keeps the dividend's sign, e.g. 17 / 5
    ''' gives 3 R2 and -17 / 5 gives -3 R-2. A zero divisor yields quotient 0, so the remainder
    ''' equals the dividend.
    ''' </summary>
    Public Overrides Sub CalculateSolution()

        Dim dividend As Number = Me.NumberGroup.Numbers(0I)
        Dim divisor As Number = Me.NumberGroup.Numbers(1I)

        If divisor.DecimalValue = 0D Then
            Me.NumberGroup.Solution.DecimalValue = 0D
        Else
            Me.NumberGroup.Solution.DecimalValue = Decimal.Truncate(dividend.DecimalValue / divisor.DecimalValue)
        End If

        Dim remainder As Decimal = dividend.DecimalValue - Me.NumberGroup.Solution.DecimalValue * divisor.DecimalValue

        ' Formatting is set first so the remainder suffix is appended to the formatted quotient.
        Me.NumberGroup.Solution.SetFormatting()

        ' Only the dividend decides whether the remainder is shown as currency.
        If Me.NumberGroup.Numbers(0I).Currency = False Then

            Me.NumberGroup.Solution.FormattedValue += " R" & remainder.ToString(CultureInfo.CurrentCulture)
        Else

            ' Currency values are held in cents (Edit scales them to hundredths), so 250 becomes
            ' 2.50 here. The Double product is converted back to Decimal.
            remainder = CDec(remainder * 0.01)
            Me.NumberGroup.Solution.FormattedValue += " R" & remainder.ToString("C2", CultureInfo.CurrentCulture)
        End If
    End Sub

#End Region

#Region "Structure Functions"

    ''' <summary>
    ''' Labels and lines are cleared and rebuilt for the orientation. This must run before
    ''' RefreshStructureFormat, which looks labels up by key.
    ''' </summary>
    Public Overrides Sub CreateStructure(ByVal orientation As Enumerations.OrientationEnumeration)

        Me.Orientation = orientation
        Me.Labels.Clear()
        Me.Lines.Clear()

        If Me.Orientation = Enumerations.OrientationEnumeration.Vertical Then

            '' create a new format
            CreateNewStructureVertical()
        Else

            '' create a new format
            CreateNewStructureHorizontal()
        End If
    End Sub

    ''' <summary>
    ''' Vertical has no operand or equals labels, which is why RefreshStructureFormat sets them only
    ''' in horizontal mode.
    ''' </summary>
    Private Sub CreateNewStructureVertical()
        '' create however much bare expression is necessary
        '' allocate Labels and Lines to this structure

#Region "Create the labels"

        Dim label As XLabel = Nothing

        '' divisor
        label = New XLabel
        label.Alignment = StringAlignment.Far
        Me.Labels.Add(label, "divisor", "number")

        '' dividend
        label = New XLabel
        label.Alignment = StringAlignment.Far
        Me.Labels.Add(label, "dividend", "number")

        '' answer
        label = New XLabel
        label.Alignment = StringAlignment.Far
        Me.Labels.Add(label, "answer")

#End Region

#Region "Create the lines"

        '' create the divider
        Dim line As New XLine
        line.Style = "division"
        Me.Lines.Add(line, "divider")

#End Region

    End Sub

    Private Sub CreateNewStructureHorizontal()

#Region "Create the labels"

        Dim label As XLabel = Nothing

        '' dividend
        label = New XLabel
        label.Alignment = StringAlignment.Far
        Me.Labels.Add(label, "dividend", "number")

        '' operand
        label = New XLabel
        label.Alignment = StringAlignment.Far
        Me.Labels.Add(label, "operand")

        '' divisor
        label = New XLabel
        label.Alignment = StringAlignment.Far
        Me.Labels.Add(label, "divisor", "number")

        '' equals
        label = New XLabel
        label.Alignment = StringAlignment.Far
        Me.Labels.Add(label, "equals")

        '' answer
        label = New XLabel
        label.Alignment = StringAlignment.Far
        Me.Labels.Add(label, "answer")

#End Region

#Region "Create the lines"

        '' create the answer line
        Dim line As New XLine
        Me.Lines.Add(line, "answerLine")

#End Region

    End Sub

    ''' <summary>
    ''' The divisor text comes from Numbers(1) and the dividend from Numbers(0). Only the answer
    ''' uses keyColor. Label sizes are measured here, so this must precede CalculateDimensions.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

        Dim i As Int32

#Region "Refresh Labels"

        Dim label As XLabel = Nothing

        '' divisor
        label = Me.Labels("divisor")
        label.Text = Me.NumberGroup.Numbers(1I).FormattedValue
        i += 1I
        label.Font = font
        label.Color = color
        label.CalculateDimensions()

        '' dividend
        label = Me.Labels("dividend")
        label.Text = Me.NumberGroup.Numbers(0I).FormattedValue
        i += 1I
        label.Font = font
        label.Color = color
        label.CalculateDimensions()

        If Me.Orientation = Enumerations.OrientationEnumeration.Horizontal Then

            '' operand
            label = Me.Labels("operand")
            label.Text = Utilities.GetHorizontalDivisionFormat()
            label.Font = font
            label.Color = color
            label.CalculateDimensions()

            '' equals
            label = Me.Labels("equals")
            label.Text = My.Resources.SymbolEquivalent
            label.Font = font
            label.Color = color
            label.CalculateDimensions()
        End If

        '' answer
        label = Me.Labels("answer")
        label.Text = Me.NumberGroup.Solution.FormattedValue
        label.Font = font
        label.Color = keyColor
        label.CalculateDimensions()

#End Region

#Region "Refresh Lines"

        '' all "divider" and "answer lines" are the same

        Dim line As XLine = Nothing

        '' divider, answer line
        For Each line In Me.Lines
            line.Color = color
        Next

#End Region

    End Sub

    ''' <summary>
    ''' Only the answer label takes the key color; lines keep the plain color.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)

        '' only change the lines and labels that are concerned with keyNumbers

        '' change the color of the answer labels/numbers and lines
        Me.Labels("answer").Color = keyColor
    End Sub

    Public Overrides Sub CalculateDimensions()

        '' calculate the width of inner structure
        If Me.Orientation = Enumerations.OrientationEnumeration.Vertical Then

            CalculateInnerWidthVertical()

            '' calculate the height of inner structure
            CalculateInnerHeightVertical()
        Else

            CalculateInnerWidthHorizontal()

            '' calculate the height of inner structure
            CalculateInnerHeightHorizontal()
        End If
    End Sub

    ''' <summary>
    ''' The wider of dividend and answer, plus the divisor and a 4 pixel gap. For example, 40, 30
    ''' and 20 give 64.
    ''' </summary>
    Private Sub CalculateInnerWidthVertical()

        '' the width of the widest label in the structure

        Dim i As Int32 = 0I

        '' amend inner width as necessary
        If Me.Labels("dividend").Width >= Me.Labels("answer").Width Then

            i = Me.Labels("dividend").Width
        Else

            i = Me.Labels("answer").Width
        End If

        '' add in the width of the divisor
        i += Me.Labels("divisor").Width + 4I
        If My.Forms.FormWorkspace.AppSettings.VerticalDivisionFormat <> Enumerations.VerticalDivisionFormatEnum.VerticalDivisionFormat_Standard Then i = Me.Labels("dividend").Width + 2I + Math.Max(Me.Labels("divisor").Width, Me.Labels("answer").Width)

        '' assign value
        Me.InnerWidth = i
        Me.OuterWidth = i + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Sums every label plus a 2 pixel gap each. Five labels of 30, 10, 20, 10 and 30 give 110.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()

        Dim width As Int32 = 0I
        Dim i As Int32 = 0I

        '' width of label + 2
        For i = 0I To Me.Labels.Count - 1I

            width += Me.Labels(i).Width
            width += 2I
        Next

        '' assign value
        Me.InnerWidth = width
        Me.OuterWidth = width + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' The answer row plus the dividend row, with a 2 pixel gap.
    ''' </summary>
    Private Sub CalculateInnerHeightVertical()

        '' based on the primary (two-operand) labels of the exercise
        Dim i As Int32 = 0I

        '' the height of all labels plus the standard gap between all labels
        i = Me.Labels("answer").Height + Me.Labels("dividend").Height + 2

        '' assign height measurement
        Me.InnerHeight = i
    End Sub

    Private Sub CalculateInnerHeightHorizontal()

        '' based on the primary (two-operand) labels of the exercise
        Dim i As Int32 = 0I

        '' just get the height of one label
        i = Me.Labels("answer").Height

        '' assign height measurement
        Me.InnerHeight = i
    End Sub

    ''' <summary>
    ''' Vertical layout follows the global VerticalDivisionFormat setting. SetLocationTop branches
    ''' on the same setting, so the two must stay in step.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Int32, _
                                         ByVal columnWidth As Int32)

        MyBase.SetLocationLeft(left, columnWidth)

        If Me.Orientation = Enumerations.OrientationEnumeration.Vertical Then
            If My.Forms.FormWorkspace.AppSettings.VerticalDivisionFormat = Enumerations.VerticalDivisionFormatEnum.VerticalDivisionFormat_Standard Then
                SetLocationLeftVertical(left)
            Else
                SetLocationLeftVerticalNonStandard(left)
            End If
        Else
            SetLocationLeftHorizontal(left, columnWidth)
        End If
    End Sub

    ''' <summary>
    ''' Dividend and answer share a left edge, with the wider one right-justified in the inner
    ''' width. The divisor sits 4 pixels to the left, the same gap CalculateInnerWidthVertical
    ''' allows.
    ''' </summary>
    Private Sub SetLocationLeftVertical(ByVal left As Int32)

        Dim label As XLabel = Nothing

        '' dividend
        '' answer
        If Me.Labels("dividend").Width >= Me.Labels("answer").Width Then

            '' dividend
            '' right justified
            label = Me.Labels("dividend")
            label.Left = left + ExerciseNumberingAreaWidth + _
                               Me.InnerWidth - label.Width

            '' put the answer directly in line with the dividend
            label = Me.Labels("answer")
            label.Left = Me.Labels("dividend").Left
        Else

            '' answer
            '' right justified
            label = Me.Labels("answer")
            label.Left = left + ExerciseNumberingAreaWidth + _
                               Me.InnerWidth - label.Width

            '' put the dividend directly in line with the answer
            label = Me.Labels("dividend")
            label.Left = Me.Labels("answer").Left
        End If

        '' divisor
        label = Me.Labels("divisor")
        label.Left = Me.Labels("dividend").Left - label.Width - 4I

        '' set the position of the divider line
        Me.Lines("divider").X1 = Me.Labels("dividend").Left - 2I
        ' The divider runs from 2 pixels left of the dividend to its right edge.
        Me.Lines("divider").X2 = Me.Labels("dividend").Left + Me.Labels("dividend").Width
    End Sub

    ''' <summary>
    ''' Dividend at the left, divisor 2 pixels to its right, answer under the divisor. The divider
    ''' spans the wider of divisor and answer.
    ''' </summary>
    Private Sub SetLocationLeftVerticalNonStandard(ByVal left As Int32)

        '' nonstandard

        '' the "maximum length of (maxLengthDecimals )" column
        ''
        '' [0] = "dividend (maxLengthDecimals)"
        '' .........[1] = "divisor (maxLengthDecimals)"
        '' [2] = "answer (maxLengthDecimals)"

        Me.Labels("dividend").Left = left + ExerciseNumberingAreaWidth
        Me.Labels("divisor").Left = Me.Labels("dividend").Left + Me.Labels("dividend").Width + 2I
        Me.Labels("answer").Left = Me.Labels("divisor").Left

        Dim width As Int32 = 0I
        If Me.Labels("answer").Width > Me.Labels("divisor").Width Then
            width = Me.Labels("answer").Width
        Else
            width = Me.Labels("divisor").Width
        End If

        Me.Lines("divider").X1 = Me.Labels("divisor").Left
        Me.Lines("divider").X2 = Me.Labels("divisor").Left + width
    End Sub

    Private Sub SetLocationLeftHorizontal(ByVal left As Int32, _
                                          ByVal columnWidth As Int32)

        '' space at the left of the column
        Dim location As Int32 = left + ExerciseNumberingAreaWidth

        Dim label As XLabel = Nothing
        '' dividend
        label = Me.Labels("dividend")
        label.Left = location
        location += label.Width + 2I

        '' operand
        label = Me.Labels("operand")
        label.Left = location
        location += label.Width + 2I

        '' divisor
        label = Me.Labels("divisor")
        label.Left = location
        location += label.Width + 2I

        '' equals
        label = Me.Labels("equals")
        label.Left = location
        location += label.Width + 2I

        '' answer
        label = Me.Labels("answer")
        label.Left = location
        location += label.Width + 2I

        '' set the position of the answer lines
        Me.Lines("answerLine").X1 = Me.Labels("answer").Left
        ' The answer line runs to the right edge of the column, not just under the answer text.
        Me.Lines("answerLine").X2 = left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Int32)

        MyBase.SetLocationTop(top)

        If Me.Orientation = Enumerations.OrientationEnumeration.Vertical Then
            If My.Forms.FormWorkspace.AppSettings.VerticalDivisionFormat = Enumerations.VerticalDivisionFormatEnum.VerticalDivisionFormat_Standard Then
                SetLocationTopVertical(top)
            Else
                SetLocationTopVerticalNonStandard(top)
            End If
        Else
            SetLocationTopHorizontal(top)
        End If


    End Sub

    ''' <summary>
    ''' The answer row sits on top, and the divisor and dividend sit one answer height lower.
    ''' </summary>
    Private Sub SetLocationTopVertical(ByVal top As Int32)

        Dim location As Int32 = top

        Dim label As XLabel = Nothing

        '' answer
        label = Me.Labels("answer")
        label.Top = Me.Top
        location += label.Height

        '' divisor
        '' dividend
        label = Me.Labels("divisor")
        label.Top = location

        label = Me.Labels("dividend")
        label.Top = location

        '' set the position of the divider line
        Me.Lines("divider").Y1 = Me.Labels("dividend").Top - 1I
        Me.Lines("divider").Y2 = Me.Labels("dividend").Top - 1I
        ' Bracket proportions come from the dividend's height: a height of 20 gives an arm height
        ' of 16 and a depth of 2.
        Me.Lines("divider").ArmHeight = CInt(Me.Labels("dividend").Height * 0.8)
        Me.Lines("divider").ArmDepth = CInt(Me.Labels("dividend").Height * 0.1)
    End Sub

    ''' <summary>
    ''' Dividend and divisor share the top row and the answer sits below the divisor. The divider
    ''' lies 1 pixel above the answer, with an arm 80% of the divisor's height.
    ''' </summary>
    Private Sub SetLocationTopVerticalNonStandard(ByVal top As Int32)

        '' nonstandard

        '' the "maximum length of (maxLengthDecimals )" column
        ''
        '' [0] = "dividend (maxLengthDecimals)"
        '' .........[1] = "divisor (maxLengthDecimals)"
        '' [2] = "answer (maxLengthDecimals)"

        Me.Labels("dividend").Top = top
        Me.Labels("divisor").Top = top
        Me.Labels("answer").Top = top + Me.Labels("divisor").Height

        '' set the position of the divider line
        Me.Lines("divider").Y1 = Me.Labels("answer").Top - 1I
        Me.Lines("divider").Y2 = Me.Labels("answer").Top - 1I
        Me.Lines("divider").ArmHeight = CInt(Me.Labels("divisor").Height * 0.8)
    End Sub

    ''' <summary>
    ''' All labels share one top, and the answer line lies along the answer's bottom edge.
    ''' </summary>
    Private Sub SetLocationTopHorizontal(ByVal top As Int32)

        Dim label As XLabel = Nothing

        '' apply top (in workspace) coordinate to struture and all components
        Me.Top = top
        For Each label In Me.Labels
            label.Top = top
        Next

        '' set the position of the answer line
        Me.Lines("answerLine").Y1 = Me.Labels("answer").Top + Me.Labels("answer").Height
        Me.Lines("answerLine").Y2 = Me.Labels("answer").Top + Me.Labels("answer").Height
    End Sub

#End Region

#Region "Editing Functions"

    ''' <summary>
    ''' Fills the dialog from each number's DecimalValue and enables only the boxes that have a
    ''' number. Returns True only on OK, after the numbers are rewritten and the solution
    ''' recomputed.
    ''' </summary>
    Public Overrides Function Edit() As Boolean

        Using myEditor As New AdvancedDivisionEditor
        myEditor.GroupBox1.Text = MyBase.ExerciseNumber.Text

        '' set edit boxes
        Dim number As Number = Nothing

        Dim index As Int32 = 0I
        For Each number In Me.NumberGroup.Numbers
            myEditor.TextBoxArray(index).Text = CStr(number.DecimalValue)
            myEditor.TextBoxArray(index).Enabled = True
            index += 1I
        Next

        '' show editor
        Dim result As DialogResult = myEditor.ShowDialog()

        '' set up method variables
        Dim variableDecimal As Decimal

        If result = Windows.Forms.DialogResult.OK Then

            index = 0I

            For Each number In Me.NumberGroup.Numbers

                '' transfer edit box contents into equations
                If myEditor.TextBoxArray(index).Text <> String.Empty Then

                    variableDecimal = CDec(myEditor.TextBoxArray(index).Text)
                    If number.Currency Then variableDecimal = Math.Round(variableDecimal, 2, MidpointRounding.AwayFromZero)

                    number.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(variableDecimal)

                    '' treat difference if currency
                    If number.Currency = True Then

                        '' convert any part dollar measurement into cents for equations
                        If number.DecimalPlaces = 1I Then
                            ' One decimal place means tenths of a dollar: 2.5 becomes 25 cents.
                            variableDecimal *= 10D
                        End If

                        '' same process if measurement is in whole dollars
                        If number.DecimalPlaces = 0I Then
                            ' Whole dollars: 3 becomes 300 cents. Two places are already cents and
                            ' stay as they are.
                            variableDecimal *= 100D
                        End If

                        '' make it 2 so that the next step will treat it as hundredths 
                        '' (dollars and cents)
                        number.DecimalPlaces = 2I
                    End If

                    '' set GV
                    number.GeneratedValue = Utilities.RemoveDecimals(variableDecimal)

                Else

                    '' set generated values at zero
                    number.GeneratedValue = 0L
                End If

                '' set mv
                number.ModifiedValue = CDec(number.GeneratedValue)

                '' populate number with proper formatting
                number.SetDecimalFormatting()

                index += 1I
            Next

            '' calculate the solution
            CalculateSolution()

            Return True
        Else
            Return False
        End If
        End Using
    End Function

    ''' <summary>
    ''' MemberwiseClone copies fields shallowly. Deeper copying is left to the Clone overload that
    ''' takes the copy.
    ''' </summary>
    Public Overrides Function Clone() As Object

        '' create a facsimile of this object

        '' clone 'me'
        Dim clonedDivisionExercise As AdvancedDivisionRemaindersExercise = Nothing
        clonedDivisionExercise = CType(Me.MemberwiseClone, AdvancedDivisionRemaindersExercise)

        '' call the base class clone
        clonedDivisionExercise = CType(Clone(clonedDivisionExercise), AdvancedDivisionRemaindersExercise)

        Return clonedDivisionExercise
    End Function

#End Region

End Class
