Namespace Fractions

    ''' <summary>
    ''' A display component that draws a fraction through an XFractionLabel instead of a string. Its
    ''' size and position follow the label.
    ''' </summary>
    Public Class DisplayFractionComponent
        Inherits DisplayComponent
        Implements ICloneable

        Public Property FractionLabel As New Components.XFractionLabel

        ''' <summary>
        ''' A Solution component marks its label as a key, so the label can be drawn in the key
        ''' colour.
        ''' </summary>
        Public Sub New(type As MultipleOpsComponentTypeEnumeration, myFraction As Fraction)

            ' use parent constructor
            MyBase.New()

            ' set display type
            DisplayType = type

            ' add fraction to label
            FractionLabel.SetValues(myFraction)

            ' make key if solution
            If DisplayType = MultipleOpsComponentTypeEnumeration.Solution Then FractionLabel.IsKey = True

        End Sub

        ' refresh display values
        Public Overloads Sub Refresh(font As Drawing.Font, reducedFont As Drawing.Font, color As Drawing.Color, keycolor As Drawing.Color)

            ' update display values
            FractionLabel.Update(font, reducedFont, color, keycolor)

            ' calculate label dimensions
            CalculateDimensions()

        End Sub

        ' calculates component display dimensions
        Private Sub CalculateDimensions()

            ' The label measures itself first, and this component takes the label's size. Call
            ' this only after the label is updated with the new fonts.
            FractionLabel.CalculateDimensions()
            Width = FractionLabel.Width
            Height = FractionLabel.Height

        End Sub

        ' set left location
        Public Overrides Sub SetLocationLeft(left As Int32)

            ' set property
            MyBase.SetLocationLeft(left)

            ' adjust location of fraction label
            FractionLabel.SetHorizontalLeft(left)

        End Sub

        ' set top location
        Public Overrides Sub SetLocationTop(top As Int32)

            ' set property
            MyBase.SetLocationTop(top)

            ' adjust location of fraction label
            Dim fractionAdjustment As Int32 = CInt(FractionLabel.Height * 0.1)
            ' The label sits a tenth of its height above the component top. For example, a height
            ' of 40 moves it up by 4.
            FractionLabel.SetLocationTop(top - fractionAdjustment)

            ' don't need adjust for denominator because line is at top of reservation area

        End Sub

        ' adjust location left
        Public Overrides Sub AdjustLocationLeft(leftAdjustment As Int32)

            ' adjust property
            MyBase.AdjustLocationLeft(leftAdjustment)

            ' adjust fraction label location
            FractionLabel.AdjustLocationLeft(leftAdjustment)

        End Sub

        ' adjust location top
        Public Overrides Sub AdjustLocationTop(topAdjustment As Int32)

            ' adjust property
            MyBase.AdjustLocationTop(topAdjustment)

            ' adjust fraction label location
            FractionLabel.AdjustLocationTop(topAdjustment)

        End Sub

        ' draw component
        Public Overrides Sub Draw(graphics As System.Drawing.Graphics, offsetLeft As Integer, _
                                  offsetTop As Integer, zoom As Single, myStringFormat As System.Drawing.StringFormat, drawKey As Boolean, toPrinter As Boolean)

            ' validate input
            If graphics Is Nothing = True Then Throw New ArgumentNullException("graphics")
            If myStringFormat Is Nothing = True Then Throw New ArgumentNullException("stringFormat")

            ' draw fraction
            FractionLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        End Sub

        ' copy method
        Public Shadows Function Clone() As Object Implements ICloneable.Clone
            ' Because this shadows instead of overriding, it runs only through ICloneable or a
            ' DisplayFractionComponent reference. DisplayComponent.Clone on a base-typed reference
            ' shares FractionLabel.
            Dim copy As DisplayFractionComponent = CType(MemberwiseClone(), DisplayFractionComponent)
            ' The label gets its own copy, so moving or refreshing the copy leaves the original's
            ' label in place.
            copy.FractionLabel = DirectCast(FractionLabel.Clone(), Components.XFractionLabel)
            Return copy
        End Function

    End Class

End Namespace
