' Lays out and draws one polygon question: the shape in a square box, the answer label 2 units
' below it, and an answer line under the label. The owning set calls RefreshStructureFormat, then
' CalculateDimensions, then SetAnswerLineOptions. Positioning comes through SetLocationLeft and
' SetLocationTop, and later shifts come through the Adjust methods, each moving all three parts
' together. The value set is held by reference, so its Solution reflects the owner's latest
' SetSolutions at the next format pass.
Imports System.Drawing.Drawing2D
Imports System.Xml
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.Properties.Common
Imports ZallaLor.MathResourceStudio7.Properties.Exercise

Namespace Geometry
Public Class PolygonsExercise
    Inherits Exercise

#Region "Fields"

    Private _labelAnswer As New XLabel
    Private _lineAnswer As New XLine
    Private _polygon As New Polygon
    Private _valueSet As New PolygonsValueSet    

#End Region

#Region "Properties"

    Public Property Polygon As Polygon
        Get
            Return _polygon
        End Get
        Set(Value As Polygon)
            _polygon = Value
        End Set
    End Property
    
    Public Property ValueSet As PolygonsValueSet
        Get
            Return _valueSet
        End Get
        Set(Value As PolygonsValueSet)
            _valueSet = Value
        End Set
    End Property

#End Region

#Region "constructors"

    Public Sub New()
        'This constructor is needed to create an object reference that can be cloned.
    End Sub

    ''' <summary>
    ''' Keeps the given value set object itself, not a copy. Its name and side count are copied into
    ''' the polygon before its image is built.
    ''' </summary>
    Public Sub New(valueSet As PolygonsValueSet)
        _valueSet = valueSet
        _polygon.Name = valueSet.Name
        _polygon.Sides = valueSet.Sides
        _polygon.AcquireMetaImage()
    End Sub

#End Region

#Region "CreateStructure"

    Public Overrides Sub CreateStructure()

        _labelAnswer.Alignment = StringAlignment.Near

    End Sub

#End Region

#Region "Format"

    ''' <summary>
    ''' Must run before CalculateDimensions, since the label's size is measured here from the
    ''' current solution text. The polygon box is square, size by size.
    ''' </summary>
    Public Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color, size As Integer)

        _polygon.Height = size
        _polygon.Width = size

        _labelAnswer.Text = _valueSet.Solution
        _labelAnswer.Font = font
        ' The label takes the key color because Draw shows it only in the answer key.
        _labelAnswer.Color = keyColor
        _labelAnswer.CalculateDimensions()

        _lineAnswer.Color = color

    End Sub

#End Region

#Region "Dimensions"

    Public Overrides Sub CalculateDimensions()

        Me.CalculateInnerWidthHorizontal()
        Me.CalculateInnerHeightHorizontal()

    End Sub

    Private Sub CalculateInnerWidthHorizontal()

        Dim width As Integer

        ' Width is the wider of polygon and label. Example: size 160 with a 210-wide label gives
        ' InnerWidth 210, and OuterWidth adds the numbering area.
        If _polygon.Width > _labelAnswer.Width Then
            width = _polygon.Width
        Else
            width = _labelAnswer.Width
        End If

        Me.InnerWidth = width
        Me.OuterWidth = width + Me.ExerciseNumberingAreaWidth

    End Sub

    Private Sub CalculateInnerHeightHorizontal()

        ' Stacks the polygon, a 2-unit gap, the label and the line thickness. Example: size 160,
        ' label height 20 and line width 1 give 183.
        Me.InnerHeight = _polygon.Height + 2 + _labelAnswer.Height + _lineAnswer.Width

    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer

        Return _labelAnswer.Width

    End Function

    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)

        MyBase.SetLocationLeft(left, columnWidth)

        _polygon.Left = left + Me.ExerciseNumberingAreaWidth
        _labelAnswer.Left = left + Me.ExerciseNumberingAreaWidth
        _lineAnswer.X1 = left + Me.ExerciseNumberingAreaWidth
        ' The line starts where the label starts but runs to the right edge of the column.
        _lineAnswer.X2 = left + columnWidth

    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)

        MyBase.SetLocationTop(top)

        _polygon.Top = top
        ' This is the same 2-unit gap counted in CalculateInnerHeightHorizontal; the line then
        ' sits on the label's bottom edge.
        _labelAnswer.Top = top + _polygon.Height + 2
        _lineAnswer.Y1 = _labelAnswer.Top + _labelAnswer.Height
        _lineAnswer.Y2 = _labelAnswer.Top + _labelAnswer.Height

    End Sub

#End Region

#Region "Colors"

    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        _labelAnswer.Color = keyColor
    End Sub

#End Region

#Region "Edit"

    Public Overrides Function Edit() As Boolean

        Utilities.ShowNoEditorMessage()

        Return False

    End Function

#End Region

#Region "Shuffle"

    Public Overrides Function AcquireStringSolution() As String

        Return _valueSet.Solution

    End Function

#End Region

#Region "Answer Lines"

    Public Overrides Sub SetAnswerLineOptions(answerLineOptions As AnswerLineProperties)

        _lineAnswer.Visible = answerLineOptions.MyAnswerLineVisibility
        _lineAnswer.Color = answerLineOptions.MyAnswerLineColor
        _lineAnswer.DashStyle = answerLineOptions.MyAnswerLineDashStyle
        _lineAnswer.Width = answerLineOptions.MyAnswerLineWidth

    End Sub

#End Region

#Region "Adjust Location"

    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)

        MyBase.AdjustLocationLeft(leftAdjustment)

        _labelAnswer.Left += leftAdjustment

        _lineAnswer.X1 += leftAdjustment
        _lineAnswer.X2 += leftAdjustment

        _polygon.Left += leftAdjustment

    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)

        MyBase.AdjustLocationTop(topAdjustment)

        _labelAnswer.Top += topAdjustment

        _lineAnswer.Y1 += topAdjustment
        _lineAnswer.Y2 += topAdjustment

        _polygon.Top += topAdjustment

    End Sub

#End Region

#Region "Clone"

    Public Overrides Function Clone() As Object

        Dim copy As PolygonsExercise = CType(Me.MemberwiseClone, PolygonsExercise)

        ' Every drawable part and the value set are cloned so the copy can be moved and
        ' reformatted on its own. The copy therefore no longer shares its value set with the
        ' original set's list.
        copy._valueSet = CType(_valueSet.Clone, PolygonsValueSet)
        copy._polygon = CType(_polygon.Clone, Polygon)
        copy._labelAnswer = CType(_labelAnswer.Clone, XLabel)
        copy._lineAnswer = CType(_lineAnswer.Clone, XLine)

        copy.ExerciseNumber = CType(Me.ExerciseNumber.Clone, XLabel)

        Return copy

    End Function

#End Region

#Region "Draw"

    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)

        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        _polygon.Draw(graphics, zoom, offsetLeft, offsetTop, myStringFormat)

        ' The answer text appears only in the key, while the polygon and answer line appear in
        ' both versions.
        If drawKey Then
            _labelAnswer.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        End If
        If _lineAnswer.Visible And _lineAnswer.Active Then
            _lineAnswer.Draw(graphics, offsetLeft, offsetTop, zoom)
        End If

    End Sub

#End Region

#Region "XML"

    Public Overrides Function WriteXml(writer As XmlWriter) As XmlWriter
        Return Nothing
    End Function

#End Region

#Region "Dispose"

    Private disposedValue As Boolean = False        ' To detect redundant calls

    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Only the polygon is disposed here; the label and line are left as they are.
                If _polygon IsNot Nothing Then
                    _polygon.Dispose()
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

#End Region

End Class
End Namespace
