' An exercise that shows an input/output table filled from a value set. The table is placed to the
' right of the exercise numbering area, and layout, colour, location and drawing calls are passed
' on to it. CalculateDimensions takes its sizes from the table that CreateStructure builds and
' fills. Clone gives the copy its own value set, table and number, so the copy shares none of them
' with the original.
Imports System.Xml
Imports System.Drawing.Drawing2D

Public Class InputOutputExercise : Inherits Items.Exercise

#Region "Fields"

    Private m_table As New InputOutputTable
    ''' <summary>
    ''' This default is replaced by the constructor's argument, which is stored as the given
    ''' reference.
    ''' </summary>
    Private m_ValueSet As New InputOutputValueSet

#End Region

#Region "Constructors"
    Sub New(ByVal valueSet As InputOutputValueSet)
        m_ValueSet = valueSet
    End Sub

#End Region

#Region "Methods"

#Region "Component Management"

#Region "Create Components"

    Public Overrides Sub CreateStructure()
        m_table.Build()
        ' The table must be built before the value set's entries are applied to it.
        m_table.ApplyItems(m_ValueSet.InputOutputValues)
    End Sub

#End Region

#Region "Refresh and Update Components"

    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal tableCompletion As Boolean, ByVal tableWidth As Integer, ByVal headerColor As Color)
        ' A missing font falls back to a 12-point sans-serif font, so the table always gets one.
        If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)
        m_table.Refresh(font, color, keyColor, tableCompletion, tableWidth, headerColor)
    End Sub

#End Region

#End Region

#Region "Property Changes"

    Public Overrides Sub CalculateDimensions()
        InnerHeight = m_table.Height
        InnerWidth = m_table.Width
        ' Only the outer width includes the numbering area; for example, a 200-wide table with a
        ' 30-wide numbering area gives an outer width of 230.
        OuterWidth = m_table.Width + ExerciseNumberingAreaWidth
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        ' The table starts past the numbering area, so it never overlaps the exercise number.
        m_table.SetLocationLeft(left + ExerciseNumberingAreaWidth)
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        ' Me.Top is read after the base call, so the table follows whatever top the base class
        ' stored.
        m_table.SetLocationTop(Me.Top)
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        m_table.RefreshKeyColor(keyColor)
    End Sub

    Public Overrides Sub SetAnswerLineOptions(answerLineOptions As Properties.Common.AnswerLineProperties)
        m_table.SetAnswerLineOptions(answerLineOptions)
    End Sub

#End Region

#Region "Editing"

    Public Overrides Function Edit() As Boolean
        Utilities.ShowNoEditorMessage()
        Return False
    End Function

#Region "Adjustments of Location"

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        m_table.AdjustLocationLeft(leftAdjustment)
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        m_table.AdjustLocationTop(topAdjustment)
    End Sub

#End Region

#End Region

#Region "Printing"

    ''' <summary>
    ''' Used for styled printing only
    ''' </summary>
    ''' <returns>Size of the answer block as a CumulativeAnswerBlockSizingInfo object</returns>
    Public Overrides Function AcquireImageSolutionSize() As CumulativeAnswerBlockSizingInfo
        ' The table is moved to the origin so that AcquireImageSolution can draw it at offset 0,0;
        ' it stays there until its location is set again.
        m_table.SetLocationLeftNoSpacing(0)
        m_table.SetLocationTop(0)
        Dim width As Integer = m_table.Width + 2
        Dim height = m_table.Height
        Return New CumulativeAnswerBlockSizingInfo(width, height, True, 0, False)
    End Function

    ''' <summary>
    ''' Used for styled printing only
    ''' </summary>
    ''' <param name="myGraphics">Graphics used when drawing the answer block</param>
    Public Overrides Sub AcquireImageSolution(ByVal myGraphics As Graphics)
        Using tempStringFormat As New StringFormat
            m_table.Draw(myGraphics, 0, 0, 1, tempStringFormat, True, False)
        End Using
    End Sub

#End Region

#Region "Copy"

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies references only, so the value set, table and number are each
        ' replaced with their own clone.
        Dim clonedExercise As InputOutputExercise = MemberwiseClone()
        clonedExercise.m_ValueSet = m_ValueSet.Clone
        clonedExercise.m_table = m_table.Clone
        clonedExercise.ExerciseNumber = ExerciseNumber.Clone
        Return clonedExercise
    End Function

#End Region

#Region "Drawing"

    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        ' The number and the table get the same offsets and zoom, and each is drawn at its own
        ' stored location.
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        m_table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
    End Sub

#End Region

#Region "Serialization"

    Public Overrides Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
        Return Nothing
    End Function

#End Region

#End Region

End Class
