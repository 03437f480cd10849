Imports ZallaLor.MathResourceStudio7.Components

Namespace Items

    ''' <summary>
    ''' The lines of a rich text label; Height is the total that CreateRichTextLines measured.
    ''' </summary>
    Public Class RichTextLineCollection
        Inherits ObjectModel.Collection(Of RichTextLineItem)

        Public Property Height As Integer

    End Class

    ''' <summary>
    ''' A fraction typed in rich text between braces, such as {1 3/4} or {3/4}, drawn stacked.
    ''' </summary>
    Public Class RichTextFraction

        Public Property FractionalString As String = String.Empty

        Private m_label As XFractionLabel

        ''' <summary>
        ''' Builds the stacked label at (left, top) on a text line of the given height, and returns
        ''' how much narrower it is than the typed characters, so the caller can pull the text back.
        ''' </summary>
        Public Function CreateFractionLabel(left As Integer, top As Integer, height As Integer, font As Font, color As Color) As Integer
            Dim whole As String = "#"
            Dim numerator As String = "#"
            Dim denominator As String = "#"
            Dim parts() As String = FractionalString.Trim.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            For Each part As String In parts
                Dim slash As Integer = part.IndexOf("/"c)
                If slash >= 0 Then
                    numerator = part.Substring(0, slash)
                    denominator = part.Substring(slash + 1)
                Else
                    whole = part
                End If
            Next

            m_label = New XFractionLabel
            m_label.CardinalNumber.Text = whole
            m_label.Numerator.Text = numerator
            m_label.Denominator.Text = denominator
            ' The numerator and denominator take 70% of the text size.
            m_label.Update(font, New Font(font.FontFamily, font.Size * 0.7F, font.Style), color, color)
            m_label.Visible = True
            m_label.CalculateDimensions()
            m_label.SetHorizontalLeft(left)
            m_label.SetLocationTopForRichText(top, height)

            Dim typedWidth As Single = StringUtilities.GetNonBufferedStringWidthAsSingle(FractionalString, font)
            Return Math.Max(0, CInt(typedWidth) - m_label.Width)
        End Function

        Public Sub Draw(myGraphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
            If m_label Is Nothing Then Return
            m_label.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        End Sub

    End Class

End Namespace
