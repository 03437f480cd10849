' Draws a circle drill exercise: a scaled circle image with the operation symbol and target at its
' centre, ten values on an inner ring and ten solutions on an outer ring that is shown only with
' the answer key. CreateStructure builds the label sets, RefreshStructureFormat fills and measures
' them from the value set, CalculateDimensions sizes the exercise from Diameter, and
' SetLocationLeft followed by SetLocationTop places the labels. SetLocationTop ends by laying out
' both rings from the exercise's current Left and Top, so the left position must be set first.
' Edit changes the target through CircleDrillEditor and recalculates the solutions, which appear
' once RefreshStructureFormat runs again.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports ZallaLor.MathResourceStudio7.Components

Namespace CircleDrills

Public Class CircleDrillExercise : Inherits Items.Exercise

#Region " Member Variables "

    ''' <summary>
    ''' Supplies the operation, target, the ten ring values and their solutions that
    ''' RefreshStructureFormat copies into the labels.
    ''' </summary>
    Private m_valueSet As CircleDrillValueSet = New CircleDrillValueSet()

    Private m_OperandLabel As XLabel = New XLabel
    Private m_TargetLabel As XLabel = New XLabel

    ''' <summary>
    ''' Index i of each collection is filled from value or solution i and placed at ring position i,
    ''' so the two rings line up slot by slot.
    ''' </summary>
    Private m_InnerLabels As XLabelCollection = New XLabelCollection
    Private m_OuterLabels As XLabelCollection = New XLabelCollection 'solutions

    ''' <summary>
    ''' Background image stretched to a Diameter-by-Diameter square; only the parameterized
    ''' constructor loads it.
    ''' </summary>
    Friend Property CircleDrillImage As Imaging.Metafile

    ''' <summary>
    ''' Remembered by SetLocationLeft so SetLocationLeftNoSpacing can pass the same column width to
    ''' the base class.
    ''' </summary>
    Private m_currentColumnWidth As Integer

#End Region

#Region "Constructors"

    Public Sub New()

    End Sub

    Public Sub New(ByVal valueSet As CircleDrillValueSet, ByVal operation As Integer)

        m_valueSet = valueSet

        'use the metafile from the resource file in our own assembly
        CircleDrillImage = Utilities.GetMetaImageFromAssembly("circledrill.wmf")


    End Sub

#End Region

#Region " Overridden Methods and Properties "

    Private _diameter As Integer
    ''' <summary>
    ''' Side length in pixels of the square the exercise occupies; it sets the inner width and
    ''' height and scales both ring radii.
    ''' </summary>
    Friend Property Diameter As Integer
        Get
            Return _diameter
        End Get
        Set(value As Integer)
            _diameter = value
        End Set
    End Property

    ''' <summary>
    ''' Clears before adding so repeated calls leave exactly ten labels per ring, matching the ten
    ''' angles used by SetInnerLocations.
    ''' </summary>
    Public Overrides Sub CreateStructure()

        m_TargetLabel.Alignment = StringAlignment.Center
        m_OperandLabel.Alignment = StringAlignment.Center


        m_InnerLabels.Clear()
        Dim xInnerLabel As XLabel
        Dim i As Integer
        For i = 0 To 9
            xInnerLabel = New XLabel
            xInnerLabel.Alignment = StringAlignment.Center
            m_InnerLabels.Add(xInnerLabel)
        Next

        m_OuterLabels.Clear()
        Dim xOuterLabel As XLabel
        Dim j As Integer
        For j = 0 To 9
            xOuterLabel = New XLabel
            xOuterLabel.Alignment = StringAlignment.Center
            m_OuterLabels.Add(xOuterLabel)
        Next

    End Sub

    ''' <summary>
    ''' Must run after CreateStructure and before positioning, because the CalculateDimensions calls
    ''' here measure the label sizes that the centring arithmetic in SetLocationLeft and
    ''' SetInnerLocations relies on. An operation outside the four cases leaves the operand text as
    ''' it was.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, diameter As Integer)

        Me.Diameter = diameter

        ' The font and color properties are defined in the base Exercise class
        Me.Font = font
        Me.Color = color

        Select Case m_valueSet.Operation

            Case CircleDrillValueSet.CircleDrillNumOperation.Addition                   'Addition
                Me.m_OperandLabel.Text = My.Resources.SymbolAddition

            Case CircleDrillValueSet.CircleDrillNumOperation.Subtraction                'Subtraction
                Me.m_OperandLabel.Text = My.Resources.SymbolSubtraction

            Case CircleDrillValueSet.CircleDrillNumOperation.Multiplication                   'Multiplication
                Me.m_OperandLabel.Text = My.Resources.SymbolMultiplication

            Case CircleDrillValueSet.CircleDrillNumOperation.Division
                Me.m_OperandLabel.Text = MyMath.Utilities.GetHorizontalDivisionFormat()

        End Select

        Me.m_OperandLabel.Font = font
        Me.m_OperandLabel.Color = color
        Me.m_OperandLabel.KeyColor = keyColor
        m_OperandLabel.CalculateDimensions()

        Me.m_TargetLabel.Text = m_valueSet.AcquireTarget()
        Me.m_TargetLabel.Font = font
        Me.m_TargetLabel.Color = color
        Me.m_TargetLabel.KeyColor = keyColor
        m_TargetLabel.CalculateDimensions()

        ' Starts at zero, so the first inner label gets value 0.
        Dim index As Integer
        For Each xLabel In m_InnerLabels
            xLabel.Text = m_valueSet.AcquireValue(index)
            xLabel.Font = font
            xLabel.Color = color
            xLabel.CalculateDimensions()
            index += 1
        Next

        index = 0
        For Each xLabel In m_OuterLabels
            xLabel.Text = m_valueSet.AcquireSolution(index)
            xLabel.Font = font
            ' Solutions are coloured with the key colour so they read as answers; inner values
            ' keep the normal colour.
            xLabel.Color = keyColor
            xLabel.CalculateDimensions()
            index += 1
        Next

    End Sub

    Public Overrides Sub CalculateDimensions()
        'set the inner x and y values that SetLocationLeft and SetLocationTop rely upon
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()

        Dim imageWidth = Me.Diameter

        Me.InnerWidth = imageWidth
        ' Only the width includes the numbering area; the height is the image alone.
        Me.OuterWidth = imageWidth + Me.ExerciseNumberingAreaWidth

    End Sub

    Private Sub CalculateInnerHeightHorizontal()

        Dim imageHeight = Me.Diameter

        Me.InnerHeight = imageHeight

    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return 0
    End Function

    ''' <summary>
    ''' Each centre label is centred horizontally on the image, for example left 10, numbering width
    ''' 30, Diameter 200 and label width 20 give 10 + 30 + 100 - 10 = 130.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

        MyBase.SetLocationLeft(left, columnWidth)
        Me.m_currentColumnWidth = columnWidth

        Dim innerX = left + ExerciseNumberingAreaWidth

        m_TargetLabel.Left = innerX + Me.Diameter \ 2 - m_TargetLabel.Width \ 2
        m_OperandLabel.Left = innerX + Me.Diameter \ 2 - m_OperandLabel.Width \ 2

    End Sub

    ''' <summary>
    ''' Places the centre labels without the numbering-area offset, for the answer-block image.
    ''' </summary>
    Public Sub SetLocationLeftNoSpacing(ByVal left As Integer)

        MyBase.SetLocationLeft(left, m_currentColumnWidth)

        m_TargetLabel.Left = left + Me.Diameter \ 2 - m_TargetLabel.Width \ 2
        m_OperandLabel.Left = left + Me.Diameter \ 2 - m_OperandLabel.Width \ 2

    End Sub

    ''' <summary>
    ''' Reverse subtraction and division put the operand mostly above the centre line and the target
    ''' just below it; other operations put the target above and the operand starting at the centre.
    ''' With top 0, Diameter 200 and label height 20, the first branch gives operand top 100 - 18 =
    ''' 82 and target top 98.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)

        MyBase.SetLocationTop(top)

        Dim innerY = top

        If m_valueSet.Operation = CircleDrillValueSet.CircleDrillNumOperation.Subtraction AndAlso m_valueSet.SubtractionDirection = CircleDrillSubtraction.SubtractionDirectionEnumeration.SubtractTarget Then 'reverse subtraction
            m_OperandLabel.Top = innerY + Me.Diameter \ 2 - m_OperandLabel.Height * 0.9
            m_TargetLabel.Top = innerY + Me.Diameter \ 2 - m_TargetLabel.Height * 0.1
        ElseIf m_valueSet.Operation = CircleDrillValueSet.CircleDrillNumOperation.Division Then 'division
            m_OperandLabel.Top = innerY + Me.Diameter \ 2 - m_OperandLabel.Height * 0.9
            m_TargetLabel.Top = innerY + Me.Diameter \ 2 - m_TargetLabel.Height * 0.1
        Else
            m_TargetLabel.Top = innerY + Me.Diameter \ 2 - m_TargetLabel.Height * 0.8
            m_OperandLabel.Top = innerY + Me.Diameter \ 2
        End If

        SetInnerLocations()

    End Sub

#End Region

#Region " Unique Methods and Properties "

    ''' <summary>
    ''' Ring centre is the image centre, always offset by the numbering width from Me.Left. Ring
    ''' radii are 23% and 40% of Diameter, for example 46 and 80 pixels for Diameter 200, and each
    ''' label is centred on its computed point.
    ''' </summary>
    Private Sub SetInnerLocations()

        Dim innerPoint As Point
        Dim innerX As Integer = Me.Left + ExerciseNumberingAreaWidth + Me.Diameter \ 2
        Dim innerY As Integer = Me.Top + Me.Diameter \ 2

        Dim center As New Point(innerX, innerY)
        Dim radius As Double = Me.Diameter * 0.23

        Dim ti As Double
        ti = 18

        ' The angle steps by 36 degrees from 54 to 378, which is 18 degrees, covering ten evenly
        ' spaced slots around the full circle.
        For i = 0 To 9
            ti = ti + 36
            innerPoint = GetPoint(ti, radius, center)

            m_InnerLabels(i).Left = innerPoint.X - m_InnerLabels.Item(i).Width \ 2
            m_InnerLabels(i).Top = innerPoint.Y - m_InnerLabels.Item(i).Height \ 2
        Next

        radius = Me.Diameter * 0.4

        ti = 18
        For i = 0 To 9
            ti = ti + 36
            innerPoint = GetPoint(ti, radius, center)

            m_OuterLabels(i).Left = innerPoint.X - m_OuterLabels.Item(i).Width \ 2
            m_OuterLabels(i).Top = innerPoint.Y - m_OuterLabels.Item(i).Height \ 2
        Next

    End Sub

    ''' <summary>
    ''' Angle is measured counter-clockwise from the positive x axis; Y is subtracted because screen
    ''' y grows downward. For 90 degrees, radius 46 and centre (100, 100), the result is (100, 54).
    ''' </summary>
    Private Shared Function GetPoint(ByVal Degrees As Double, ByVal Radius As Double, ByVal Center As Point) As Point

        Dim StarPoint As New Point

        Dim radians As Double = Degrees * Math.PI / 180.0

        StarPoint.X = CInt(Center.X + System.Math.Round(Radius * Math.Cos(radians)))
        StarPoint.Y = CInt(Center.Y - System.Math.Round(Radius * Math.Sin(radians)))

        Return StarPoint

    End Function

    ''' <summary>
    ''' Only the solution labels are recoloured; the centre labels keep the key colour set by
    ''' RefreshStructureFormat.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        For Each xLabel As XLabel In m_OuterLabels
            xLabel.Color = keyColor
        Next
    End Sub

    ''' <summary>
    ''' Returns True only when OK is chosen with non-empty text; the target is stored trimmed and
    ''' the solutions are recalculated, while the displayed label text stays unchanged until
    ''' RefreshStructureFormat runs again. Returning inside Using still disposes the dialog.
    ''' </summary>
    Public Overrides Function Edit() As Boolean

        Using editor As New CircleDrillEditor

        editor.GroupBox1.Text = ExerciseNumber.Text
        editor.TextBox1.Text = m_valueSet.Target

        Dim result = editor.ShowDialog
        If result = DialogResult.OK Then
            If Not editor.TextBox1.Text = String.Empty Then
                m_valueSet.Target = editor.TextBox1.Text.Trim
                m_valueSet.CalculateSolution()
                Return True
            End If
        End If

        End Using

        Return False

    End Function

    Public Overrides Function AcquireStringSolution() As String

        Dim returnString As String = String.Empty

        Return returnString

    End Function

    ''' <summary>
    ''' Every child label moves with the base position so the layout keeps its shape without being
    ''' recomputed.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

        MyBase.AdjustLocationLeft(leftAdjustment)

        'move items to the left or to the right by the amount of leftAdjustment
        m_TargetLabel.Left += leftAdjustment
        m_OperandLabel.Left += leftAdjustment

        For Each xLabel In m_InnerLabels
            xLabel.Left += leftAdjustment
        Next

        For Each xLabel In m_OuterLabels
            xLabel.Left += leftAdjustment
        Next

    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)

        MyBase.AdjustLocationTop(topAdjustment)

        'move items up or down by the amount of topAdjustment
        m_TargetLabel.Top += topAdjustment
        m_OperandLabel.Top += topAdjustment

        For Each xLabel In m_InnerLabels
            xLabel.Top += topAdjustment
        Next

        For Each xLabel In m_OuterLabels
            xLabel.Top += topAdjustment
        Next

    End Sub

    ''' <summary>
    ''' Re-lays out the exercise at the origin with no numbering offset, which overwrites its stored
    ''' position; the size reported is the bare image square.
    ''' </summary>
    Public Overrides Function AcquireImageSolutionSize() As CumulativeAnswerBlockSizingInfo
        SetLocationLeftNoSpacing(0)
        SetLocationTop(0)

        Dim sizingInfo As New CumulativeAnswerBlockSizingInfo(Me.InnerWidth, Me.InnerHeight, True, 0, False)
        Return sizingInfo

    End Function

    ''' <summary>
    ''' Passing True for drawKey makes the solution ring appear in the answer image.
    ''' </summary>
    Public Overrides Sub AcquireImageSolution(myGraphics As Graphics)
        Using FormatStringAnswerBlock As New StringFormat
            DrawForAnswerBlock(myGraphics, 0, 0, CSng(1.0), FormatStringAnswerBlock, True, False) 'True forces drawing of key colors
        End Using
    End Sub


    ''' <summary>
    ''' MemberwiseClone shares every reference field, so each one is replaced by its own clone and
    ''' later edits to the copy do not reach the original; Diameter and the column width are copied
    ''' as values.
    ''' </summary>
    Public Overrides Function Clone() As Object

        Dim cdEx As CircleDrillExercise = CType(Me.MemberwiseClone, CircleDrillExercise)

        cdEx.m_valueSet = CType(m_valueSet.Clone, CircleDrillValueSet)

        cdEx.CircleDrillImage = CType(CircleDrillImage.Clone, Metafile)

        cdEx.m_OperandLabel = CType(m_OperandLabel.Clone, XLabel)
        cdEx.m_TargetLabel = CType(m_TargetLabel.Clone, XLabel)

        cdEx.m_InnerLabels = CType(m_InnerLabels.Clone, XLabelCollection)
        cdEx.m_OuterLabels = CType(m_OuterLabels.Clone, XLabelCollection)

        cdEx.ExerciseNumber = CType(ExerciseNumber.Clone, XLabel)

        Return cdEx

    End Function

    ''' <summary>
    ''' The exercise number is drawn before the argument checks. The image is shifted right by the
    ''' numbering width and scaled by zoom like the labels.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, toPrinter As Boolean)

        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        ' Validate all parameters
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
        If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")

        ' Draw the Items and labels
        Dim left As Single = (Me.Left + ExerciseNumberingAreaWidth) * zoom - offsetLeft
        Dim top As Single = Me.Top * zoom - offsetTop
        Dim width As Single = Me.Diameter * zoom
        Dim height As Single = Me.Diameter * zoom
        Dim rectF As RectangleF = New RectangleF(left, top, width, height)

        ' Image errors are swallowed so the labels are still drawn when the metafile cannot be
        ' rendered.
        Try
            graphics.DrawImage(Me.CircleDrillImage, rectF)
        Catch e As ExternalException
        Catch e As ArgumentException
        End Try

        m_TargetLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        m_OperandLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        For Each xLabel In m_InnerLabels
            xLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Next

        If drawKey Then
            For Each xLabel In m_OuterLabels
                xLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Draws at Me.Left without the numbering area to match SetLocationLeftNoSpacing.
    ''' </summary>
    Public Sub DrawForAnswerBlock(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, toPrinter As Boolean)


        ' Validate all parameters
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
        If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")

        ' Draw the Items and labels
        Dim left As Single = Me.Left * zoom - offsetLeft
        Dim top As Single = Me.Top * zoom - offsetTop
        Dim width As Single = Me.Diameter * zoom
        Dim height As Single = Me.Diameter * zoom
        Dim rectF As RectangleF = New RectangleF(left, top, width, height)

        Try
            graphics.DrawImage(Me.CircleDrillImage, rectF)
        Catch e As ExternalException
        Catch e As ArgumentException
        End Try

        m_TargetLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        m_OperandLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        ' SetInnerLocations always adds the numbering width, so the ring labels are moved back by
        ' it before drawing; the change stays on the labels.
        For Each xLabel In m_InnerLabels
            xLabel.Left -= ExerciseNumberingAreaWidth
            xLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Next

        If drawKey Then
            For Each xLabel In m_OuterLabels
                xLabel.Left -= ExerciseNumberingAreaWidth
                xLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next
        End If

    End Sub

    Public Overrides Function WriteXml(writer As Xml.XmlWriter) As Xml.XmlWriter

        Return Nothing

    End Function

#End Region

#Region "IDisposable Support"

    Private disposedValue As Boolean ' To detect redundant calls

    ''' <summary>
    ''' The metafile is disposed at most once and only on explicit disposal, and the base Dispose
    ''' runs through Finally even if that throws.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        Try
            If Not Me.disposedValue Then
                If disposing Then
                    If Me._circleDrillImage IsNot Nothing Then Me._circleDrillImage.Dispose()
                End If

            End If
            Me.disposedValue = True
        Finally
            Call MyBase.Dispose(disposing)
        End Try
    End Sub

#End Region

End Class
End Namespace
