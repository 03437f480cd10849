' Base type for the triangle drawings used by PythagoreanTheoremExercise. It stores position, size
' and colors, and leaves value loading, measuring, placing and drawing to subclasses. The exercise
' calls SetValues and AcquireValueForMissingSide at construction. It later calls
' RefreshStructureFormat and SetMeasurementUnit, then CalculateDimensions, then the SetLocation
' methods, and finally Draw. It reads Width and Height after measuring to size its own layout.
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Properties.Common

Namespace Geometry.Pythagorean
Public MustInherit Class Shape
	Implements ICloneable

	Private _name As String
	Public Property Name() As String
		Get
			Return _name
		End Get
		Set(value As String)
			_name = value
		End Set
	End Property

	Private _outerWidth As Integer
	Public Property OuterWidth() As Integer
		Get
			Return _outerWidth
		End Get
		Set(value As Integer)
			_outerWidth = value
		End Set
	End Property

	Private _outerHeight As Integer
	Public Property OuterHeight() As Integer
		Get
			Return _outerHeight
		End Get
		Set(value As Integer)
			_outerHeight = value
		End Set
	End Property

	Private _width As Integer
	Public Property Width() As Integer
		Get
			Return _width
		End Get
		Set(value As Integer)
			_width = value
		End Set
	End Property

	Private _height As Integer
	Public Property Height() As Integer
		Get
			Return _height
		End Get
		Set(value As Integer)
			_height = value
		End Set
	End Property

	Private _left As Integer
	Public Property Left() As Integer
		Get
			Return _left
		End Get
		Set(value As Integer)
			_left = value
		End Set
	End Property

	Private _top As Integer
	Public Property Top() As Integer
		Get
			Return _top
		End Get
		Set(value As Integer)
			_top = value
		End Set
	End Property

	Private _color As System.Drawing.Color = System.Drawing.Color.Black
	Public Property Color() As System.Drawing.Color
		Get
			Return _color
		End Get
		Set(value As System.Drawing.Color)
			_color = value
		End Set
	End Property

	Private _lineColor As System.Drawing.Color = System.Drawing.Color.Black
	Public Property LineColor() As System.Drawing.Color
		Get
			Return _lineColor
		End Get
		Set(value As System.Drawing.Color)
			_lineColor = value
		End Set
	End Property

	''' <summary>
	''' Called once, right after construction, before any formatting or measuring.
	''' </summary>
	Public MustOverride Sub SetValues(valueSet As PythagoreanTheoremValueSet)
	Public MustOverride Function AcquireValueForMissingSide() As XFractionLabel
	Public MustOverride Sub SetMeasurementUnit(measurementUnit As String)
	Public MustOverride Sub RefreshStructureFormat(font As System.Drawing.Font, reducedFont As System.Drawing.Font, color As System.Drawing.Color, keyColor As System.Drawing.Color, lineColor As System.Drawing.Color)
	''' <summary>
	''' Must set Width and Height, which the exercise uses for its inner width and for placing the
	''' answer row below the shape.
	''' </summary>
	Public MustOverride Sub CalculateDimensions()
	Public MustOverride Sub Draw(graphics As System.Drawing.Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As System.Drawing.StringFormat, drawKey As Boolean, toPrinter As Boolean)
	Public MustOverride Function Clone() As Object Implements ICloneable.Clone


	''' <summary>
	''' The Set methods give absolute positions; the Adjust methods shift by an offset and must move
	''' every drawn part so the shape stays together.
	''' </summary>
	Public MustOverride Sub SetLocationLeft(left As Integer)
	Public MustOverride Sub SetLocationTop(top As Integer)

	Public MustOverride Sub AdjustLocationLeft(leftAdjustment As Integer)
	Public MustOverride Sub AdjustLocationTop(topAdjustment As Integer)

	Public MustOverride Sub SetColor(color As System.Drawing.Color)

End Class
End Namespace
