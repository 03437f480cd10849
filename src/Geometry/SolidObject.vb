' Defines the common contract for three-dimensional shapes that VolumeExercise builds, lays out
' and draws. The exercise passes a shape its VolumeValueSet through SetValues and reads back the
' volume and surface-area answer labels. It then styles the shape with RefreshStructureFormat and
' SetMeasurementUnit and measures it with CalculateDimensions. Finally it positions the shape with
' the SetLocation and AdjustLocation methods and draws it. The shared properties hold the size and
' position the exercise reads when arranging its answer row.
Option Explicit On 
Option Infer Off
Imports System.Drawing.Drawing2D

Namespace Geometry
Public MustInherit Class SolidObject
    Implements ICloneable

    #Region " PUBLIC MUST OVERRIDE PROPERTIES AND METHODS "

    Public MustOverride Sub SetValues(ByVal valueSet As VolumeValueSet)

    Public MustOverride Sub SetMeasurementUnit(ByVal measurementUnit As String)

    Public MustOverride Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color, ByVal lineColor As Color)

    Public MustOverride Sub CalculateDimensions()

    Public MustOverride Function AcquireVolume() As Components.XFractionLabel

    Public MustOverride Function AcquireSurfaceArea() As Components.XFractionLabel

    Public MustOverride Sub Draw(ByVal graphics As Graphics,
                                 ByVal offsetLeft As Integer,
                                 ByVal offsetTop As Integer,
                                 ByVal zoom As Single,
                                 ByVal myStringFormat As StringFormat,
                                 ByVal drawKey As Boolean,
                                 ByVal toPrinter As Boolean)

    Public MustOverride Function Clone() As Object Implements ICloneable.Clone

    Public MustOverride Sub SetLocationLeft(ByVal left As Integer)

    Public MustOverride Sub SetLocationTop(ByVal top As Integer)

    Public MustOverride Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

    Public MustOverride Sub AdjustLocationTop(ByVal topAdjustment As Integer)

    Public MustOverride Sub SetColor(color As Color)

    #End Region

    #Region " PUBLIC AND SHARED PROPERTIES AND FIELDS "

    Public Property Name() As String

    ''' <summary>
    ''' VolumeExercise reads OuterWidth and OuterHeight right after calling CalculateDimensions to
    ''' size and place the answer row, so an override needs them current by the time that call
    ''' returns.
    ''' </summary>
    Public Property OuterWidth() As Integer

    Public Property OuterHeight() As Integer

    Public Property Width() As Integer

    Public Property Height() As Integer

    Public Property Depth() As Integer

    Public Property SlantHeight() As Decimal

    Public Property ShapeHeight() As Integer

    Public Property Left() As Integer

    Public Property Top() As Integer

    Public Property Color() As Color = System.Drawing.Color.Black

    Public Property LineColor() As Color = System.Drawing.Color.Black

    Public Property FractionalValues() As VolumeFractionalEnumeration

    ''' <summary>
    ''' One generator is shared by every shape instance. Ticks Mod 2147483647 always falls in 0 to
    ''' 2147483646, so CInt cannot overflow even though Ticks is a Long.
    ''' </summary>
    Public Shared MyRandom As New Random(CInt(Date.Now.Ticks Mod 2147483647))

    #End Region

End Class
End Namespace
