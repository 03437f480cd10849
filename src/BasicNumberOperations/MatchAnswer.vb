' Lays out and draws one answer entry of a matching exercise: an optional letter, an equals sign
' and the formatted solution, with a small filled dot where a connecting line can attach. Callers
' build the three keyed labels with CreateStructure, then call RefreshStructureFormat to set their
' text and font, then CalculateDimensions to measure, then SetLocationLeft and SetLocationTop to
' place them. SetLocationTop reads the height, so it only centres the dot correctly after
' CalculateDimensions. Later moves go through the Adjust methods, which shift the labels and the
' connection point together. MatchingOptions decides whether the letter and equals labels count in
' width, placement and drawing.
Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.MyMath

Namespace BasicNumberOperations
Public Class MatchAnswer

#Region "Fields"

    ''' <summary>
    ''' Holds labels keyed "answerLetter", "equals" and "answer", which other methods look up by
    ''' key, so CreateStructure must run before them.
    ''' </summary>
    Private _labels As New XLabelCollection
    Private _operationValues As New OperationValues

    Private _left As Integer
    Private _top As Integer

    Private _color As Color = Color.Black

    Private _width As Integer
    Private _height As Integer
    ''' <summary>
    ''' Dot centre and line attachment point, moved in step with _left and _top.
    ''' </summary>
    Private _connectionPoint As New Point()
    Private _matchingOptions As MatchingEnumeration

#End Region

#Region "Properties"

    Public Property Width() As Integer
        Get
            Return Me._width
        End Get
        Set(ByVal value As Integer)
            Me._width = value
        End Set
    End Property

    Public Property Height() As Integer
        Get
            Return Me._height
        End Get
        Set(ByVal value As Integer)
            Me._height = value
        End Set
    End Property

    Public Property ConnectionPoint() As Point
        Get
            Return Me._connectionPoint
        End Get
        Set(ByVal value As Point)
            Me._connectionPoint = value
        End Set
    End Property

    Public Property MatchingOptions() As MatchingEnumeration
        Get
            Return Me._matchingOptions
        End Get
        Set(ByVal value As MatchingEnumeration)
            Me._matchingOptions = value
        End Set
    End Property

#End Region

#Region "Methods"

    Public Sub New(ByVal operationValues As OperationValues)
        Me._operationValues = operationValues
    End Sub
    Public Sub CreateStructure()

        ' Clearing first lets CreateStructure run again without adding duplicate keys.
        Me._labels.Clear()

        Dim label As New XLabel
        label.Alignment = StringAlignment.Near
        Me._labels.Add(label, "answerLetter")

        label = New XLabel
        label.Alignment = StringAlignment.Near
        Me._labels.Add(label, "equals")

        label = New XLabel
        label.Alignment = StringAlignment.Near
        Me._labels.Add(label, "answer")

    End Sub
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color)

        Me._color = color

        'Flow items
        For Each label As XLabel In Me._labels

            ' The key picks each label's text, and the solution is formatted for the current
            ' culture.
            Select Case label.Key
                Case "answerLetter"
                    label.Text = Me._operationValues.MatchLetter
                Case "equals"
                    label.Text = My.Resources.SymbolEquivalent
                Case "answer"
                    label.Text = Utilities.NumberToCurrentCultureFormat(Me._operationValues.Solution)
            End Select

            label.Font = font
            label.Color = color
            ' Each label measures itself here, and CalculateDimensions of this class sums those
            ' sizes.
            label.CalculateDimensions()

        Next

    End Sub
    Public Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub
    Private Sub CalculateInnerWidthHorizontal()

        Dim width As Integer
        For Each label As XLabel In Me._labels
            ' In Lines mode the letter and equals labels are hidden, so their widths are left out.
            If Not (Me.MatchingOptions = MatchingEnumeration.Lines AndAlso (label.Key = "answerLetter" OrElse label.Key = "equals")) Then
                width += label.Width
            End If
        Next

        ' Adds 12 for the dot margin, matching the offset in SetLocationLeft; for example, label
        ' widths 20, 10 and 30 outside Lines mode give 72.
        Me._width = width + 12

    End Sub
    Private Sub CalculateInnerHeightHorizontal()

        ' Height comes only from the answer label, which is laid out in every mode.
        Me._height = Me._labels("answer").Height

    End Sub
    Public Sub SetLocationLeft(ByVal leftAlign As Integer)

        Me._left = leftAlign

        ' Labels start 12 right of the edge, clear of the 6-wide dot that spans _left to _left+6.
        Dim left As Integer = leftAlign + 12

        ' Only these two modes place the letter and equals labels; in other modes the answer sits
        ' at leftAlign+12.
        If Me.MatchingOptions = MatchingEnumeration.Letters Or MatchingOptions = MatchingEnumeration.LettersAndLines Then

            Me._labels("answerLetter").Left = left
            left += Me._labels("answerLetter").Width

            Me._labels("equals").Left = left
            left += Me._labels("equals").Width

        End If

        Me._labels("answer").Left = left

        Me._connectionPoint.X = Me._left + 3

    End Sub
    Public Sub SetLocationTop(ByVal top As Integer)

        Me._top = top

        For Each label As XLabel In Me._labels
            label.Top = top
        Next

        ' Depends on _height from CalculateDimensions; for example, top 100 and height 20 give Y
        ' 110.
        Me._connectionPoint.Y = Me._top + (Me._height \ 2)

    End Sub
    Public Sub RefreshKeyColor(ByVal keyColor As Color)
        For Each label As XLabel In Me._labels
            label.KeyColor = keyColor
        Next
    End Sub
    Public Sub ApplyFontColorChange(ByVal newColor As Color)

        For Each label As XLabel In Me._labels
            label.Color = newColor
        Next

    End Sub
    ''' <summary>
    ''' Shifting labels, edge and dot by the same amount keeps the layout without re-measuring.
    ''' </summary>
    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Me._left += leftAdjustment

        For Each label As XLabel In Me._labels
            label.Left += leftAdjustment
        Next

        Me._connectionPoint.X += leftAdjustment

    End Sub
    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Me._top += topAdjustment

        For Each label As XLabel In Me._labels
            label.Top += topAdjustment
        Next

        Me._connectionPoint.Y += topAdjustment

    End Sub
    Public Function Clone() As Object

        Dim myClone As MatchAnswer = CType(MemberwiseClone(), MatchAnswer)
        ' Copies the values and labels so the clone can be reformatted and moved on its own;
        ' MemberwiseClone already copied the Point structure by value.
        myClone._operationValues = CType(Me._operationValues.Clone, OperationValues)

        'Flow items
        myClone._labels = CType(Me._labels.Clone, XLabelCollection)

        Return myClone

    End Function
    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

        For Each label As XLabel In Me._labels
            ' The letter and equals are skipped only in Lines mode; key drawing is always switched
            ' off here.
            If label.Key = "answerLetter" Or label.Key = "equals" Then
                If Not Me.MatchingOptions = MatchingEnumeration.Lines Then
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, False, toPrinter)
                End If
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, False, toPrinter)
            End If
        Next

        Me.DrawCircle(graphics, zoom, offsetLeft, offsetTop)

    End Sub
    Public Sub DrawCircle(ByVal graphics As Graphics, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer)

        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

        Dim color As New SolidBrush(Me._color)

        ' The 6 by 6 dot is centred on the connection point and scaled by zoom before the offset
        ' is subtracted; for example, X 50, zoom 2 and offset 10 give x 84 and width 12.
        Dim x As Integer = CInt((Me._connectionPoint.X - 3) * zoom) - offsetLeft
        Dim y As Integer = CInt((Me._connectionPoint.Y - 3) * zoom) - offsetTop
        Dim width As Integer = CInt(6.0F * zoom)
        Dim height As Integer = CInt(6.0F * zoom)

        Dim destRect As New Rectangle(x, y, width, height)

        graphics.FillEllipse(color, destRect)

        ' The brush is created for each call and released here after filling.
        color.Dispose()

    End Sub

#End Region

End Class
End Namespace
