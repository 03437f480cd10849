' Lays out and draws one group of display components that can combine a plain row with a stacked
' fraction: a non-fractional row, a numerator row, a denominator row, and a horizontal line under
' the numerator. Callers fill the three collections and then call Refresh so every component gets
' a font and measures itself. CalculateWidth and CalculateHeight then size the group, and
' SetLocationLeft and SetLocationTop place every component; the Adjust methods shift a group that
' is already placed. CalculateWidth must run before SetLocationLeft, and CalculateHeight before
' SetLocationTop, because each setter reads values cached by its calculation. Draw renders the
' components, and draws the fraction line only when a denominator exists.
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports System.Drawing
Imports ZallaLor.MathResourceStudio7.Components

Namespace Algebra
    Public Class ComponentGroup
        Implements ICloneable

#Region " Constructor "
        ''' <summary>
        ''' Set by CalculateHeight to the first-component height of the last non-empty row it
        ''' checks, so the denominator (plus line width) wins over the numerator, which wins over
        ''' the plain row. SetLocationTop uses it to put the numerator above the top line and the
        ''' denominator below. It keeps its previous value when all rows are empty.
        ''' </summary>
        Private _componentHeight As Integer
        ''' <summary>
        ''' Row widths cached by CalculateWidth, including symbol and exponent padding;
        ''' SetLocationLeft reads the numerator and denominator widths to center those rows within
        ''' Width.
        ''' </summary>
        Private _nonFractionalWidth As Integer
        Private _numeratorWidth As Integer
        Private _denominatorWidth As Integer

        Public Sub New()
        End Sub
#End Region

#Region " Properties "
#Region " Exposed Properties "
        ''' <summary>
        ''' Not ReadOnly because Clone replaces it with a copied collection; the property hands out
        ''' the live collection, so callers add components to it directly.
        ''' </summary>
        Private _nonFractionalComponents As New TCollection(Of DisplayComponent)

        Public ReadOnly Property NonFractionalComponents() As TCollection(Of DisplayComponent)
            Get
                Return _nonFractionalComponents
            End Get
        End Property

        Private _numeratorComponents As New TCollection(Of DisplayComponent)

        Public ReadOnly Property NumeratorComponents() As TCollection(Of DisplayComponent)
            Get
                Return _numeratorComponents
            End Get
        End Property

        Private _denominatorComponents As New TCollection(Of DisplayComponent)

        Public ReadOnly Property DenominatorComponents() As TCollection(Of DisplayComponent)
            Get
                Return _denominatorComponents
            End Get
        End Property
#End Region

        ' _fractionLine
        Private _fractionLine As New XLine

        ' _left
        Private _left As Integer
        Public Property Left() As Integer
            Get
                Return _left
            End Get
            Set(ByVal value As Integer)
                _left = value
            End Set
        End Property

        ' _width
        Private _width As Integer
        Public Property Width() As Integer
            Get
                Return _width
            End Get

            Set(ByVal value As Integer)
                _width = value
            End Set
        End Property

        ' _height
        Private _height As Integer
        Public Property Height() As Integer
            Get
                Return _height
            End Get

            Set(ByVal value As Integer)
                _height = value
            End Set
        End Property

        ' _top
        Private _top As Integer
        Public Property Top() As Integer
            Get
                Return _top
            End Get

            Set(ByVal value As Integer)
                _top = value
            End Set
        End Property

        ' _isFirstGroup
        Private _isFirstGroup As Boolean
        ''' <summary>
        ''' When True, a symbol at index 0 of any row in this group gets no padding in
        ''' SetComponentsLocationLeft.
        ''' </summary>
        Public Property IsFirstGroup() As Boolean
            Get
                Return _isFirstGroup
            End Get

            Set(ByVal value As Boolean)
                _isFirstGroup = value
            End Set
        End Property
#End Region

#Region " Methods "

        ''' <summary>
        ''' Sets the font and color on every component in all three rows, and each component
        ''' recomputes its Width and Height from them. Components of Exponent type get a font at 60%
        ''' of the base size, so a 20-point font gives 12-point exponents. This must run before
        ''' CalculateWidth and CalculateHeight, which read those sizes.
        ''' </summary>
        Public Sub Refresh(ByVal myFont As Font, ByVal myColor As Color)
            Dim newSize As Single = myFont.Size * 0.6
            Dim exponentFont As New Font(myFont.Name, newSize, myFont.Style)

            For Each component As DisplayComponent In NonFractionalComponents
                If component.DisplayType = AlgebraComponentTypeEnumeration.Exponent Then
                    component.Refresh(exponentFont, myColor)
                Else
                    component.Refresh(myFont, myColor)
                End If
            Next

            For Each component As DisplayComponent In NumeratorComponents
                If component.DisplayType = AlgebraComponentTypeEnumeration.Exponent Then
                    component.Refresh(exponentFont, myColor)
                Else
                    component.Refresh(myFont, myColor)
                End If
            Next

            For Each component As DisplayComponent In DenominatorComponents
                If component.DisplayType = AlgebraComponentTypeEnumeration.Exponent Then
                    component.Refresh(exponentFont, myColor)
                Else
                    component.Refresh(myFont, myColor)
                End If
            Next

            ' Only the line's color is set here; its coordinates come from SetLocationLeft and
            ' SetLocationTop.
            _fractionLine.Color = myColor

            exponentFont.Dispose()
        End Sub

        ''' <summary>
        ''' The three rows are compared, not summed: the group is as wide as its widest row. For
        ''' example, row widths of 30, 50 and 40 give 50. The row widths are cached for
        ''' SetLocationLeft and the result is also stored in Width.
        ''' </summary>
        Public Function CalculateWidth() As Integer
            _nonFractionalWidth = AcquireWidth(NonFractionalComponents)
            _numeratorWidth = AcquireWidth(NumeratorComponents)
            _denominatorWidth = AcquireWidth(DenominatorComponents)

            Dim maxWidth As Integer = _denominatorWidth
            If _numeratorWidth > maxWidth Then maxWidth = _numeratorWidth

            If _nonFractionalWidth > maxWidth Then maxWidth = _nonFractionalWidth

            Width = maxWidth

            Return maxWidth
        End Function

        ''' <summary>
        ''' Sums component widths plus the padding that SetComponentsLocationLeft normally inserts:
        ''' 8 for a symbol (4 on each side) and 2 before an exponent. Widths 10, symbol 6 and 10
        ''' give 10 + 14 + 10 = 34. Every symbol is padded here, while layout skips padding for a
        ''' leading symbol in the first group or a symbol after a left parenthesis.
        ''' </summary>
        Private Function AcquireWidth(ByVal components As TCollection(Of DisplayComponent)) As Integer
            Dim totalWidth As Integer

            For Each component As DisplayComponent In components
                If component.Symbol Then
                    totalWidth += component.Width + 8
                ElseIf component.DisplayType = AlgebraComponentTypeEnumeration.Exponent Then
                    totalWidth += component.Width + 2
                Else
                    totalWidth += component.Width
                End If
            Next

            Return totalWidth
        End Function

        ''' <summary>
        ''' Each row's height is taken from its first component only, and an empty row counts as 0.
        ''' The fraction line's Width is added to the denominator height.
        ''' </summary>
        Public Function CalculateHeight() As Integer
            Dim nonFractionalHeight As Integer
            If NonFractionalComponents.Count > 0 Then
                nonFractionalHeight = NonFractionalComponents(0).Height
                _componentHeight = nonFractionalHeight
            End If

            Dim numeratorHeight As Integer
            If NumeratorComponents.Count > 0 Then
                numeratorHeight = NumeratorComponents(0).Height
                _componentHeight = numeratorHeight
            End If

            Dim denominatorHeight As Integer
            If DenominatorComponents.Count > 0 Then
                denominatorHeight = DenominatorComponents(0).Height + _fractionLine.Width
                _componentHeight = denominatorHeight
            End If

            Dim maxHeight As Integer
            If numeratorHeight + denominatorHeight > nonFractionalHeight Then
                ' Half the fraction's total height is used; CInt rounds half to even. For example,
                ' numerator 20, denominator 20 + 1 and plain row 18 give CInt(41 * 0.5) = 20.
                maxHeight = CInt((numeratorHeight + denominatorHeight) * 0.5)
            Else
                maxHeight = nonFractionalHeight
            End If
            Height = maxHeight

            Return maxHeight
        End Function

        ''' <summary>
        ''' The plain row starts at leftValue, and the numerator and denominator are centered within
        ''' Width using integer halves. For example, leftValue 100, Width 50 and numerator width 30
        ''' give 100 + 25 - 15 = 110. This relies on CalculateWidth having set Width and the cached
        ''' row widths.
        ''' </summary>
        Public Sub SetLocationLeft(ByVal leftValue As Integer)
            Left = leftValue

            SetComponentsLocationLeft(leftValue, NonFractionalComponents)

            Dim numeratorLeft As Integer = leftValue + Width \ 2 - _numeratorWidth \ 2
            Dim denominatorLeft As Integer = leftValue + Width \ 2 - _denominatorWidth \ 2
            SetComponentsLocationLeft(numeratorLeft, NumeratorComponents)
            SetComponentsLocationLeft(denominatorLeft, DenominatorComponents)

            ' The line spans from leftValue to 3 units past the group's right edge.
            _fractionLine.X1 = leftValue
            _fractionLine.X2 = leftValue + Width + 3
        End Sub

        ''' <summary>
        ''' Walks one row left to right, placing each component at a running x and then advancing x
        ''' by the component's width. A symbol gets 4 units before and after it, unless it is at
        ''' index 0 of the first group or directly follows a LeftParenthesis. An exponent gets 2
        ''' units before it. With start 0, a width-10 component and then a symbol, the symbol lands
        ''' at 14 and x moves to 24 plus the symbol's width.
        ''' </summary>
        Private Sub SetComponentsLocationLeft(ByVal startLeft As Integer, ByVal components As TCollection(Of DisplayComponent))
            Dim previousLeft As Integer = startLeft

            Dim position As Integer

            For Each component As DisplayComponent In components
                If component.Symbol Then
                    ' position is the index within this row, used to look back one component.
                    If position = 0 AndAlso IsFirstGroup Then
                        component.Left = previousLeft
                    ElseIf position > 0 AndAlso components(position - 1).DisplayType = AlgebraComponentTypeEnumeration.LeftParenthesis Then
                        component.Left = previousLeft
                    Else
                        previousLeft += 4
                        component.Left = previousLeft
                        previousLeft += 4
                    End If
                ElseIf component.DisplayType = AlgebraComponentTypeEnumeration.Exponent Then
                    previousLeft += 2
                    component.Left = previousLeft
                Else
                    component.Left = previousLeft
                End If

                previousLeft += component.Width

                position += 1
            Next
        End Sub

        ''' <summary>
        ''' The plain row sits at topValue, and the numerator sits half a component height above it.
        ''' The fraction line is half a height below topValue, with the denominator under it offset
        ''' by the line's Width. For example, topValue 100 and _componentHeight 21 give 21 \ 2 = 10,
        ''' so the numerator top is 89, the line is at 110 and the denominator is at 110 plus the
        ''' line width.
        ''' </summary>
        Public Sub SetLocationTop(ByVal topValue As Integer)
            Top = topValue

            Dim numeratorTop As Integer = topValue + _componentHeight \ 2 - _componentHeight
            Dim denominatorTop As Integer = topValue + _componentHeight \ 2

            For Each component As DisplayComponent In NonFractionalComponents
                component.Top = topValue
            Next

            For Each component As DisplayComponent In NumeratorComponents
                component.Top = numeratorTop
            Next

            For Each component As DisplayComponent In DenominatorComponents
                component.Top = denominatorTop + _fractionLine.Width
            Next

            _fractionLine.Y1 = denominatorTop
            _fractionLine.Y2 = denominatorTop
        End Sub

        ''' <summary>
        ''' Shifts an already placed group sideways without rerunning layout, moving Left, every
        ''' component and both line ends by the same amount; a negative value moves left.
        ''' </summary>
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Left += leftAdjustment
            For Each component As DisplayComponent In NumeratorComponents
                component.Left += leftAdjustment
            Next

            For Each component As DisplayComponent In DenominatorComponents
                component.Left += leftAdjustment
            Next

            For Each component As DisplayComponent In NonFractionalComponents
                component.Left += leftAdjustment
            Next

            _fractionLine.X1 += leftAdjustment
            _fractionLine.X2 += leftAdjustment
        End Sub

        ''' <summary>
        ''' Vertical counterpart of AdjustLocationLeft, moving Top, every component and both line
        ''' ends together.
        ''' </summary>
        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Top += topAdjustment
            For Each component As DisplayComponent In NumeratorComponents
                component.Top += topAdjustment
            Next

            For Each component As DisplayComponent In DenominatorComponents
                component.Top += topAdjustment
            Next

            For Each component As DisplayComponent In NonFractionalComponents
                component.Top += topAdjustment
            Next

            _fractionLine.Y1 += topAdjustment
            _fractionLine.Y2 += topAdjustment
        End Sub

        ''' <summary>
        ''' Changes only the color, leaving fonts and sizes untouched, so unlike Refresh it needs no
        ''' remeasuring or new layout.
        ''' </summary>
        Public Sub ApplyFontColorChange(ByVal color As Color)
            For Each component As DisplayComponent In NumeratorComponents
                component.Color = color
            Next component

            For Each component As DisplayComponent In DenominatorComponents
                component.Color = color
            Next component

            For Each component As DisplayComponent In NonFractionalComponents
                component.Color = color
            Next component

            _fractionLine.Color = color
        End Sub

        ''' <summary>
        ''' Draws the numerator, denominator and plain rows in that order with the shared offset and
        ''' zoom. Only numerator components receive the caller's drawKey; the other rows always get
        ''' False. The line is drawn only when the denominator has components, so a numerator alone
        ''' shows no line.
        ''' </summary>
        Public Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

            For Each component As DisplayComponent In NumeratorComponents
                component.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next

            For Each component As DisplayComponent In DenominatorComponents
                component.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, False, toPrinter)
            Next

            For Each component As DisplayComponent In NonFractionalComponents
                component.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, False, toPrinter)
            Next

            If DenominatorComponents.Count > 0 Then
                _fractionLine.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        End Sub
#End Region

#Region " IClonable Members "

        ''' <summary>
        ''' MemberwiseClone copies the sizes, positions and cached widths; each collection and the
        ''' line are then cloned so the copy gets its own containers. This method does not clone the
        ''' components themselves.
        ''' </summary>
        Public Function [Clone]() As Object Implements System.ICloneable.Clone
            Dim group As ComponentGroup = CType(MemberwiseClone(), ComponentGroup)
            group._nonFractionalComponents = CType(NonFractionalComponents.Clone, TCollection(Of DisplayComponent))
            group._numeratorComponents = CType(NumeratorComponents.Clone, TCollection(Of DisplayComponent))
            group._denominatorComponents = CType(DenominatorComponents.Clone, TCollection(Of DisplayComponent))
            group._fractionLine = CType(_fractionLine.Clone, XLine)
            Return group
        End Function

#End Region

    End Class
End Namespace
