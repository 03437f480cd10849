Namespace RatioPercent
''' <summary>
''' Each exercise draws one table from its value set, with the exercise number to its left.
''' </summary>
Public Class RatioConversionsExercise
    Inherits Items.Exercise
    Private m_table As RatioConversionsTable = New RatioConversionsTable
    Private _valueSet As RatioConversionsValueSet = New RatioConversionsValueSet
    ''' <summary>
    ''' Keeps the passed value set itself, replacing the one created by the field initializer.
    ''' </summary>
    Public Sub New(valueSet As RatioConversionsValueSet)
        MyBase.New
        Me._valueSet = valueSet
    End Sub
    Public Overrides Sub CreateStructure()
        Me.m_table.Build(5, Me._valueSet.RatioValues.Count + 1)
        m_table.ApplyItems(Me._valueSet.RatioValues)
    End Sub
    Public Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color, tableWidth As Integer,
                                      titleRatio As String, titleFraction As String, titlePercent As String, titleDecimal As String)
        ' A missing font falls back to a size 12 sans serif font.
        If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)
        Me.m_table.Refresh(font, color, keyColor, tableWidth, titleRatio, titleFraction, titlePercent, titleDecimal)
    End Sub
    Public Overrides Sub CalculateDimensions()
        ' The numbering area should be added in.
        ' When calculating all exercise group
        ' dimensions make sure you add that in 
        ' because numbers can get wide.
        Me.InnerHeight = Me.m_table.Height
        Me.InnerWidth = Me.m_table.Width
        ' InnerWidth is the table alone; OuterWidth adds the numbering area.
        Me.OuterWidth = Me.m_table.Width + Me.ExerciseNumberingAreaWidth
    End Sub
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        ' The table starts after the numbering area, so the number sits to its left.
        Me.m_table.SetLocationLeft(left + Me.ExerciseNumberingAreaWidth)
    End Sub
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        Me.m_table.SetLocationTop(Me.Top)
    End Sub
    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        ' Refresh the visuals.
        Me.m_table.RefreshKeyColor(keyColor)
    End Sub
    ''' <summary>
    ''' There is no editor for this exercise type. Returning False means EditItem never changes the
    ''' answer bank for it.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Utilities.ShowNoEditorMessage
        Return False
    End Function
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        Me.m_table.AdjustLocationLeft(leftAdjustment)
    End Sub
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        Me.m_table.AdjustLocationTop(topAdjustment)
    End Sub
    Public Overrides Function AcquireImageSolutionSize() As CumulativeAnswerBlockSizingInfo
        ' This moves the table's stored location to 0,0, where it sits in the answer image.
        Me.m_table.SetLocationLeft(0)
        me.m_table.SetLocationTop(0)
        ' Adds a small margin; for example, a 300 by 120 table gives a 306 by 122 block.
        Dim width As Integer = Me.m_table.Width + 6
        Dim height As Integer = Me.m_table.Height + 2
        Dim cumulativeSizingInfo = New CumulativeAnswerBlockSizingInfo(width, height, False, 180, False)
        Return cumulativeSizingInfo
    End Function
    Public Overrides Sub AcquireImageSolution(ByVal myGraphics As Graphics)
        Using thisLabelStringFormat As StringFormat = New StringFormat
            ' Draw the table at the starting coordinates of zero, zero. 
            ' This should be same as where the object is on its parent. 
            Me.m_table.Draw(myGraphics, 0, 0, 1, thisLabelStringFormat, True, False)
        End Using
    End Sub
    Public Overrides Function Clone() As Object
        Dim clonedObject As RatioConversionsExercise = DirectCast(Me.MemberwiseClone, RatioConversionsExercise)
        ' If there are collection objects, add code here
        ' to deal with them
        ' also for any references to objects, such as Rectangle
        ' need to create a new object (instantiate, set, whatever)
        ' for the clone unless instructed otherwise.
        ' But hey, the objects Pen, pens and brush brushes are OK, no need to clone...
        ' If the class has a reference to the Parent object
        ' Don't clone it. But do alter it to make sure
        ' the parent reference is valid for the clone (don't want it
        ' pointing to the original).
        ' ********************************************* 
        ' Tip: to find out if a reference is an object or an
        ' intrinsic datatype, hover over it in code window;
        ' if object, will have a plus sign in upper left. 
        ' *********************************************
        ' Handle class specific clones here
        ' ********************************************* 
        clonedObject._valueSet = DirectCast(Me._valueSet.Clone, RatioConversionsValueSet)
        ' Table and value set are cloned, so the copy can be repositioned and shuffled apart from
        ' the original.
        clonedObject.m_table = DirectCast(Me.m_table.Clone, RatioConversionsTable)
        ' ********************************************* 
        ' Handle base class clones here
        ' ********************************************* 
        clonedObject.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone, Components.XLabel)
        Return clonedObject
    End Function
    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        ' Draws the number first, then the table. DrawForAnswerBlock draws the table only.
        Me.m_table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
    End Sub
    Public Sub DrawForAnswerBlock(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer,
                                  ByVal zoom As Single, ByVal myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        Me.m_table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
    End Sub
    ''' <summary>
    ''' Returns Nothing, so the result cannot be chained like the other writers' results.
    ''' </summary>
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        ' Return nothing and do nothing. The Set will handle this.
        Return Nothing
    End Function
End Class
End Namespace
