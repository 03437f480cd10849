' Builds one exercise around a single solid shape chosen from the value set's ShapeType string.
' The shape sits above an answer row whose content depends on Task, with an answer line under it.
' The value-set constructor picks the shape and fetches its answer fractions.
' RefreshStructureFormat must come before CalculateDimensions, which must come before
' SetLocationLeft and SetLocationTop, because each step reads the sizes the previous one produced.
' Clone and the AdjustLocation methods each handle every positioned part, so a new part needs
' adding to all of them.
Option Explicit On
Option Infer Off
Imports System.Drawing.Drawing2D
Imports System.Xml

Namespace Geometry
Public Class VolumeExercise
    Inherits Items.Exercise

    ''' <summary>
    ''' This constructor leaves m_3dShape as Nothing, and only the value-set constructor runs
    ''' UpdateValues, yet most methods below dereference m_3dShape.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal valueSet As VolumeValueSet)
        m_valueSet = valueSet
        UpdateValues()
    End Sub

    #Region " PRIVATE COMPONENTS "

    Private m_valueSet As VolumeValueSet = New VolumeValueSet
    Private m_3dShape As SolidObject
    Private m_fractionVolume As Components.XFractionLabel = New Components.XFractionLabel
    Private m_fractionSurfaceArea As Components.XFractionLabel = New Components.XFractionLabel
    Private m_labelVolume As Components.XLabel = New Components.XLabel
    Private m_labelSurfaceArea As Components.XLabel = New Components.XLabel
    Private m_answerLine As Components.XLine = New Components.XLine

    #End Region

    #Region " PRIVATE METHODS "

    Private Sub UpdateValues()
        ' A ShapeType other than these five strings, including Nothing, matches no case and leaves
        ' m_3dShape Nothing, so the SetValues call below throws a NullReferenceException.
        Select Case m_valueSet.ShapeType
            Case "rectangularPrism"
                m_3dShape = New RectangularPrism
            Case "cylinder"
                m_3dShape = New Cylinder
            Case "cone"
                m_3dShape = New Cone
            Case "sphere"
                m_3dShape = New Sphere
            Case "triangularPrism"
                m_3dShape = New TriangularPrism
        End Select
        m_3dShape.SetValues(m_valueSet)
        m_fractionVolume = m_3dShape.AcquireVolume()
        m_fractionSurfaceArea = m_3dShape.AcquireSurfaceArea()
    End Sub

    Public Overrides Sub CreateStructure()
        m_labelVolume.Alignment = StringAlignment.Center
        m_labelSurfaceArea.Alignment = StringAlignment.Center
    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color, ByVal lineColor As Color)
        m_3dShape.RefreshStructureFormat(font, reducedFont, color, keyColor, lineColor)
        m_3dShape.SetMeasurementUnit(m_valueSet.MeasurementUnit)

        ' Both color arguments of Update receive keyColor, matching the key color the labels get
        ' below.
        m_fractionVolume.Update(font, reducedFont, keyColor, keyColor)
        m_fractionSurfaceArea.Update(font, reducedFont, keyColor, keyColor)
        ' ChrW(&HB3) and ChrW(&HB2) are superscript three and two,
        ' giving units like "cm³" and "cm²".
        m_fractionVolume.Unit.Text = m_valueSet.MeasurementUnit & ChrW(&HB3)
        m_fractionSurfaceArea.Unit.Text = m_valueSet.MeasurementUnit & ChrW(&HB2)

        m_labelVolume.Text = "V ="
        m_labelVolume.Font = font
        m_labelVolume.Color = keyColor

        m_labelSurfaceArea.Text = "SA ="
        m_labelSurfaceArea.Font = font
        m_labelSurfaceArea.Color = keyColor

        m_answerLine.Color = color
    End Sub

    ''' <summary>
    ''' Each child is measured before CalculateInnerWidth and CalculateInnerHeight read its Width,
    ''' Height and OuterWidth; reversing the order would size the exercise from stale values.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        m_3dShape.CalculateDimensions()

        m_fractionVolume.CalculateDimensions()
        m_fractionSurfaceArea.CalculateDimensions()

        m_labelVolume.CalculateDimensions()
        m_labelSurfaceArea.CalculateDimensions()

        CalculateInnerWidth()
        CalculateInnerHeight()
    End Sub

    Private Sub CalculateInnerWidth()
        Dim calculatedInnerWidth As Integer
        Dim wholeExpressionWidth As Integer

        ' Only the answers Draw will show count toward the width. With Both, label widths 30 and
        ' 35 and fraction widths 50 and 60 give 30 + 50 + 35 + 60 + 8 = 183, the 8 being the gap
        ' SetLocationLeft leaves between answers. Any other Task leaves the width at 0.
        Select Case m_valueSet.Task
            Case VolumeTaskEnumeration.Volume
                wholeExpressionWidth = m_labelVolume.Width + m_fractionVolume.Width
            Case VolumeTaskEnumeration.SurfaceArea
                wholeExpressionWidth = m_labelSurfaceArea.Width + m_fractionSurfaceArea.Width
            Case VolumeTaskEnumeration.Both
                wholeExpressionWidth = m_labelVolume.Width + m_fractionVolume.Width + m_labelSurfaceArea.Width + m_fractionSurfaceArea.Width + 8
        End Select

        ' The wider of answer row and shape wins: against a 150-pixel shape the example gives
        ' InnerWidth 183, and OuterWidth adds the numbering area.
        If wholeExpressionWidth > m_3dShape.OuterWidth Then
            calculatedInnerWidth = wholeExpressionWidth
        Else
            calculatedInnerWidth = m_3dShape.OuterWidth
        End If

        InnerWidth = calculatedInnerWidth
        OuterWidth = calculatedInnerWidth + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeight()
        ' Shape height, then the taller answer row, then the answer line thickness, plus the same
        ' 2-pixel gap SetLocationTop uses.
        InnerHeight = m_3dShape.OuterHeight + Math.Max(m_fractionVolume.Height, m_fractionSurfaceArea.Height) + m_answerLine.Width + 2
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        Dim innerExrcsLeft As Integer = left + ExerciseNumberingAreaWidth

        ' The shape is offset by a quarter of the spare column width, using integer division: a
        ' 400-pixel column and a 200-pixel shape give an offset of 50. A shape wider than the
        ' column gets a negative offset.
        m_3dShape.SetLocationLeft(innerExrcsLeft + ((columnWidth - m_3dShape.OuterWidth) \ 4))

        'twisting the value of innerExrcsLeft to save
        'me from adding another variable
        Select Case m_valueSet.Task
            Case VolumeTaskEnumeration.Volume
                m_labelVolume.Left = innerExrcsLeft
                m_fractionVolume.SetHorizontalLeft(innerExrcsLeft + m_labelVolume.Width)
            Case VolumeTaskEnumeration.SurfaceArea
                m_labelSurfaceArea.Left = innerExrcsLeft
                m_fractionSurfaceArea.SetHorizontalLeft(innerExrcsLeft + m_labelSurfaceArea.Width)
            ' The two answers are placed left to right with the 8-pixel gap counted in
            ' CalculateInnerWidth.
            Case VolumeTaskEnumeration.Both
                m_labelVolume.Left = innerExrcsLeft
                innerExrcsLeft += m_labelVolume.Width
                m_fractionVolume.SetHorizontalLeft(innerExrcsLeft)
                innerExrcsLeft += m_fractionVolume.Width + 8
                m_labelSurfaceArea.Left = innerExrcsLeft
                innerExrcsLeft += m_labelSurfaceArea.Width
                m_fractionSurfaceArea.SetHorizontalLeft(innerExrcsLeft)
        End Select

        ' The line spans from the end of the numbering area to the column's right edge, whatever
        ' the answer row's width.
        m_answerLine.X1 = left + ExerciseNumberingAreaWidth
        m_answerLine.X2 = left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        m_3dShape.SetLocationTop(top)

        ' The taller fraction sits 2 pixels below the shape and the shorter one is centered on it.
        ' For example, top 100, shape height 150 and fraction heights 40 and 20 give tops of 252
        ' and 252 + 20 - 10 = 262. Equal heights take the Else branch and share the same top.
        If m_fractionVolume.Height > m_fractionSurfaceArea.Height Then
            m_fractionVolume.SetLocationTop(top + m_3dShape.OuterHeight + 2)
            m_fractionSurfaceArea.SetLocationTop(m_fractionVolume.Top + (m_fractionVolume.Height \ 2) - (m_fractionSurfaceArea.Height \ 2))
        Else
            m_fractionSurfaceArea.SetLocationTop(top + m_3dShape.OuterHeight + 2)
            m_fractionVolume.SetLocationTop(m_fractionSurfaceArea.Top + (m_fractionSurfaceArea.Height \ 2) - (m_fractionVolume.Height \ 2))
        End If

        ' The labels align with each fraction's CardinalNumber rather than with its overall top,
        ' which the centering above may have shifted.
        m_labelVolume.Top = m_fractionVolume.CardinalNumber.Top
        m_labelSurfaceArea.Top = m_fractionSurfaceArea.CardinalNumber.Top

        ' The line is placed 4 pixels below the volume label even when only surface area is shown.
        m_answerLine.Y1 = m_labelVolume.Top + m_labelVolume.Height + 4
        m_answerLine.Y2 = m_answerLine.Y1
    End Sub

    ''' <summary>
    ''' Only the answer text is recolored; the shape and the answer line keep their colors.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        m_fractionVolume.SetColor(keyColor)
        m_fractionSurfaceArea.SetColor(keyColor)

        m_labelVolume.Color = keyColor
        m_labelSurfaceArea.Color = keyColor
    End Sub

    #End Region

    #Region " PUBLIC METHODS "

    Public Overrides Function Edit() As Boolean
        Utilities.ShowNoEditorMessage()
        Return False
    End Function

    ''' <summary>
    ''' With unit "cm", the Volume case yields "V=", the fraction's text, a space and "cm³", and
    ''' Both joins the two answers with two spaces. A Task outside the three cases returns an empty
    ''' string.
    ''' </summary>
    Public Overrides Function AcquireStringSolution() As String
        Dim s As String = String.Empty
        Select Case m_valueSet.Task
            Case VolumeTaskEnumeration.Volume
                s = "V=" & m_fractionVolume.ToString & " " & m_valueSet.MeasurementUnit & ChrW(&HB3)
            Case VolumeTaskEnumeration.SurfaceArea
                s = "SA=" & m_fractionSurfaceArea.ToString & " " & m_valueSet.MeasurementUnit & ChrW(&HB2)
            Case VolumeTaskEnumeration.Both
                s = "V=" & m_fractionVolume.ToString & " " & m_valueSet.MeasurementUnit & ChrW(&HB3) & "  SA=" & m_fractionSurfaceArea.ToString & " " & m_valueSet.MeasurementUnit & ChrW(&HB2)
        End Select
        Return s
    End Function

    ''' <summary>
    ''' The line's Width is added in CalculateInnerHeight, so options applied after
    ''' CalculateDimensions leave InnerHeight on the old width until it runs again.
    ''' </summary>
    Public Overrides Sub SetAnswerLineOptions(answerLineOptions As ZallaLor.MathResourceStudio7.Properties.Common.AnswerLineProperties)
        m_answerLine.Visible = answerLineOptions.MyAnswerLineVisibility
        m_answerLine.Color = answerLineOptions.MyAnswerLineColor
        m_answerLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
        m_answerLine.Width = answerLineOptions.MyAnswerLineWidth
    End Sub

    ''' <summary>
    ''' Every positioned part is shifted by the same amount, which keeps the relative layout set by
    ''' SetLocationLeft.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        m_3dShape.AdjustLocationLeft(leftAdjustment)
        m_fractionVolume.AdjustLocationLeft(leftAdjustment)
        m_fractionSurfaceArea.AdjustLocationLeft(leftAdjustment)
        m_labelVolume.Left = m_labelVolume.Left + leftAdjustment
        m_labelSurfaceArea.Left = m_labelSurfaceArea.Left + leftAdjustment
        m_answerLine.X1 = m_answerLine.X1 + leftAdjustment
        m_answerLine.X2 = m_answerLine.X2 + leftAdjustment
    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        m_3dShape.AdjustLocationTop(topAdjustment)
        m_fractionVolume.AdjustLocationTop(topAdjustment)
        m_fractionSurfaceArea.AdjustLocationTop(topAdjustment)
        m_labelVolume.Top = m_labelVolume.Top + topAdjustment
        m_labelSurfaceArea.Top = m_labelSurfaceArea.Top + topAdjustment
        m_answerLine.Y1 = m_answerLine.Y1 + topAdjustment
        m_answerLine.Y2 = m_answerLine.Y2 + topAdjustment
    End Sub

    ''' <summary>
    ''' MemberwiseClone copies references, so each part, including the inherited ExerciseNumber, is
    ''' replaced with its own Clone; without that, moving or recoloring the copy would also change
    ''' the original.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim copy As VolumeExercise = CType(MemberwiseClone(), VolumeExercise)
        copy.m_valueSet = CType(m_valueSet.Clone(), VolumeValueSet)
        copy.m_3dShape = CType(m_3dShape.Clone(), SolidObject)
        copy.m_fractionVolume = CType(m_fractionVolume.Clone, Components.XFractionLabel)
        copy.m_fractionSurfaceArea = CType(m_fractionSurfaceArea.Clone, Components.XFractionLabel)
        copy.m_labelVolume = CType(m_labelVolume.Clone, Components.XLabel)
        copy.m_labelSurfaceArea = CType(m_labelSurfaceArea.Clone, Components.XLabel)
        copy.m_answerLine = CType(m_answerLine.Clone, Components.XLine)
        copy.ExerciseNumber = CType(ExerciseNumber.Clone, Components.XLabel)
        Return copy
    End Function

    Public Overrides Sub Draw(ByVal graphics As Graphics,
                              ByVal offsetLeft As Integer,
                              ByVal offsetTop As Integer,
                              ByVal zoom As Single,
                              ByVal myStringFormat As StringFormat,
                              ByVal drawKey As Boolean,
                              ByVal toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        m_3dShape.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        ' The number and shape are always drawn; the answers appear only when drawKey is set, and
        ' only those that Task selects.
        If drawKey Then
            If m_valueSet.Task = VolumeTaskEnumeration.Volume Or m_valueSet.Task = VolumeTaskEnumeration.Both Then
                m_labelVolume.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                m_fractionVolume.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
            If m_valueSet.Task = VolumeTaskEnumeration.SurfaceArea Or m_valueSet.Task = VolumeTaskEnumeration.Both Then
                m_labelSurfaceArea.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                m_fractionSurfaceArea.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        End If

        If m_answerLine.Visible Then m_answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
    End Sub

    Public Overrides Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
        Return Nothing
    End Function

    #End Region

End Class
End Namespace
