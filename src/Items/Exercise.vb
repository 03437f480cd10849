Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Enumerations

Namespace Items

    ''' <summary>
    ''' Base of every exercise of an exercise set. The exercise number sits right-aligned in the
    ''' numbering width at the left; the exercise itself starts ExerciseNumberingAreaWidth to the
    ''' right of Left. InnerHeight is the item's Height and OuterWidth its Width.
    ''' </summary>
    Public MustInherit Class Exercise
        Inherits Item

#Region " Properties "

        Public Property ExerciseNumber As New XLabel
        Public Property ExerciseIndex As Integer
        Public Property Name As String = String.Empty
        Public Property Orientation As OrientationEnumeration
        Public Property Font As Font
        Public Property Color As Color = Color.Black
        Public Property KeyColor As Color = Color.Red

        ''' <summary> Width of the exercise number's column. </summary>
        Public Property ExerciseNumberingWidth As Integer
        ''' <summary> Width of the number column plus the gap before the exercise. </summary>
        Public Property ExerciseNumberingAreaWidth As Integer

        Public Property InnerLeft As Integer
        Public Property InnerWidth As Integer
        Public Property InnerWidthSansAnswer As Integer
        Public Property AnswerLineWidth As Integer
        Public Property CurrencyAlignmentFactor As Integer

        Public Property InnerHeight As Integer
            Get
                Return Me.Height
            End Get
            Set(value As Integer)
                Me.Height = value
            End Set
        End Property

        Public Property OuterWidth As Integer
            Get
                Return Me.Width
            End Get
            Set(value As Integer)
                Me.Width = value
            End Set
        End Property

#End Region

        Protected Sub New()
            MyBase.New()
            Me.ItemType = ItemTypeEnumeration.Exercise
            Me.Visible = True
            ExerciseNumber.Alignment = StringAlignment.Far
        End Sub

#Region " Exercise number "

        Public Sub RefreshExerciseNumber(font As Font, color As Color)
            Dim numberRight As Integer = ExerciseNumber.Left + ExerciseNumber.Width
            ExerciseNumber.Font = font
            ExerciseNumber.Color = color
            ExerciseNumber.CalculateDimensions()
            ExerciseNumber.Left = numberRight - ExerciseNumber.Width
        End Sub

        ''' <summary>
        ''' Sets the number's text; circle draws it in a circle (Circle numbering style). The number
        ''' keeps its right edge, so it stays beside an exercise that was placed before.
        ''' </summary>
        Public Sub SetExerciseNumberLabel(text As String, circle As Boolean)
            Dim numberRight As Integer = ExerciseNumber.Left + ExerciseNumber.Width
            ExerciseNumber.Text = text
            ExerciseNumber.DrawCircle = circle
            ExerciseNumber.CalculateDimensions()
            ExerciseNumber.Left = numberRight - ExerciseNumber.Width
        End Sub

#End Region

#Region " Overridable members "

        Public Overridable Sub CalculateSolution()
        End Sub

        Public Overridable Sub CalculateDimensions()
        End Sub

        ''' <summary> Lays the exercise out again for a new width (answer columns, currency units). </summary>
        Public Overridable Sub ReCalculateDimensions(newWidth As Integer)
        End Sub

        Public Overridable Sub ApplyKeyColorChange(keyColor As Color)
            Me.KeyColor = keyColor
        End Sub

        Public Overridable Sub SetAnswerLineOptions(answerLineOptions As Properties.Common.AnswerLineProperties)
        End Sub

        Public Overridable Function AcquireStringSolution() As String
            Return String.Empty
        End Function

        Public Overridable Function AcquireDecimalSolution() As Decimal
            Return 0D
        End Function

        Public Overridable Function AcquireAnswerLabelWidth() As Integer
            Return 0
        End Function

        ''' <summary> Nothing means the answer block shows the string solution, not an image. </summary>
        Public Overridable Function AcquireImageSolutionSize() As CumulativeAnswerBlockSizingInfo
            Return Nothing
        End Function

        Public Overridable Sub AcquireImageSolution(myGraphics As Graphics)
        End Sub

        Public Overridable Function AcquireOriginalImageSolution() As Image
            Return Nothing
        End Function

#End Region

#Region " Location "

        Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
            Me.Left = left
            Me.InnerLeft = left + ExerciseNumberingAreaWidth
            ExerciseNumber.Left = left + ExerciseNumberingWidth - ExerciseNumber.Width
        End Sub

        Public Overrides Sub SetLocationTop(top As Integer)
            Me.Top = top
            ExerciseNumber.Top = top
        End Sub

        Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
            Me.Left += leftAdjustment
            ExerciseNumber.Left += leftAdjustment
        End Sub

        Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
            Me.Top += topAdjustment
            ExerciseNumber.Top += topAdjustment
        End Sub

#End Region

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing AndAlso ExerciseNumber IsNot Nothing Then ExerciseNumber.Dispose()
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace
