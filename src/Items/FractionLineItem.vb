' Builds and paints a horizontal number line whose whole-number units are split into equal
' fractional parts. Setup lays everything out in unzoomed page coordinates and stores the results:
' the endpoints of the main axis, one tall tick per unit boundary, shorter ticks between them, and
' optional number labels under the unit ticks. Draw scales those stored coordinates by zoom and
' shifts them by the offsets. It paints the axis with arrow caps first, then the ticks and labels.
' The Adjust methods move the axis and every stored tick and label together. Ticks and labels copy
' the colors and width when Setup runs, so Setup has to be called again after Width, the colors or
' the line width change.
Imports System.Globalization
Imports System.Xml
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Enumerations

Namespace Items
    Public Class FractionLineItem
        Inherits Item

#Region "Declarations"

        ''' <summary>
        ''' Number labels under the unit ticks. Each Setup call rebuilds this list, and empties it
        ''' even when numbers are turned off.
        ''' </summary>
        Private UnitLabels As New XLabelCollection
        ''' <summary>
        ''' Tall ticks at every unit boundary, units + 1 of them, in unzoomed coordinates.
        ''' </summary>
        Private UnitLines As New XLineCollection
        ''' <summary>
        ''' Short ticks between the unit ticks, fraction of them per unit, so units × fraction in
        ''' total.
        ''' </summary>
        Private FractionLines As New XLineCollection

        ''' <summary>
        ''' Endpoints of the main axis in unzoomed coordinates. Setup sets Y1 and Y2 to the same
        ''' value so the axis is horizontal, and Draw scales all four by zoom.
        ''' </summary>
        Private _x1 As Single
        Private _x2 As Single
        Private _y1 As Single
        Private _y2 As Single
        ''' <summary>
        ''' Color of the number labels. The axis and all ticks use _lineColor instead.
        ''' </summary>
        Private _color As Color = Color.Black
        Private _lineColor As Color = System.Drawing.Color.Black
        ''' <summary>
        ''' Pen width for the axis and ticks. Setup and Draw also use it to shift the axis
        ''' vertically.
        ''' </summary>
        Private _lineWidth As Integer = 1
#End Region

#Region "Properties"

        Public Property X1() As Single
            Get
                Return Me._x1
            End Get
            Set(ByVal Value As Single)
                Me._x1 = Value
            End Set
        End Property

        Public Property X2() As Single
            Get
                Return Me._x2
            End Get
            Set(ByVal Value As Single)
                Me._x2 = Value
            End Set
        End Property

        Public Property Y1() As Single
            Get
                Return Me._y1
            End Get
            Set(ByVal Value As Single)
                Me._y1 = Value
            End Set
        End Property

        Public Property Y2() As Single
            Get
                Return Me._y2
            End Get
            Set(ByVal Value As Single)
                Me._y2 = Value
            End Set
        End Property

        Public Property Color() As Color
            Get
                Return Me._color
            End Get
            Set(ByVal Value As Color)
                Me._color = Value
            End Set
        End Property

        Public Property LineColor() As Color
            Get
                Return Me._lineColor
            End Get
            Set(ByVal Value As Color)
                Me._lineColor = Value
            End Set
        End Property

        Public Property LineWidth() As Integer
            Get
                Return Me._lineWidth
            End Get
            Set(ByVal Value As Integer)
                Me._lineWidth = Value
            End Set
        End Property

#End Region

#Region "Constructors"
        Public Sub New()
            MyBase.New()
            Me.ItemType = ItemTypeEnumeration.NumberLine
        End Sub

        ''' <summary>
        ''' Height starts as the line width and is replaced by Setup. Setup also relies on the Width
        ''' set here to space the ticks.
        ''' </summary>
        Public Sub New(ByVal numberColor As Color, ByVal lineColor As Color, ByVal width As Integer, ByVal lineWidth As Integer)
            MyBase.New()
            Me.ItemType = ItemTypeEnumeration.NumberLine
            Me.Color = numberColor
            Me.LineColor = lineColor
            Me.Width = width
            Me.LineWidth = lineWidth
            Me.Height = lineWidth
        End Sub
#End Region

#Region "Methods"

        ''' <summary>
        ''' Lays out the whole number line from left and top, using the current Width. Example:
        ''' Width 400, units 4, fraction 2 and a start indent of 40 give unitWidth (400 − 40) / 4 =
        ''' 90 and fractionWidth 45. Unit ticks sit at left + 20, 110, 200, 290 and 380. Each unit's
        ''' fraction ticks sit 45 and 90 past its unit tick, so the last one shares the next unit
        ''' tick's x.
        ''' </summary>
        Public Overloads Sub Setup(ByVal left As Integer, ByVal top As Integer, ByVal units As Integer, _
                                   ByVal startPoint As Integer, ByVal fraction As Integer, _
                                   ByVal showUnitNumbers As Boolean, ByVal font As Font)
            Dim lineHeight As Integer = 10
            Dim fractionHeight As Integer = 6
            ' The width is measured on the number startPoint + units × fraction, and 30 pixels are
            ' added. Half of the resulting indent is kept free at each end, because ticks start at
            ' left + startIndent / 2 and span Width − startIndent.
            Dim endLabel As String = (startPoint + units * fraction).ToString("n0", CultureInfo.CurrentCulture)
            Dim startIndent As Integer = Utilities.GetStringWidth(endLabel, font) + 30
            Dim labelHeight As Integer = Utilities.GetSingleLineStringHeight(endLabel, font)
            ' Height is two tick heights of 10 plus one label row. Unit ticks run from top to top
            ' + 20, and labels start at top + 20.
            Me.Height = lineHeight * 2 + labelHeight

            Me.Left = left
            ' The axis is inset 2 pixels from each side of the item.
            Me.X1 = Me.Left + 2
            Me.X2 = Me.Left + Me.Width - 2
            Me.Top = top
            ' Y1 is top + 10 minus half the line width. With LineWidth 1 that is top + 9.5.
            Me.Y1 = Me.Top + lineHeight - Me.LineWidth / 2
            Me.Y2 = Me.Top + lineHeight - Me.LineWidth / 2


            ' units and fraction are both divisors. A zero in either gives a non-finite width from
            ' the floating division rather than an exception, so both are expected to be positive.
            Dim u As XLine, unitWidth As Single = CSng((Me.Width - startIndent) / units), unitLeft As Single = CSng(left + startIndent / 2)
            Dim f As XLine, fractionWidth As Single = unitWidth / fraction, fractionLeft As Single

            ' Clearing first lets Setup run again without duplicating ticks.
            Me.UnitLines.Clear()
            Me.FractionLines.Clear()

            ' Runs units + 1 times so the last boundary also gets a tick. Every boundary except
            ' the last is followed by its fraction ticks.
            For i As Integer = 0 To units
                '- add the unit lines
                u = New XLine
                u.X1 = unitLeft : u.X2 = unitLeft
                ' fractionLeft is read before unitLeft advances, so this unit's fraction ticks
                ' start one fractionWidth to the right of its unit tick.
                fractionLeft = unitLeft + fractionWidth
                unitLeft += unitWidth
                u.Y1 = top : u.Y2 = top + lineHeight * 2
                u.Color = Me.LineColor
                u.Width = Me.LineWidth
                Me.UnitLines.Add(u)
                If i < units Then
                    '- add the fraction lines
                    For j As Integer = 0 To fraction - 1
                        f = New XLine
                        f.X1 = fractionLeft : f.X2 = fractionLeft
                        fractionLeft += fractionWidth
                        ' Fraction ticks run from top + 4 to top + 16, inside the 20-pixel span of
                        ' the unit ticks.
                        f.Y1 = top + 4 : f.Y2 = top + 4 + fractionHeight * 2
                        f.Color = Me.LineColor
                        f.Width = Me.LineWidth
                        Me.FractionLines.Add(f)
                    Next
                End If
            Next

            Dim unitNumber As Integer = startPoint, unitLabel As String = String.Empty, labelLeft As Single = CSng(left + startIndent / 2)
            Dim l As XLabel
            Me.UnitLabels.Clear()

            ' Labels go up by one per unit tick, not per fraction step, so they run from
            ' startPoint to startPoint + units.
            If showUnitNumbers = True Then
                For i As Integer = 0 To units
                    unitLabel = unitNumber.ToString("n0", CultureInfo.CurrentCulture)
                    l = New XLabel(unitLabel, font, Me.Color)
                    l.Alignment = StringAlignment.Center
                    unitNumber += 1
                    ' Each label is centred under its tick by subtracting half of the label's own
                    ' width.
                    l.Left = CInt(labelLeft - l.Width / 2)
                    l.Top = top + lineHeight * 2
                    labelLeft += unitWidth
                    l.Color = Me.Color
                    Me.UnitLabels.Add(l)
                Next
            End If

        End Sub

        ''' <summary>
        ''' Shifts the axis, every tick and every label by the same horizontal amount, so their
        ''' positions relative to each other are kept. Vertical positions are not touched.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.Left += leftAdjustment
            Me.X1 += leftAdjustment
            Me.X2 += leftAdjustment
            For Each line As XLine In Me.UnitLines
                line.AdjustLocationLeft(leftAdjustment)
            Next
            For Each line As XLine In Me.FractionLines
                line.AdjustLocationLeft(leftAdjustment)
            Next
            Dim l As XLabel = Nothing, lp As XLabel = Nothing
            For Each l In Me.UnitLabels
                lp = l
                l.Left = lp.Left + leftAdjustment
            Next
        End Sub

        ''' <summary>
        ''' Vertical counterpart of AdjustLocationLeft. Moves Top, both axis y values, all ticks and
        ''' all labels by topAdjustment.
        ''' </summary>
        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top += topAdjustment
            Me.Y1 += topAdjustment
            Me.Y2 += topAdjustment
            For Each line As XLine In Me.UnitLines
                line.AdjustLocationTop(topAdjustment)
            Next
            For Each line As XLine In Me.FractionLines
                line.AdjustLocationTop(topAdjustment)
            Next
            Dim l As XLabel = Nothing, lp As XLabel = Nothing
            For Each l In Me.UnitLabels
                lp = l
                l.Top = lp.Top + topAdjustment
            Next
        End Sub

        ''' <summary>
        ''' The tick and label collections are copied, so moving the clone leaves the original's
        ''' ticks and labels where they are.
        ''' </summary>
        Public Overrides Function Clone() As Object
            ' MemberwiseClone copies the coordinates, colors and widths by value. The collection
            ' fields would still point at the original's objects until they are replaced below.
            Dim copy As FractionLineItem = DirectCast(Me.MemberwiseClone, FractionLineItem)
            copy.UnitLabels = DirectCast(UnitLabels.Clone, XLabelCollection)
            copy.UnitLines = DirectCast(UnitLines.Clone, XLineCollection)
            copy.FractionLines = DirectCast(FractionLines.Clone, XLineCollection)
            Return copy
        End Function

        ''' <summary>
        ''' Paints in device space: each stored coordinate is multiplied by zoom, then the offset is
        ''' subtracted. Throws ArgumentNullException when the Graphics or the StringFormat is
        ''' Nothing.
        ''' </summary>
        Overrides Sub Draw(ByVal myGraphics As Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, _
            ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, _
            ByVal toPrinter As Boolean)

            If myGraphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If
            If myStringFormat Is Nothing Then
                Throw New ArgumentNullException("stringFormat")
            End If
            Dim myPen As Pen, myCap As Drawing2D.AdjustableArrowCap = Nothing
            Dim x1, x2, y1, y2, uWidth As Single
            uWidth = Me.LineWidth * zoom
            ' The axis is raised again by half the line width, rounded by CInt. Example: Top 100
            ' and LineWidth 3 give Y1 = 108.5 from Setup, and CInt(1.5) is 2, so the axis is drawn
            ' at 106.5 × zoom − offsetTop. With LineWidth 1, CInt(0.5) rounds to 0 and no shift is
            ' applied.
            Dim yOffset As Integer = CInt(Me.LineWidth / 2)
            x1 = Me.X1 * zoom - offsetLeft
            x2 = Me.X2 * zoom - offsetLeft
            y1 = (Me.Y1 - yOffset) * zoom - offsetTop
            y2 = (Me.Y2 - yOffset) * zoom - offsetTop
            myPen = New Pen(Me.LineColor, uWidth)
            ' One cap object serves as both start and end cap, so the axis gets an arrowhead at
            ' each end. The cap and the pen are disposed at the end of Draw.
            myCap = ZallaLor.MathResourceStudio7.NumberLines.NumberLineUtilities.GetAdjustableArrowHeadCap(Me.LineWidth, toPrinter, zoom)
            myPen.CustomEndCap = myCap
            myPen.CustomStartCap = myCap

            ' Turn on smoothing so the line ends blend and flat and draw the line.
            myGraphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            myGraphics.DrawLine(myPen, x1, y1, x2, y2)
            ' Smoothing is switched back off before the ticks and labels, so this method turns on
            ' anti-aliasing for the axis only.
            myGraphics.SmoothingMode = Drawing2D.SmoothingMode.None

            ' Drawing order sets the stacking: unit ticks first, fraction ticks over them, labels
            ' on top.
            For Each u As XLine In Me.UnitLines
                u.Draw(myGraphics, offsetLeft, offsetTop, zoom)
            Next
            For Each u As XLine In Me.FractionLines
                u.Draw(myGraphics, offsetLeft, offsetTop, zoom)
            Next
            For Each l As XLabel In Me.UnitLabels
                l.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next

            myPen.Dispose()
            myCap.Dispose()
        End Sub

        ''' <summary>
        ''' Always returns False; this item offers nothing to change through Edit.
        ''' </summary>
        Overrides Function Edit() As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Writes nothing and returns the writer it was given, so this item adds no XML.
        ''' </summary>
        Public Overrides Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
            Return writer
        End Function

        ''' <summary>
        ''' Ignores both arguments. Within this class, only Setup and the two Adjust methods move
        ''' the item.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
        End Sub

#End Region

    End Class

End Namespace
