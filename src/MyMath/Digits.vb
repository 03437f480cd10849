Namespace MyMath

    <Serializable()>
    Public Class DigitRange
        Public Property Min As Long
        Public Property Max As Long
    End Class

    ''' <summary>
    ''' One character of a number as written: a digit (NumericValue) with its place, or a sign,
    ''' separator or decimal point.
    ''' </summary>
    <Serializable()>
    Public Class Digit
        Implements ICloneable

        Public Property StringValue As String = String.Empty
        Public Property NumericValue As Boolean
        ''' <summary>Index into the place value names: 5 is ones, 6 tens, 4 tenths.</summary>
        Public Property PlaceValueIndex As Integer
        Public Property PlaceValue As String = String.Empty
        Public Property RoundingDecimals As Integer
        Public Property Selected As Boolean

        Public ReadOnly Property IsNumericValue As Boolean
            Get
                Return NumericValue
            End Get
        End Property

        Public Function Clone() As Object Implements ICloneable.Clone
            Return MemberwiseClone()
        End Function
    End Class

    <Serializable()>
    Public Class DigitizedNumber
        Implements ICloneable

        Public Property Digits As New MyCollections.TCollection(Of Digit)

        Public Sub Clear()
            Digits.Clear()
        End Sub

        ''' <summary>
        ''' Splits a formatted number (e.g. "1,234.5") into its characters; digits left of the
        ''' decimal separator count up from ones (index 5), those right of it down from tenths.
        ''' </summary>
        Public Sub NumberToDigits(ByVal formattedNumber As String, ByVal decimalPlaces As Integer)
            Clear()
            If formattedNumber Is Nothing Then Return
            Dim separator As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            Dim separatorAt As Integer = formattedNumber.IndexOf(separator, StringComparison.Ordinal)
            If separatorAt < 0 Then separatorAt = formattedNumber.Length
            Dim wholeDigitsLeft As Integer = formattedNumber.Substring(0, separatorAt).Count(AddressOf Char.IsDigit)
            Dim fractionIndex As Integer = 5
            For i As Integer = 0 To formattedNumber.Length - 1
                Dim myDigit As New Digit With {.StringValue = formattedNumber(i).ToString()}
                If Char.IsDigit(formattedNumber(i)) Then
                    myDigit.NumericValue = True
                    If i < separatorAt Then
                        wholeDigitsLeft -= 1
                        myDigit.PlaceValueIndex = 5 + wholeDigitsLeft
                    Else
                        fractionIndex -= 1
                        myDigit.PlaceValueIndex = fractionIndex
                    End If
                End If
                Digits.Add(myDigit)
            Next
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim myClone As DigitizedNumber = CType(MemberwiseClone(), DigitizedNumber)
            myClone.Digits = CType(Digits.Clone(), MyCollections.TCollection(Of Digit))
            Return myClone
        End Function
    End Class

End Namespace

''' <summary>
''' The digits of a place value exercise's number.
''' </summary>
<Serializable()>
Public Class PlaceValueDigitizedNumber
    Inherits MyMath.DigitizedNumber
End Class
