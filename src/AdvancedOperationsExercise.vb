' Holds one number group plus keyed collections of labels and lines, and gives them a common
' layout, drawing, solution and XML behaviour. The group is set by the parameterized constructor
' or by AddNumberGroup; the parameterless constructor leaves it Nothing, so that step must come
' before reading a solution, writing XML or cloning. Moving the exercise shifts every label and
' both ends of every line by the same amount. Drawing hides the label keyed "answer" unless a key
' is requested. Derived classes fill the collections and format them through
' RefreshStructureFormat.
Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Properties.Common
Imports ZallaLor.MathResourceStudio7.Items
Imports System.Globalization
Imports System.Xml

Public MustInherit Class AdvancedOperationsExercise : Inherits Exercise

    ''' <summary>
    ''' Stays Nothing after the parameterless constructor until AddNumberGroup is called;
    ''' AcquireStringSolution, AcquireDecimalSolution, WriteXml and Clone all dereference it.
    ''' </summary>
    Private _numberGroup As NumberGroup
    Public ReadOnly Property NumberGroup As NumberGroup
        Get
            Return _numberGroup
        End Get
    End Property

    ''' <summary>
    ''' Created at declaration, so it is non-null under either constructor; Clone replaces the
    ''' copy's instance with a cloned collection.
    ''' </summary>
    Private _lines As XLineCollection = New XLineCollection
    Public ReadOnly Property Lines As XLineCollection
        Get
            Return _lines
        End Get
    End Property

    Private _labels As XLabelCollection = New XLabelCollection
    Public ReadOnly Property Labels As XLabelCollection
        Get
            Return _labels
        End Get
    End Property

    Public MustOverride Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

    Protected Sub New()

    End Sub

    Protected Sub New(ByVal numberGroup As NumberGroup)
        _numberGroup = numberGroup
    End Sub

    Public Sub AddNumberGroup(numberGroup As NumberGroup)
        _numberGroup = numberGroup
    End Sub

    ''' <summary>
    ''' Assumes a label keyed "answer" is present in Labels.
    ''' </summary>
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return Labels("answer").Width
    End Function

    ''' <summary>
    ''' SetAnswerLineOptions method accepts an AnswerLineOptions object as input
    ''' and updates MyAnswerLine's Visible, Color, DashSTyle, and Width properties.
    ''' </summary>
    ''' <param name="answerLineOptions">An AnswerLineOptions object containing Answer Line formatting details to be applied.</param>
    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As AnswerLineProperties)
        Try
            ' A NullReferenceException raised while looking up or updating the line is caught and
            ' ignored, so the line keeps its previous settings.
            If Lines.Contains(Lines("answerLine")) Then
                ' some exercises do not have answer lines
                Lines("answerLine").Visible = answerLineOptions.MyAnswerLineVisibility
                Lines("answerLine").Color = answerLineOptions.MyAnswerLineColor
                Lines("answerLine").DashStyle = answerLineOptions.MyAnswerLineDashStyle
                Lines("answerLine").Width = answerLineOptions.MyAnswerLineWidth
            End If

        Catch ex As NullReferenceException

        End Try

    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        ' Labels move by their Left edge. Lines move both X1 and X2, so their length and slope are
        ' kept: X1=10, X2=60 with an adjustment of 5 become 15 and 65.
        For Each label In Labels
            label.Left += leftAdjustment
        Next
        For Each line In Lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        ' The base class moves the exercise itself, then labels and line endpoints follow by the
        ' same amount, so the parts keep their positions relative to each other.
        MyBase.AdjustLocationTop(topAdjustment)
        For Each label In Labels
            label.Top += topAdjustment
        Next
        For Each line In Lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
    End Sub

    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        ' The exercise number is drawn first, then the labels, then the visible lines, so lines
        ' paint over the labels.
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        For Each label In Labels
            If label.Key = "answer" Then
                ' Draw answers for key only if user has requested it.
                If drawKey Then
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next
        For Each line In Lines
            ' Draw field borders only if user has requested it.
            If line.Visible Then
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
    End Sub

    Public Overrides Function AcquireStringSolution() As String
        Return NumberGroup.Solution.FormattedValue
    End Function

    Public Overrides Function AcquireDecimalSolution() As Decimal
        Return NumberGroup.Solution.DecimalValue
    End Function

    ''' <summary>
    ''' Writes an exercise element with one number element per number, holding its value,
    ''' its decimal places and the operation.
    ''' Must capture all objects required to reconstruct object in memory.
    ''' </summary>
    ''' <returns>XmlWriter</returns>
    Public Overrides Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
        If (writer IsNot Nothing) Then
            writer.WriteStartElement("exercise")
            ' One number element per number. Each element repeats the group's single operation.
            ' The value and the decimal places are written with the invariant culture, so the
            ' output uses a period as the decimal separator whatever the locale.
            For i = 0 To NumberGroup.Numbers.Count - 1
                writer.WriteStartElement("number")
                writer.WriteAttributeString("value", NumberGroup.Numbers(i).GeneratedValue.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("decimalPlaces", NumberGroup.Numbers(i).DecimalPlaces.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("operation", NumberGroup.Operation)
                writer.WriteEndElement()
            Next
            writer.WriteEndElement()
        End If
        ' The writer is returned unchanged. If it is Nothing, nothing is written and Nothing comes
        ' back.
        Return writer
    End Function

    ''' <summary>
    ''' Fills a caller-supplied instance, needed because this class is abstract, and returns that
    ''' same instance. Labels, lines, the number group and the exercise number are each taken from
    ''' their own Clone, so later changes to those fields on either object do not affect the other.
    ''' </summary>
    Public Overloads Function Clone(ByVal clonedExercise As AdvancedOperationsExercise) As AdvancedOperationsExercise
        If clonedExercise Is Nothing Then
            Throw New ArgumentNullException("clonedExercise")
        End If
        clonedExercise._labels = DirectCast(_labels.Clone, XLabelCollection)
        clonedExercise._lines = DirectCast(_lines.Clone, XLineCollection)
        clonedExercise._numberGroup = DirectCast(NumberGroup.Clone, NumberGroup)
        clonedExercise.ExerciseNumber = DirectCast(ExerciseNumber.Clone, XLabel)
        Return clonedExercise
    End Function

End Class
