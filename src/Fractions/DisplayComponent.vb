' Holds one piece of a laid-out expression as plain text, with its font, color, measured size and
' position, and draws it onto a Graphics surface. Refresh stores the font and color and measures
' Value into Width and Height. The location methods then place or shift the component in unzoomed
' layout units. Draw scales that box and the font by the zoom factor, subtracts the offsets and
' paints Value anchored at its top-left corner. Refresh has to run before Draw, since Draw builds
' its font from Font.
Namespace Fractions

    Public Class DisplayComponent
        Implements ICloneable

        ' basic properties
        Public Property DisplayType As MultipleOpsComponentTypeEnumeration
        Public Property MyFraction As Fraction
        Public Property IsOperator As Boolean
        Public Property IsMultiplicationDotOperator As Boolean
        Public Property IsHiddenOperator As Boolean
        Public Property IsSymbol As Boolean
        ''' <summary>
        ''' Value is the text that Refresh measures and Draw paints.
        ''' </summary>
        Public Property Value As String = String.Empty
        Public Property DisplayValue As String = String.Empty
        Public Property Font As Drawing.Font
        Public Property Color As Drawing.Color
        ''' <summary>
        ''' Width and Height are in unzoomed units and are filled in by Refresh; Draw multiplies
        ''' them by the zoom.
        ''' </summary>
        Public Property Width As Int32
        Public Property Height As Int32

        ' location
        Public Property Left As Int32 ' left location of component (build from left to right)
        Public Property Top As Int32 ' top location of component (top of reservation area)

        ' parameterless constructors
        Public Sub New()

        End Sub

        ' constructor
        Public Sub New(type As MultipleOpsComponentTypeEnumeration, value As String)

            ' set properties
            DisplayType = type
            ' Me. is required because the parameter value hides the property of the same name,
            ' since VB names are case-insensitive.
            Me.Value = value

        End Sub

        ' refresh display values
        Public Overridable Overloads Sub Refresh(font As Drawing.Font, color As Drawing.Color)

            ' update display values
            Me.Font = font
            Me.Color = color

            ' calculate label dimensions
            CalculateDimensions()

        End Sub

        ' calculates component display dimensions
        Private Sub CalculateDimensions()

            Width = Utilities.GetStringWidthExact(Value, Font)
            ' Height is measured with twice the measured width passed as the width argument, so a
            ' width of 30 passes 60.
            Height = Utilities.GetStringHeight(Value, Font, Width * 2)

        End Sub

        ' set left location
        Public Overridable Sub SetLocationLeft(left As Int32)

            Me.Left = left

        End Sub

        ' set top location
        Public Overridable Sub SetLocationTop(top As Int32)

            Me.Top = top

        End Sub

        ' adjust location left
        Public Overridable Sub AdjustLocationLeft(leftAdjustment As Int32)

            ' Shifts relative to the current position; a negative adjustment moves the component
            ' left.
            Left += leftAdjustment

        End Sub

        ' adjust location top
        Public Overridable Sub AdjustLocationTop(topAdjustment As Int32)

            Top += topAdjustment

        End Sub


        ' draw component
        Public Overridable Sub Draw(graphics As System.Drawing.Graphics, offsetLeft As Integer, offsetTop As Integer, _
                                    zoom As Single, myStringFormat As System.Drawing.StringFormat, drawKey As Boolean, toPrinter As Boolean)

            ' validate input
            If graphics Is Nothing = True Then Throw New ArgumentNullException("graphics")
            If myStringFormat Is Nothing = True Then Throw New ArgumentNullException("stringFormat")

            ' create brush and font
            Using brush As New System.Drawing.SolidBrush(Color)
            ' The font is rebuilt at the zoomed size and keeps the stored font's name and style:
            ' 12 points at zoom 1.5 gives 18 points.
            Using myFont As New System.Drawing.Font(Font.Name, (Font.Size * zoom), Font.Style)

            ' define rectangle
            Dim rect As System.Drawing.RectangleF
            ' Maps layout position to drawing position: Left 40 at zoom 2 with offsetLeft 10 draws
            ' at 70.
            Dim left As Single = (Me.Left * zoom) - offsetLeft
            Dim top As Single = (Me.Top * zoom) - offsetTop
            Dim width As Single = (Me.Width * zoom)
            Dim height As Single = (Me.Height * zoom)
            rect = New System.Drawing.RectangleF(left, top, width, height)

            ' create clone of string format
            Using stringFormat As System.Drawing.StringFormat = DirectCast(myStringFormat.Clone, System.Drawing.StringFormat)
            ' The alignment is set on a clone, so the caller's StringFormat is left unchanged for
            ' later components.
            stringFormat.Alignment = Drawing.StringAlignment.Near
            stringFormat.LineAlignment = Drawing.StringAlignment.Near

            ' draw component
            graphics.DrawString(Value, myFont, brush, left, top, stringFormat)

            ' dispose of objects
            brush.Dispose()
            myFont.Dispose()
            End Using
            End Using
            End Using

        End Sub

        ' copy method
        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' This is a shallow copy: Font is shared with the object it was copied from, while the
            ' Color structure and the numbers are copied.
            Return MemberwiseClone()
        End Function

    End Class

End Namespace
