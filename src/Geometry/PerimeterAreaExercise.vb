' Builds a geometry exercise that draws a figure and, as the key, its perimeter, its area or both
' with their units. The value set's ShapeType picks a concrete Shape in UpdateValues; the shape
' receives the value set and returns the perimeter and area fraction labels, whose text is cached
' for the plain-text solution. Formatting comes first, then CalculateDimensions measures every
' part. SetLocationLeft and SetLocationTop then place the parts from those measured sizes, and the
' Adjust methods shift them all by the same amount. The value set saves its parameters as XML
' attributes and reads them back by position.
Namespace Geometry

Public Class PerimeterAreaExercise
    Inherits Items.Exercise

    ''' <summary>
    ''' A fresh value set exists from the start, but mShape stays Nothing until UpdateValues runs,
    ''' which only the value-set constructor does, so shape-dependent methods need that constructor.
    ''' </summary>
    Private mValueSet As New PerimeterAreaValueSet
    Private mShape As Shape
    ''' <summary>
    ''' These initial instances are replaced in UpdateValues by the labels the shape returns.
    ''' </summary>
    Private mFractionPerimeter As New Components.XFractionLabel
    Private mFractionArea As New Components.XFractionLabel
    Private mLabelPerimeter As New Components.XLabel
    Private mLabelArea As New Components.XLabel
    Private mLineAnswer As New Components.XLine
    ''' <summary>
    ''' Cached answer texts used by AcquireStringSolution; they stay empty until UpdateValues has
    ''' run.
    ''' </summary>
    Private m_answerBankPerimeter As String = String.Empty
    Private m_answerBankArea As String = String.Empty

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal valueSet As PerimeterAreaValueSet)
        mValueSet = valueSet
        UpdateValues()
    End Sub

    ''' <summary>
    ''' A ShapeType matching none of the twelve names selects no shape and leaves mShape as it was,
    ''' which is Nothing on a new object.
    ''' </summary>
    Private Sub UpdateValues()

        Select Case mValueSet.ShapeType
            Case "rectangle"
                mShape = New ShapeRectangle
            Case "triangleEquilateral"
                mShape = New ShapeTriangleEquilateral
            Case "triangleRight"
                mShape = New ShapeTriangleRight
            Case "triangleRightFlip"
                mShape = New ShapeTriangleRightFlip
            Case "triangleIsosceles"
                mShape = New ShapeTriangleIsosceles
            Case "triangleScalene"
                mShape = New ShapeTriangleScalene
            Case "shapeLA"
                mShape = New ShapeLA
            Case "shapeLB"
                mShape = New ShapeLB
            Case "shapeUA"
                mShape = New ShapeUA
            Case "shapeTA"
                mShape = New ShapeTA
            Case "parallelogram"
                mShape = New ShapeParallelogram
            Case "trapezoid"
                mShape = New ShapeTrapezoid
        End Select
        ' The shape must receive the values before its perimeter and area are requested, because
        ' those results come from it.
        mShape.SetValues(mValueSet)

        mFractionPerimeter = mShape.AcquirePerimeter
        mFractionArea = mShape.AcquireArea
        ' The texts are taken once here; later changes to the value set do not reach them, since
        ' UpdateValues is only called from the constructor.
        m_answerBankArea = mFractionArea.ToString
        m_answerBankPerimeter = mFractionPerimeter.ToString

    End Sub

    ''' <summary>
    ''' The only structural setup needed is centring the text of both caption labels.
    ''' </summary>
    Public Overrides Sub CreateStructure()

        mLabelPerimeter.alignment = StringAlignment.Center
        mLabelArea.alignment = StringAlignment.Center

    End Sub

    Public Sub RefreshStructureFormat(ByVal myFont As Font, ByVal reducedFont As Font, ByVal color As Color, _
        ByVal keyColor As Color, ByVal lineColor As Color, ByVal showHeight As Boolean)

        ' A missing font falls back to 12-point Arial so that measuring and drawing still have a
        ' font; reducedFont is passed on unchecked.
        If myFont Is Nothing Then
            myFont = FontUtilities.GetSafeFont("Arial", 12, FontStyle.Regular)
        End If

        ' Both shape flags are assigned before the shape refreshes its format, so that refresh
        ' sees the current task and height option.
        mShape.ShowHeightForArea = showHeight

        ' Area and PerimeterArea both count as area tasks; only a pure Perimeter task clears the
        ' flag.
        If mValueSet.Task = PerimeterAreaTaskEnumeration.Area OrElse mValueSet.Task = PerimeterAreaTaskEnumeration.PerimeterArea Then
            mShape.IsAreaTask = True
        Else
            mShape.IsAreaTask = False
        End If
        mShape.RefreshStructureFormat(myFont, reducedFont, color, keyColor, lineColor)

        ' set value
        mShape.SetMeasurementUnit(mValueSet.MeasurementUnit)

        ' The key colour is passed for both colour arguments, so each fraction is drawn entirely
        ' in the key colour.
        mFractionPerimeter.Update(myFont, reducedFont, keyColor, keyColor)
        mFractionArea.Update(myFont, reducedFont, keyColor, keyColor)
        ' The perimeter takes the bare unit, while the area gets the squared form on the next
        ' line.
        mFractionPerimeter.Unit.Text = mValueSet.MeasurementUnit
        ' ChrW(&HB2) is the superscript two, so a unit such as "cm" becomes "cm²" for the area.
        mFractionArea.Unit.Text = mValueSet.MeasurementUnit + ChrW(&HB2)

        ' Caption texts come from the resources, so they follow the application's localisation.
        mLabelPerimeter.Text = My.Resources.LabelPerimeter
        mLabelPerimeter.Font = myFont
        mLabelPerimeter.Color = keyColor

        mLabelArea.Text = My.Resources.LabelArea
        mLabelArea.Font = myFont
        mLabelArea.Color = keyColor

        ' SetAnswerLineOptions also sets this colour, so whichever of the two runs last decides
        ' it.
        mLineAnswer.Color = color

    End Sub

    ''' <summary>
    ''' The parts are measured first because the inner width and height below are built from their
    ''' sizes.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()

        mShape.CalculateDimensions()
        mFractionPerimeter.CalculateDimensions()
        mFractionArea.CalculateDimensions()
        mLabelPerimeter.CalculateDimensions()
        mLabelArea.CalculateDimensions()

        CalculateInnerWidth()
        CalculateInnerHeight()

    End Sub

    ''' <summary>
    ''' Only the shape decides the width; labels and fractions do not widen it. For a shape 200 wide
    ''' and a numbering area of 30, InnerWidth is 200 and OuterWidth 230.
    ''' </summary>
    Private Sub CalculateInnerWidth()

        Dim w As Integer
        ' shape width
        w = mShape.Width

        InnerWidth = w
        OuterWidth = w + ExerciseNumberingAreaWidth

    End Sub

    Private Sub CalculateInnerHeight()

        ' Shape height, one row of answers, the answer line's thickness and the 10-pixel gap also
        ' used in SetLocationTop. For 150, 24, 1 this gives 185. The perimeter fraction's height
        ' stands for the row even in an area-only task, since both fractions share that row.
        InnerHeight = mShape.Height + mFractionPerimeter.Height + mLineAnswer.Width + 10

    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

        Dim w As Integer

        MyBase.SetLocationLeft(left, columnWidth)

        ' shape
        w = left + ExerciseNumberingAreaWidth
        ' The shape is indented by a quarter of the column's spare width, using integer division.
        ' With left 0, numbering 30, column 300 and shape 200: 30 + (300 - 200) \ 4 = 55.
        mShape.SetLocationLeft(w + (columnWidth - mShape.Width) \ 4)

        ' Each caption sits at the start of the answer row with its fraction right after it. For
        ' both answers, with a perimeter label 50 wide and fraction 40 wide, the area label starts
        ' 50 + 40 + 8 = 98 pixels in.
        Select Case mValueSet.Task
            Case PerimeterAreaTaskEnumeration.Perimeter
                mLabelPerimeter.Left = w
                mFractionPerimeter.SetHorizontalLeft(w + mLabelPerimeter.Width)
            Case PerimeterAreaTaskEnumeration.Area
                mLabelArea.Left = w
                mFractionArea.SetHorizontalLeft(w + mLabelArea.Width)
            Case PerimeterAreaTaskEnumeration.PerimeterArea
                mLabelPerimeter.Left = w
                w += mLabelPerimeter.Width
                mFractionPerimeter.SetHorizontalLeft(w)
                w += mFractionPerimeter.Width + 4 + 4 ' arbitrary fraction separation
                mLabelArea.Left = w
                w += mLabelArea.Width
                mFractionArea.SetHorizontalLeft(w)
        End Select

        ' The answer line runs from the end of the numbering area to the right edge of the column.
        mLineAnswer.X1 = left + ExerciseNumberingAreaWidth
        mLineAnswer.X2 = left + columnWidth

    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)

        MyBase.SetLocationTop(top)

        ' shape
        mShape.SetLocationTop(top)

        ' Both fractions sit 10 pixels below the shape, the same gap counted in
        ' CalculateInnerHeight.
        mFractionPerimeter.SetLocationTop(top + mShape.Height + 10)
        mFractionArea.SetLocationTop(top + mShape.Height + 10)

        ' Captions are aligned with the top of the fraction's whole-number part so they read level
        ' with it.
        mLabelPerimeter.Top = mFractionPerimeter.CardinalNumber.Top
        mLabelArea.Top = mFractionArea.CardinalNumber.Top

        ' The line lies 3 pixels under the perimeter caption; it sets the row's position even when
        ' only the area is shown.
        mLineAnswer.Y1 = mLabelPerimeter.Top + mLabelPerimeter.Height + 3
        mLineAnswer.Y2 = mLineAnswer.Y1

    End Sub

    ''' <summary>
    ''' Only the parts drawn in the key colour are recoloured: both fractions and both captions.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)

        mFractionPerimeter.SetColor(keyColor)
        mFractionArea.SetColor(keyColor)

        mLabelPerimeter.Color = keyColor
        mLabelArea.Color = keyColor

    End Sub

    Public Overrides Function Edit() As Boolean

        ' no editor - edit from Properties window
        Utilities.ShowNoEditorMessage()
        Return (False)

    End Function

    ''' <summary>
    ''' For perimeter text "12" and area text "9" the combined task yields "P=12  A=9" with two
    ''' spaces; a task outside the three cases returns an empty string.
    ''' </summary>
    Public Overrides Function AcquireStringSolution() As String

        Dim s As String = String.Empty

        Select Case mValueSet.Task
            Case PerimeterAreaTaskEnumeration.Perimeter
                s = "P=" & m_answerBankPerimeter
            Case PerimeterAreaTaskEnumeration.Area
                s = "A=" & m_answerBankArea
            Case PerimeterAreaTaskEnumeration.PerimeterArea
                s = "P=" & m_answerBankPerimeter & "  A=" & m_answerBankArea
        End Select

        Return s

    End Function

    ''' <summary>
    ''' The line width also enters CalculateInnerHeight, so these options should be set before the
    ''' dimensions are calculated.
    ''' </summary>
    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)

        mLineAnswer.Visible = answerLineOptions.MyAnswerLineVisibility
        mLineAnswer.Color = answerLineOptions.MyAnswerLineColor
        mLineAnswer.DashStyle = answerLineOptions.MyAnswerLineDashStyle
        mLineAnswer.Width = answerLineOptions.MyAnswerLineWidth

    End Sub

    ''' <summary>
    ''' Every part placed in SetLocationLeft is shifted by the same amount, keeping the layout
    ''' intact; a new part must be added to both methods.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

        MyBase.AdjustLocationLeft(leftAdjustment)

        ' shape
        mShape.AdjustLocationLeft(leftAdjustment)

        ' fractions
        mFractionPerimeter.AdjustLocationLeft(leftAdjustment)
        mFractionArea.AdjustLocationLeft(leftAdjustment)

        ' labels
        mLabelPerimeter.Left += leftAdjustment
        mLabelArea.Left += leftAdjustment

        ' answer line
        mLineAnswer.X1 += leftAdjustment
        mLineAnswer.X2 += leftAdjustment

    End Sub

    ''' <summary>
    ''' Mirrors AdjustLocationLeft vertically for the same set of parts.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)

        MyBase.AdjustLocationTop(topAdjustment)

        ' shape
        mShape.AdjustLocationTop(topAdjustment)

        ' fractions
        mFractionPerimeter.AdjustLocationTop(topAdjustment)
        mFractionArea.AdjustLocationTop(topAdjustment)

        ' labels
        mLabelPerimeter.Top += topAdjustment
        mLabelArea.Top += topAdjustment

        ' answer line
        mLineAnswer.Y1 += topAdjustment
        mLineAnswer.Y2 += topAdjustment

    End Sub

    ''' <summary>
    ''' MemberwiseClone copies references, so each reference field, including the base's exercise
    ''' number, is replaced by its own clone and the copy shares no parts with the original. The
    ''' cached answer strings can be shared as they are.
    ''' </summary>
    Public Overrides Function Clone() As Object

        Dim p As PerimeterAreaExercise = CType(MemberwiseClone(), PerimeterAreaExercise)

        ' value set
        p.mValueSet = CType(mValueSet.Clone, PerimeterAreaValueSet)

        ' line, fractions
        p.mShape = CType(mShape.Clone, Shape)
        p.mFractionPerimeter = CType(mFractionPerimeter.Clone, Components.XFractionLabel)
        p.mFractionArea = CType(mFractionArea.Clone, Components.XFractionLabel)
        p.mLabelPerimeter = CType(mLabelPerimeter.Clone, Components.XLabel)
        p.mLabelArea = CType(mLabelArea.Clone, Components.XLabel)
        p.mLineAnswer = CType(mLineAnswer.Clone, Components.XLine)

        ' number
        p.ExerciseNumber = CType(ExerciseNumber.Clone, Components.XLabel)

        Return p

    End Function

    ''' <summary>
    ''' The number and the shape are always drawn; the shape also receives drawKey and toPrinter and
    ''' handles them itself.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, _
        ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

        ' number
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        ' shape
        mShape.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        ' show the labels and answers only if option drawKey is true
        If drawKey Then

            If mValueSet.Task = PerimeterAreaTaskEnumeration.Perimeter Or mValueSet.Task = PerimeterAreaTaskEnumeration.PerimeterArea Then
                mLabelPerimeter.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                mFractionPerimeter.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If

            If mValueSet.Task = PerimeterAreaTaskEnumeration.Area Or mValueSet.Task = PerimeterAreaTaskEnumeration.PerimeterArea Then
                mLabelArea.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                mFractionArea.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If

        End If

        ' answer line
        If mLineAnswer.Visible Then mLineAnswer.Draw(graphics, offsetLeft, offsetTop, zoom)

    End Sub

    Public Overrides Function WriteXml(ByVal writer As Xml.XmlWriter) As Xml.XmlWriter

        Return Nothing

    End Function

End Class

''' <summary>
''' Holds the parameters that choose and size a shape, its optional fraction values, the task and
''' the unit.
''' </summary>
Public Class PerimeterAreaValueSet
    Implements ICloneable

    Public Property ShapeType() As String
    Public Property ShapeWidth() As Integer
    Public Property MaxWidth() As Integer
    Public Property MaxHeight() As Integer
    Public Property ShapeHeight() As Integer
    Public Property ValuesAdjustment() As Decimal
    Public Property UnitValueLow() As Integer
    Public Property UnitValueHigh() As Integer
    Public Property CutVertical() As Decimal
    Public Property CutHorizontal() As Decimal
    Public Property MidCutHorizontal() As Decimal

    Public Property FractionalValues() As PerimeterAreaFractionalEnumeration
    Public Property Denominator1() As Integer
    Public Property Numerator1() As Integer
    Public Property Denominator2() As Integer
    Public Property Numerator2() As Integer
    Public Property Denominator3() As Integer
    Public Property Numerator3() As Integer
    Public Property Denominator4() As Integer
    Public Property Numerator4() As Integer

    ''' <summary>
    ''' Decides which answers the exercise lays out, draws and returns as its solution.
    ''' </summary>
    Public Property Task() As PerimeterAreaTaskEnumeration
    ''' <summary>
    ''' Defaults to empty, so an unset unit shows as nothing for the perimeter and only the
    ''' superscript two for the area.
    ''' </summary>
    Public Property MeasurementUnit() As String = String.Empty

    ''' <summary>
    ''' Numbers are written with the invariant culture so the saved text does not depend on the
    ''' machine's locale. The attribute order must stay in step with ReadXml, which reads by
    ''' position. MaxWidth, MaxHeight, UnitValueLow, UnitValueHigh and MidCutHorizontal are not
    ''' written.
    ''' </summary>
    Public Function WriteXml(ByVal writer As Xml.XmlWriter) As Xml.XmlWriter

        If writer Is Nothing Then
            Return (Nothing)
        End If

        writer.WriteStartElement("valueSet")

        ' arithmetic
        writer.WriteAttributeString("shapeType", ShapeType)
        writer.WriteAttributeString("shapeWidth", ShapeWidth.ToString(System.Globalization.CultureInfo.InvariantCulture))
        writer.WriteAttributeString("shapeHeight", ShapeHeight.ToString(System.Globalization.CultureInfo.InvariantCulture))
        writer.WriteAttributeString("valuesAdjustment", ValuesAdjustment.ToString(System.Globalization.CultureInfo.InvariantCulture))

        ' Enumerations are stored as their integer codes, which ReadXml turns back into
        ' enumeration values.
        writer.WriteAttributeString("fractionalValues", CStr(CInt(FractionalValues)))
        writer.WriteAttributeString("task", CStr(CInt(Task)))
        writer.WriteAttributeString("measurementUnit", MeasurementUnit)

        writer.WriteAttributeString("num1", Numerator1.ToString(System.Globalization.CultureInfo.InvariantCulture))
        writer.WriteAttributeString("den1", Denominator1.ToString(System.Globalization.CultureInfo.InvariantCulture))
        writer.WriteAttributeString("num2", Numerator2.ToString(System.Globalization.CultureInfo.InvariantCulture))
        writer.WriteAttributeString("den2", Denominator2.ToString(System.Globalization.CultureInfo.InvariantCulture))
        writer.WriteAttributeString("num3", Numerator3.ToString(System.Globalization.CultureInfo.InvariantCulture))
        writer.WriteAttributeString("den3", Denominator3.ToString(System.Globalization.CultureInfo.InvariantCulture))
        writer.WriteAttributeString("num4", Numerator4.ToString(System.Globalization.CultureInfo.InvariantCulture))
        writer.WriteAttributeString("den4", Denominator4.ToString(System.Globalization.CultureInfo.InvariantCulture))

        writer.WriteAttributeString("cutVertical", CutVertical.ToString(System.Globalization.CultureInfo.InvariantCulture))
        writer.WriteAttributeString("cutHorizontal", CutHorizontal.ToString(System.Globalization.CultureInfo.InvariantCulture))

        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' Reads the attributes strictly by position, not by name: shape type, width, height,
    ''' adjustment, fractional mode, task, unit, the four numerator and denominator pairs, then the
    ''' two cuts. Reordering or inserting an attribute in WriteXml shifts every later value.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        ' Current is the navigator itself, so each move below advances the shared position to the
        ' next attribute.
        iterator.Current.MoveToFirstAttribute()

        ' arithmetic
        ShapeType = iterator.Current.Value     ' string

        iterator.Current.MoveToNextAttribute()
        ShapeWidth = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

        iterator.Current.MoveToNextAttribute()
        ShapeHeight = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

        iterator.Current.MoveToNextAttribute()
        ValuesAdjustment = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)

        iterator.Current.MoveToNextAttribute()
        FractionalValues = CType(CInt(iterator.Current.Value), PerimeterAreaFractionalEnumeration)

        iterator.Current.MoveToNextAttribute()
        Task = CType(CInt(iterator.Current.Value), PerimeterAreaTaskEnumeration)

        iterator.Current.MoveToNextAttribute()
        MeasurementUnit = iterator.Current.Value

        iterator.Current.MoveToNextAttribute()
        Numerator1 = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

        iterator.Current.MoveToNextAttribute()
        Denominator1 = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

        iterator.Current.MoveToNextAttribute()
        Numerator2 = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

        iterator.Current.MoveToNextAttribute()
        Denominator2 = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

        iterator.Current.MoveToNextAttribute()
        Numerator3 = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

        iterator.Current.MoveToNextAttribute()
        Denominator3 = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

        iterator.Current.MoveToNextAttribute()
        Numerator4 = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

        iterator.Current.MoveToNextAttribute()
        Denominator4 = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

        iterator.Current.MoveToNextAttribute()
        CutVertical = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)

        iterator.Current.MoveToNextAttribute()
        CutHorizontal = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)

    End Sub

    ''' <summary>
    ''' A shallow copy is enough because every member is a value type, an enumeration or an
    ''' immutable string.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone

        Dim o As PerimeterAreaValueSet = CType(MemberwiseClone(), PerimeterAreaValueSet)

        ' no deep members

        Return o

    End Function

End Class

''' <summary>
''' Base for each concrete figure; it holds the line and fraction-label collections plus size,
''' position and colour, and declares what every figure must provide for formatting, measuring,
''' placing, drawing and cloning.
''' </summary>
Public MustInherit Class Shape
    Implements ICloneable
    Implements IDisposable

    ''' <summary>
    ''' Both collections are created here so a derived shape can fill them at once, and Dispose only
    ''' finds them Nothing if they are replaced later.
    ''' </summary>
    Protected Sub New()
        _lines = New Components.XLineCollection
        _labels = New Components.XFractionLabelCollection
    End Sub

    Public Property Lines() As Components.XLineCollection
    Public Property Labels() As Components.XFractionLabelCollection
    Public Property Name() As String
    Public Property OuterWidth() As Integer
    Public Property OuterHeight() As Integer
    Public Property Width() As Integer
    Public Property Height() As Integer
    Public Property ShapeHeight() As Integer
    Public Property Left() As Integer
    Public Property Top() As Integer
    Public Property Color() As Color = Color.Black
    Public Property LineColor() As Color = Color.Black
    Public Property FractionalValues() As PerimeterAreaFractionalEnumeration
    Public Property ShowHeightForArea() As Boolean
    Public Property IsAreaTask() As Boolean     ' to be set as true when perimeter is calculated for an area task

    ''' <summary>
    ''' UpdateValues calls this before AcquirePerimeter and AcquireArea, so those results rest on
    ''' the values passed here.
    ''' </summary>
    Public MustOverride Sub SetValues(ByVal valueSet As PerimeterAreaValueSet)
    Public MustOverride Sub SetMeasurementUnit(ByVal measurementUnit As String)
    Public MustOverride Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color, ByVal lineColor As Color)
    Public MustOverride Sub CalculateDimensions()
    Public MustOverride Function AcquirePerimeter() As Components.XFractionLabel
    Public MustOverride Function AcquireArea() As Components.XFractionLabel
    Public MustOverride Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, _
        ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
    Public MustOverride Function Clone() As Object Implements System.ICloneable.Clone
    Public MustOverride Sub SetLocationLeft(ByVal left As Integer)
    Public MustOverride Sub SetLocationTop(ByVal top As Integer)
    Public MustOverride Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
    Public MustOverride Sub AdjustLocationTop(ByVal topAdjustment As Integer)
    Public MustOverride Sub SetColor(ByVal color As Color)

    Private disposedValue As Boolean ' To detect redundant calls

    ''' <summary>
    ''' disposedValue makes repeat calls do nothing; the collections are disposed only when
    ''' disposing is True, yet the flag is set either way.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If Lines IsNot Nothing Then
                    Lines.Dispose()
                End If
                If Labels IsNot Nothing Then
                    Labels.Dispose()
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' Runs the full cleanup, disposing both collections.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
    End Sub

End Class

End Namespace
