' Converts a CubeStackDesign into pixel-sized CubeLayer objects, places them on a page and draws
' each one as an isometric block of cubes with a Graphics object. Build copies each design layer's
' counts, flags and line collections into a new CubeLayer, sizes it, and records the stack's
' bounding width and height. SetLocationLeft and SetLocationTop then position the layers, and the
' Adjust methods shift them all by the same amount. Draw passes one Graphics, zoom, offset pair
' and StringFormat to every layer in list order, and each layer scales its unzoomed Left, Top and
' sizes by zoom before subtracting the offsets. Depth is drawn as a diagonal step of one third of
' a cube edge per depth unit, both rightward and upward, which is why the divisor 3 appears in
' sizing, placement and drawing alike.
Option Explicit On
Option Strict On
Option Infer Off

Namespace Geometry

''' <summary>
''' The order of Layers matters: SetLocationTop stacks the layers downward in list order,
''' SetLocationLeft compares every layer's depth with the last layer's, and Draw paints them in list
''' order so later layers cover earlier ones where they overlap.
''' </summary>
Public Class CubeStack
    Implements ICloneable, IDisposable

    REM Constructors & destructors------------------------------------------------------------------------------
    Public Sub New()
        MyBase.New()
        ' Creating the collection here lets Build, the location methods and Draw run on a new
        ' instance without a Nothing check; Build clears and refills this same collection instead
        ' of replacing it.
        _layers = New MyCollections.TCollection(Of CubeLayer)
        _name = String.Empty
    End Sub

    REM Constants-----------------------------------------------------------------------------------------------
    Private Const m_cubeDivisor As Integer = 3 'the cube divides each dimension proportional to this number.

    REM Properties----------------------------------------------------------------------------------------------
    Private _layers As MyCollections.TCollection(Of CubeLayer)
    ''' <summary>
    ''' The setter lets a caller swap in another collection, and Clone uses it to give the copy the
    ''' result of the collection's own Clone.
    ''' </summary>
    Public Property Layers As MyCollections.TCollection(Of CubeLayer)
        Get
            Return _layers
        End Get
        Set(value As MyCollections.TCollection(Of CubeLayer))
            _layers = value
        End Set
    End Property

    Private _name As String
    Public Property Name As String
        Get
            Return _name
        End Get
        Set(Value As String)
            _name = Value
        End Set
    End Property

    ''' <summary>
    ''' Bounding width in unzoomed pixels, set by Build; it includes the depth offset to the right
    ''' of the front face.
    ''' </summary>
    Private _width As Integer
    Public Property Width As Integer
        Get
            Return _width
        End Get
        Set(value As Integer)
            _width = value
        End Set
    End Property

    ''' <summary>
    ''' Bounding height in unzoomed pixels, set by Build, including the depth offset above the front
    ''' faces and 10 extra units.
    ''' </summary>
    Private _height As Integer
    Public Property Height As Integer
        Get
            Return _height
        End Get
        Set(value As Integer)
            _height = value
        End Set
    End Property


    ''' <summary>
    ''' The stack's own left edge as last set by SetLocationLeft or shifted by AdjustLocationLeft;
    ''' Draw works from the layers' positions, not from this value.
    ''' </summary>
    Private _left As Integer
    Public Property Left As Integer
        Get
            Return _left
        End Get
        Set(value As Integer)
            _left = value
        End Set
    End Property

    Private _top As Integer
    Public Property Top As Integer
        Get
            Return _top
        End Get
        Set(value As Integer)
            _top = value
        End Set
    End Property


    REM Methods-------------------------------------------------------------------------------------------------
    Public Sub Build(ByVal stackDesign As CubeStackDesign, ByVal cubeSize As Integer)
        ' Clearing first makes repeated Build calls replace the layers rather than append to them;
        ' the loop then creates one CubeLayer per design layer in the same order.
        Layers.Clear()
        Dim newLayer As CubeLayer
        For i As Integer = 0 To (stackDesign.Layers.Count - 1)
            newLayer = New CubeLayer
            newLayer.WidthInCubes = stackDesign.Layers(i).WidthInCubes
            newLayer.DepthInCubes = stackDesign.Layers(i).DepthInCubes
            newLayer.CubeSize = cubeSize
            newLayer.IsTopLayer = stackDesign.Layers(i).IsTopLayer
            newLayer.TopDepthLines = stackDesign.Layers(i).TopDepthLines
            newLayer.TopWidthLines = stackDesign.Layers(i).TopWidthLines
            newLayer.LeftIndentInCubes = stackDesign.Layers(i).LeftIndentInCubes
            newLayer.HasCutOut = stackDesign.Layers(i).HasCutOut
            newLayer.CutOutWidthInCubes = stackDesign.Layers(i).CutOutWidthInCubes
            newLayer.CutOutDepthInCubes = stackDesign.Layers(i).CutOutDepthInCubes
            ' Must come after CubeSize and the cube counts are set, because it derives the layer's
            ' pixel width, depth and height from them.
            newLayer.CalculateDimensions()
            Layers.Add(newLayer)
        Next

        ' cubeSize / m_cubeDivisor is Double division, so the depth offset keeps its fraction and
        ' CInt rounds only the total; for 4 cubes wide, 2 deep and cubeSize 20 the width is 80 + 2
        ' × 6.67 = 93.33, stored as 93.
        Width = CInt(stackDesign.WidthInCubes * cubeSize + stackDesign.DepthInCubes * (cubeSize / m_cubeDivisor))
        ' Uses the design's HeightInCubes rather than the number of layers; for 3 high, 2 deep and
        ' cubeSize 30 this gives 90 + 20 = 110 before the extra 10 below.
        Height = CInt(stackDesign.HeightInCubes * cubeSize + stackDesign.DepthInCubes * (cubeSize / m_cubeDivisor))
        ' These 10 units match the gap SetLocationTop leaves above the first layer.
        Height = Height + 10 'extra whitespace to make displaying/printing look better.
    End Sub

    ''' <summary>
    ''' Walks the layers from last to first so the last layer's DepthInCubes is captured as the
    ''' reference before any comparison. A layer shallower than that reference is moved right by
    ''' LeftIndentInCubes thirds of its cube size, and any other layer starts at leftValue. For
    ''' CubeSize 30, a reference depth of 4, and a layer 2 deep with indent 2, that layer's Left is
    ''' leftValue + 20. With no layers only the stack's Left changes.
    ''' </summary>
    Public Sub SetLocationLeft(ByVal leftValue As Integer)
        Left = leftValue
        Dim refDepth As Integer
        For i As Integer = (Layers.Count - 1) To 0 Step -1
            ' The first pass of the loop is the last layer, so refDepth is set before the
            ' comparison reads it, and that layer always lands at leftValue because its depth
            ' equals the reference.
            If i = (Layers.Count - 1) Then refDepth = Layers(i).DepthInCubes
            If Layers(i).DepthInCubes < refDepth Then
                Layers(i).Left = CInt(leftValue + (Layers(i).LeftIndentInCubes * (Layers(i).CubeSize / m_cubeDivisor)))
            Else
                Layers(i).Left = leftValue
            End If
        Next
    End Sub

    ''' <summary>
    ''' The first layer's top sits 10 units below topValue and each later layer one CubeSize lower,
    ''' so with topValue 0 and CubeSize 30 the tops are 10, 40 and 70 in list order.
    ''' </summary>
    Public Sub SetLocationTop(ByVal topValue As Integer)
        Top = topValue
        Dim newTop As Integer = topValue + 10
        For Each layer As CubeLayer In Layers
            layer.Top = newTop
            newTop += layer.CubeSize
        Next
    End Sub

    ''' <summary>
    ''' Shifts the stack and every layer by the same amount, keeping the indents SetLocationLeft
    ''' worked out; nothing is recomputed from the design.
    ''' </summary>
    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Left = Left + leftAdjustment
        For Each layer As CubeLayer In Layers
            layer.Left = layer.Left + leftAdjustment
        Next
    End Sub

    ''' <summary>
    ''' Vertical counterpart of AdjustLocationLeft; the spacing SetLocationTop gave the layers is
    ''' kept.
    ''' </summary>
    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Top = Top + topAdjustment
        For Each layer As CubeLayer In Layers
            layer.Top = layer.Top + topAdjustment
        Next
    End Sub

    ''' <summary>
    ''' Both arguments are checked before any layer draws, so a missing Graphics or StringFormat
    ''' fails without partial output; the stack draws nothing beyond its layers.
    ''' </summary>
    Public Sub Draw(ByVal myGraphics As Graphics, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal myStringFormat As StringFormat)

        If myGraphics Is Nothing Then Throw New ArgumentNullException("graphics")
        If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")

        For Each layer As CubeLayer In Layers
            layer.Draw(myGraphics, zoom, offsetLeft, offsetTop, myStringFormat)
        Next
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' MemberwiseClone copies the name, sizes and positions; Layers is then replaced with the
        ' result of the collection's Clone instead of keeping the reference MemberwiseClone
        ' copied.
        Dim newCopy As CubeStack = CType(Me.MemberwiseClone, CubeStack)
        newCopy.Layers = CType(Me.Layers.Clone, MyCollections.TCollection(Of CubeLayer))
        Return newCopy
    End Function

    REM IDisposable Members and Destructors (for unmanaged code)------------------------------------------------
    Private _disposed As Boolean
    Public Property Disposed() As Boolean
        Get
            Return _disposed
        End Get
        Set(value As Boolean)
            _disposed = value
        End Set
    End Property

    ''' <summary>
    ''' Neither branch does any work, so a call only marks the object as disposed, and repeated
    ''' calls leave Disposed True.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)

        If Not Disposed Then
            If disposing Then
            End If
        End If
        Disposed = True

    End Sub 'Dispose

    Public Overloads Sub Dispose() Implements System.IDisposable.Dispose
        ' Do not make this method virtual.
        ' A derived class should not be able to override this method.
        Dispose(True)
        ' This object will be cleaned up by the Dispose method.
        ' Therefore, you should call GC.SupressFinalize
        ' Take this object off the finalization queue
        ' and prevent finalization code for this object
        ' from executing a second time.
        GC.SuppressFinalize(Me)
    End Sub


    ''' <summary>
    ''' One horizontal slab of the stack, one cube tall and WidthInCubes by DepthInCubes cubes, that
    ''' holds its own pixel sizes and position and draws its outline and cube divisions.
    ''' </summary>
    Public Class CubeLayer
        Implements ICloneable, IDisposable

        REM Constructors--------------------------------------------------------------------------------------------
        Public Sub New()
            MyBase.New
            _name = String.Empty
            ' A new layer draws with the cut-out unless HasCutOut is cleared; CubeStack.Build
            ' overwrites this flag from the design.
            _hasCutOut = True
        End Sub

        REM Constants-----------------------------------------------------------------------------------------------
        Private Const m_cubeDivisor As Integer = 3 'the cube divides each dimension proportional to this number.

        REM Properties----------------------------------------------------------------------------------------------
        Private _name As String
        Public Property Name As String
            Get
                Return _name
            End Get
            Set(value As String)
                _name = value
            End Set
        End Property

        Private _cubeSize As Integer
        ''' <summary>
        ''' Unzoomed edge length of one cube; CalculateDimensions and Draw derive every size from
        ''' it.
        ''' </summary>
        Public Property CubeSize As Integer
            Get
                Return _cubeSize
            End Get
            Set(value As Integer)
                _cubeSize = value
            End Set
        End Property

        Private _widthInCubes As Integer
        Public Property WidthInCubes As Integer
            Get
                Return _widthInCubes
            End Get
            Set(value As Integer)
                _widthInCubes = value
            End Set
        End Property

        Private _depthInCubes As Integer
        Public Property DepthInCubes As Integer
            Get
                Return _depthInCubes
            End Get
            Set(value As Integer)
                _depthInCubes = value
            End Set
        End Property

        Private _topDepthLines As MyCollections.TCollection(Of TopCubeLine)
        ''' <summary>
        ''' Slanted lines across the top face, one per cube column from the left; Draw skips them
        ''' when this is Nothing, but Clone calls Clone on it and so needs it set.
        ''' </summary>
        Public Property TopDepthLines As MyCollections.TCollection(Of TopCubeLine)
            Get
                Return _topDepthLines
            End Get
            Set(value As MyCollections.TCollection(Of TopCubeLine))
                _topDepthLines = value
            End Set
        End Property

        Private _topWidthLines As MyCollections.TCollection(Of TopCubeLine)
        ''' <summary>
        ''' Horizontal lines across the top face, one per depth row from front to back, with the
        ''' same Nothing handling as TopDepthLines.
        ''' </summary>
        Public Property TopWidthLines As MyCollections.TCollection(Of TopCubeLine)
            Get
                Return _topWidthLines
            End Get
            Set(value As MyCollections.TCollection(Of TopCubeLine))
                _topWidthLines = value
            End Set
        End Property

        Private _width As Integer
        Public Property Width As Integer
            Get
                Return _width
            End Get
            Set(value As Integer)
                _width = value
            End Set
        End Property

        Private _fullWidth As Integer
        ''' <summary>
        ''' Width plus the depth offset of one third of a cube per depth unit, set by
        ''' CalculateDimensions.
        ''' </summary>
        Public Property FullWidth As Integer
            Get
                Return _fullWidth
            End Get
            Set(value As Integer)
                _fullWidth = value
            End Set
        End Property

        Private _depth As Integer
        Public Property Depth As Integer
            Get
                Return _depth
            End Get
            Set(value As Integer)
                _depth = value
            End Set
        End Property

        Private _height As Integer
        Public Property Height As Integer
            Get
                Return _height
            End Get
            Set(value As Integer)
                _height = value
            End Set
        End Property

        Private _fullHeight As Integer
        ''' <summary>
        ''' One cube plus the same depth offset, set by CalculateDimensions.
        ''' </summary>
        Public Property FullHeight As Integer
            Get
                Return _fullHeight
            End Get
            Set(value As Integer)
                _fullHeight = value
            End Set
        End Property

        Private _left As Integer
        Public Property Left As Integer
            Get
                Return _left
            End Get
            Set(value As Integer)
                _left = value
            End Set
        End Property

        Private _top As Integer
        Public Property Top As Integer
            Get
                Return _top
            End Get
            Set(value As Integer)
                _top = value
            End Set
        End Property

        Private _isTopLayer As Boolean
        Public Property IsTopLayer As Boolean
            Get
                Return _isTopLayer
            End Get
            Set(value As Boolean)
                _isTopLayer = value
            End Set
        End Property

        Private _leftIndentInCubes As Integer
        ''' <summary>
        ''' Read by CubeStack.SetLocationLeft in thirds of CubeSize, unlike the indent on each top
        ''' width line, which Draw scales by a whole cube.
        ''' </summary>
        Public Property LeftIndentInCubes As Integer
            Get
                Return _leftIndentInCubes
            End Get
            Set(value As Integer)
                _leftIndentInCubes = value
            End Set
        End Property

        Private _hasCutOut As Boolean
        Public Property HasCutOut As Boolean
            Get
                Return _hasCutOut
            End Get
            Set(value As Boolean)
                _hasCutOut = value
            End Set
        End Property

        Private _cutOutWidthInCubes As Integer
        ''' <summary>
        ''' With HasCutOut set, this and CutOutDepthInCubes size the notch removed from the right
        ''' end of the front rows of the top face.
        ''' </summary>
        Public Property CutOutWidthInCubes As Integer
            Get
                Return _cutOutWidthInCubes
            End Get
            Set(value As Integer)
                _cutOutWidthInCubes = value
            End Set
        End Property

        Private _cutOutDepthInCubes As Integer
        Public Property CutOutDepthInCubes As Integer
            Get
                Return _cutOutDepthInCubes
            End Get
            Set(value As Integer)
                _cutOutDepthInCubes = value
            End Set
        End Property

        REM Methods-------------------------------------------------------------------------------------------------
        Public Sub CalculateDimensions()
            ' Derives unzoomed sizes from the counts; for 4 wide, 3 deep and CubeSize 30, Width is
            ' 120, Depth 90, Height 30, FullWidth 120 + 3 × 10 = 150 and FullHeight 30 + 30 = 60.
            ' If CubeSize is still 0, every size comes out 0.
            Width = WidthInCubes * CubeSize
            Depth = DepthInCubes * CubeSize
            Height = CubeSize
            FullWidth = CInt(Width + (DepthInCubes * (CubeSize / m_cubeDivisor)))
            FullHeight = CInt(CubeSize + (DepthInCubes * (CubeSize / m_cubeDivisor)))
        End Sub

        Public Sub Draw(ByVal myGraphics As Graphics, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal myStringFormat As StringFormat)

            If myGraphics Is Nothing Then Throw New ArgumentNullException("graphics")
            If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")

            Dim myzoom As Single
            myzoom = CSng(0.6 * zoom)     'since the isometric shape is not drawn for small temp blocks, we are drawing 'cells' which have smaller line segments. We want the thickness of those to be zoom * .6.

            Dim myPen As New Pen(Color.Black, myzoom)

            REM geometry stuff------------------
            Dim xStart, yStart As Single
            Dim x1, y1, x2, y2, xMove, yMove, dMove As Single
            Dim w, hOverlap, c, wCutOut, hCutOut, leftIndent As Single

            ' Left and Top are unzoomed while the offsets are subtracted after scaling, so the
            ' offsets are in zoomed units; Left 100, zoom 1.5 and offsetLeft 20 put xStart at 130.
            xStart = (Left * zoom) - offsetLeft
            yStart = (Top * zoom) - offsetTop

            w = (Width * zoom)
            ' hOverlap is the zoomed cube edge and c a third of it, the step taken right and up
            ' per depth unit.
            hOverlap = (CubeSize * zoom)
            c = (hOverlap / m_cubeDivisor)

            yMove = (DepthInCubes * c)
            ' Moving yStart down by the full depth offset puts the top face's back edge at the
            ' scaled Top and leaves yStart on the front edge of the top face; for 3 deep and c =
            ' 10, yStart is 30 below the scaled Top.
            yStart = yStart + yMove

            ' When HasCutOut is False, wCutOut and hCutOut stay 0 and are not read.
            If HasCutOut Then
                wCutOut = (CutOutWidthInCubes * hOverlap)
                hCutOut = (CutOutDepthInCubes * c)
            End If

            REM Draw Top Boundary (Width)------------------

            If HasCutOut Then
                'left -
                x1 = xStart
                ' The front bottom edge stops where the notch begins; with w 120, wCutOut 30 and
                ' hCutOut 10, it runs from 0 to 90 relative to xStart.
                x2 = xStart + w - wCutOut
                y1 = yStart + hOverlap
                y2 = yStart + hOverlap
                myGraphics.DrawLine(myPen, x1, y1, x2, y2)

                'right -
                x1 = xStart + (w - wCutOut) + hCutOut
                ' The rest of the edge is pushed back one notch depth, right and up by hCutOut;
                ' with the same numbers it runs from 100 to 130, 10 units higher.
                x2 = xStart + w + hCutOut
                y1 = yStart + hOverlap - hCutOut
                y2 = yStart + hOverlap - hCutOut

                myGraphics.DrawLine(myPen, x1, y1, x2, y2)
            Else
                'If no cut-out, just draw a simple rectangle.
                x1 = xStart
                x2 = xStart + w
                y1 = yStart + hOverlap
                y2 = yStart + hOverlap

                myGraphics.DrawLine(myPen, x1, y1, x2, y2)
            End If

            REM Draw Right Boundary (Depth)------------------

            If HasCutOut Then
                'lower - 
                x1 = xStart + w - wCutOut
                ' This segment climbs from the notch's front corner at w − wCutOut to its back
                ' corner, and the next continues from w + hCutOut to the far corner at w + yMove.
                x2 = xStart + w - wCutOut + hCutOut
                y1 = yStart + hOverlap
                y2 = yStart + hOverlap - hCutOut

                myGraphics.DrawLine(myPen, x1, y1, x2, y2)

                'upper -
                x1 = xStart + w + hCutOut
                x2 = xStart + w + yMove
                y1 = yStart + hOverlap - hCutOut
                y2 = yStart + hOverlap - yMove

                myGraphics.DrawLine(myPen, x1, y1, x2, y2)
            Else
                'If no cut-out, just draw a simple rectangle.
                x1 = xStart + w
                x2 = xStart + w + yMove
                y1 = yStart + hOverlap
                y2 = yStart + hOverlap - yMove

                myGraphics.DrawLine(myPen, x1, y1, x2, y2)
            End If

            REM Draw Cubes' Dividing vertical lines on top ------------------

            If HasCutOut Then
                'main block----
                xMove = xStart

                'interior - intersecting
                Dim x2Upper As Integer = (WidthInCubes - CutOutWidthInCubes)
                ' The bound is inclusive, so it draws one more line than there are cubes left of
                ' the notch, closing both ends; for 4 wide, a cut of 1 and hOverlap 30 the lines
                ' fall at 0, 30, 60 and 90.
                For i As Integer = 0 To x2Upper
                    x1 = xMove
                    x2 = xMove
                    y1 = yStart
                    y2 = yStart + hOverlap
                    myGraphics.DrawLine(myPen, x1, y1, x2, y2)
                    xMove = xMove + hOverlap
                Next

                ' interior - exposed from above
                xMove = xStart + w - wCutOut + hCutOut
                dMove = yStart - hCutOut
                Dim y2Upper As Integer = (CutOutWidthInCubes - 1)
                ' Draws CutOutWidthInCubes lines one notch depth back; the closing line at w +
                ' hCutOut comes from the first pass of the right-face loop below.
                For i As Integer = 0 To y2Upper
                    x1 = xMove
                    x2 = xMove
                    y1 = dMove
                    y2 = dMove + hOverlap
                    myGraphics.DrawLine(myPen, x1, y1, x2, y2)
                    xMove = xMove + hOverlap
                Next

            Else
                'if no cut-out, then just draw lines across the whole width of the top Width
                xMove = xStart
                Dim width2 As Integer = WidthInCubes
                For i As Integer = 0 To width2 'this number of spaces is the width. 
                    x1 = xMove
                    x2 = xMove
                    y1 = yStart
                    y2 = yStart + hOverlap
                    myGraphics.DrawLine(myPen, x1, y1, x2, y2)

                    xMove = xMove + hOverlap
                Next
            End If

            REM Draw Cubes' Dividing diagonal or slanted lines on top ------------------

            If HasCutOut Then
                'main block----
                xMove = xStart + w + hCutOut
                dMove = yStart - hCutOut
                'interior - intersecting
                Dim x2Upper As Integer = (DepthInCubes - CutOutDepthInCubes)
                ' Starts at the notch's back right corner and steps c right and up each pass; its
                ' last line falls at w + hCutOut + (DepthInCubes − CutOutDepthInCubes) × c, which
                ' equals w + yMove, the back corner.
                For i As Integer = 0 To x2Upper
                    x1 = xMove
                    x2 = xMove
                    y1 = dMove
                    y2 = dMove + hOverlap
                    myGraphics.DrawLine(myPen, x1, y1, x2, y2)

                    xMove = xMove + c
                    dMove = dMove - c
                Next

                'interior -exposed from above
                xMove = xStart + w - wCutOut + c
                dMove = yStart - c
                Dim y2Upper As Integer = (CutOutDepthInCubes - 1)
                ' Draws CutOutDepthInCubes lines beginning one step c past the notch's front left
                ' corner; the last lands at w − wCutOut + hCutOut, where the exposed-from-above
                ' loop also starts.
                For i As Integer = 0 To y2Upper
                    x1 = xMove
                    x2 = xMove
                    y1 = dMove
                    y2 = dMove + hOverlap
                    myGraphics.DrawLine(myPen, x1, y1, x2, y2)

                    xMove = xMove + c
                    dMove = dMove - c
                Next

            Else
                xMove = xStart + w
                dMove = yStart
                Dim width2 As Integer = DepthInCubes
                ' The inclusive bound gives DepthInCubes + 1 lines from the front right edge to
                ' the back; for 3 deep and c = 10 they sit at w, w + 10, w + 20 and w + 30, each
                ' rising 10.
                For i As Integer = 0 To width2 'this number of spaces is the width.
                    x1 = xMove
                    x2 = xMove
                    y1 = dMove
                    y2 = dMove + hOverlap

                    myGraphics.DrawLine(myPen, x1, y1, x2, y2)
                    xMove = xMove + c
                    dMove = dMove - c
                Next
            End If

            REM Draw Any cubes' horizontal lines on top of block ------------------

            If HasCutOut Then

                If TopDepthLines IsNot Nothing Then
                    xMove = xStart
                    For i As Integer = 0 To (TopDepthLines.Count - 1)
                        If i < (WidthInCubes - CutOutWidthInCubes + 1) Then
                            x1 = xMove
                            x2 = xMove + TopDepthLines(i).LengthInCubes * c
                            y2 = yStart - TopDepthLines(i).LengthInCubes * c
                            y1 = yStart
                        Else
                            x1 = xMove + hCutOut
                            x2 = xMove + TopDepthLines(i).LengthInCubes * c
                            y1 = yStart - hCutOut
                            y2 = yStart - TopDepthLines(i).LengthInCubes * c
                        End If

                        myGraphics.DrawLine(myPen, x1, y1, x2, y2)
                        ' Each entry belongs to the next cube column, one cube edge to the right,
                        ' whatever its length.
                        xMove = xMove + hOverlap
                    Next
                End If
            Else
                If TopDepthLines IsNot Nothing Then
                    xMove = xStart
                    For i As Integer = 0 To (TopDepthLines.Count - 1)
                        x1 = xMove
                        x2 = xMove + TopDepthLines(i).LengthInCubes * c
                        y1 = yStart
                        y2 = yStart - TopDepthLines(i).LengthInCubes * c

                        myGraphics.DrawLine(myPen, x1, y1, x2, y2)
                        xMove = xMove + hOverlap
                    Next
                End If
            End If

            REM Draw Any cubes' sloped lines on top of block ------------------

            If HasCutOut Then
                If TopWidthLines IsNot Nothing Then
                    xMove = xStart
                    dMove = yStart
                    For i As Integer = 0 To (TopWidthLines.Count - 1)
                        leftIndent = (TopWidthLines(i).LeftIndentInCubes * hOverlap)

                        x1 = xMove + leftIndent
                        ' Rows in front of the notch's back edge lose wCutOut at their right end;
                        ' with hOverlap 30, no indent, length 4 and a 1 by 1 cut-out, row 0 runs
                        ' from 0 to 90 and row 1, shifted 10 right and up, runs from 10 to 130.
                        If i < CutOutDepthInCubes Then
                            x2 = xMove + leftIndent + TopWidthLines(i).LengthInCubes * hOverlap - wCutOut
                        Else
                            x2 = xMove + leftIndent + TopWidthLines(i).LengthInCubes * hOverlap
                        End If

                        y1 = dMove
                        y2 = dMove

                        myGraphics.DrawLine(myPen, x1, y1, x2, y2)
                        ' Each following row moves one depth step back, one third of a cube right
                        ' and up.
                        xMove = xMove + (hOverlap / m_cubeDivisor)
                        dMove = dMove - (hOverlap / m_cubeDivisor)

                    Next
                End If
            Else
                If TopWidthLines IsNot Nothing Then
                    xMove = xStart
                    dMove = yStart
                    For i As Integer = 0 To (TopWidthLines.Count - 1)
                        leftIndent = (TopWidthLines(i).LeftIndentInCubes * hOverlap)

                        x1 = xMove + leftIndent
                        x2 = xMove + leftIndent + TopWidthLines(i).LengthInCubes * hOverlap

                        y1 = dMove
                        y2 = dMove

                        myGraphics.DrawLine(myPen, x1, y1, x2, y2)
                        xMove = xMove + (hOverlap / m_cubeDivisor)
                        dMove = dMove - (hOverlap / m_cubeDivisor)

                    Next
                End If
            End If

            ' The pen is released once all lines are drawn.
            myPen.Dispose()
        End Sub

        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' Copies the sizes, flags and position, then replaces both line collections with their
            ' Clone results; both must be non-Nothing or the call throws.
            Dim newCopy As CubeLayer = CType(Me.MemberwiseClone, CubeLayer)
            newCopy.TopDepthLines = CType(Me.TopDepthLines.Clone, MyCollections.TCollection(Of TopCubeLine))
            newCopy.TopWidthLines = CType(Me.TopWidthLines.Clone, MyCollections.TCollection(Of TopCubeLine))
            Return newCopy
        End Function

        REM IDisposable Members and Destructors (for unmanaged code)------------------------------------------------
        Private _disposed As Boolean
        Public Property Disposed() As Boolean
            Get
                Return _disposed
            End Get
            Set(value As Boolean)
                _disposed = value
            End Set
        End Property

        ''' <summary>
        ''' As in CubeStack, neither branch does any work, so a call only sets Disposed.
        ''' </summary>
        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)

            If Not Disposed Then
                If disposing Then
                End If
            End If
            Disposed = True

        End Sub 'Dispose

        Public Overloads Sub Dispose() Implements System.IDisposable.Dispose
            ' Do not make this method virtual.
            ' A derived class should not be able to override this method.
            Dispose(True)
            ' This object will be cleaned up by the Dispose method.
            ' Therefore, you should call GC.SupressFinalize
            ' Take this object off the finalization queue
            ' and prevent finalization code for this object
            ' from executing a second time.
            GC.SuppressFinalize(Me)
        End Sub

    End Class

End Class
End Namespace
