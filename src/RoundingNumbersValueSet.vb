' Holds one rounding exercise: a decimal value, its digit breakdown, the place value to round to,
' and the rounded result, plus formatting and XML persistence. A caller fills DigitizedNumber and
' DecimalValue, calls SetRoundToPoint to find a digit matching the requested place value, then
' RoundValue, which needs CanBeRounded and RoundingDecimals from that step. FormattedValue shows
' the original value and GetFormattedAnswer the rounded one. WriteXml and ReadXml round-trip a
' subset of the properties by attribute position.
Imports System.Xml

Public Class RoundingNumbersValueSet
    Implements ICloneable

    'Public Properties
    Public Property Number As Long
    Public Property DecimalPlaces As Integer
    Public Property IsCurrency As Boolean
    Public Property RoundingDecimals As Integer
    Public Property DecimalValue As Decimal
    Public Property RoundTo As String = String.Empty
    Public Property CanBeRounded As Boolean
    Public Property RoundedValue As Decimal
    ''' <summary>
    ''' Created per instance, so Clone must replace this reference or the copy would share the
    ''' original's digits.
    ''' </summary>
    Public Property DigitizedNumber As New MyMath.DigitizedNumber
    Public Property RoundingMethod As String = String.Empty

    ''' <summary>
    ''' Picks a random place value from the collection and scans the digits for a match, retrying
    ''' with a new pick each time. It gives up after 101 failed attempts, leaving CanBeRounded False
    ''' and RoundTo and RoundingDecimals unchanged from before.
    ''' </summary>
    Public Sub SetRoundToPoint(ByVal selectedRoundToCollection As ArrayList)
        Dim RoundToIndex As Integer
        Dim selectedRoundToPoint As String = String.Empty
        Dim counter As Integer = 0

        Do
            'pick a random selectedRoundTo selection
            RoundToIndex = MyMath.Utilities.GetRandomInteger(0, selectedRoundToCollection.Count)
            selectedRoundToPoint = selectedRoundToCollection.Item(RoundToIndex).ToString

            'cycle thrhough digit set and set a round to point
            CanBeRounded = False
            For i As Integer = 0 To DigitizedNumber.Digits.Count - 1
                ' Only digits whose NumericValue is true can be round-to points; scanning from
                ' index 0, the first matching digit wins.
                If DigitizedNumber.Digits(i).NumericValue Then
                    If CanRoundToSelection(DigitizedNumber.Digits(i), selectedRoundToPoint) Then
                        CanBeRounded = True
                        Exit For
                    End If
                End If
            Next

            'if can be rounded to selection return to calling routine
            If CanBeRounded Then Exit Sub

            'increment counter and jump out if exausted
            counter += 1
            If counter > 100 Then Exit Sub
        Loop

    End Sub
    ''' <summary>
    ''' Same scan as the collection overload, with a single fixed place value; CanBeRounded tells
    ''' the caller whether a match was found.
    ''' </summary>
    Public Sub SetRoundToPoint(ByVal selectedRoundTo As String)
        Dim counter As Integer = 0

        Do
            'cycle through digit set and set a round to point
            CanBeRounded = False
            For i As Integer = 0 To DigitizedNumber.Digits.Count - 1
                If DigitizedNumber.Digits(i).NumericValue Then
                    If CanRoundToSelection(DigitizedNumber.Digits(i), selectedRoundTo) Then
                        CanBeRounded = True
                        Exit For
                    End If
                End If
            Next

            'if can be rounded to selection return to calling routine
            If CanBeRounded Then Exit Sub

            'increment counter and jump out if exausted
            counter += 1
            If counter > 100 Then Exit Sub
        Loop

    End Sub

    'do the actual rounding
    Public Sub RoundValue()
        If CanBeRounded Then
            ' Exactly "Common" selects away-from-zero; any other text, including the empty
            ' default, falls through to round-to-even.
            If RoundingMethod = "Common" Then
                RoundedValue = MyMath.Utilities.RoundMidPointAwayFromZero(DecimalValue, RoundingDecimals)
            Else
                RoundedValue = MyMath.Utilities.RoundMidPointToEven(DecimalValue, RoundingDecimals)
            End If
        Else
            'no rounding can be done no rounding accurs (use original value)
            RoundedValue = DecimalValue
        End If
    End Sub

    'display formats for the value 
    Public Function FormattedValue() As String
        If IsCurrency Then
            If FormWorkspace.AppSettings.DigitGrouping Then
                ' C2 always shows two decimals whatever DecimalPlaces says.
                Return (DecimalValue).ToString("C2", Globalization.CultureInfo.CurrentCulture)
            Else
                Dim currencySymbol As Char = MyMath.Utilities.GetCurrentCurrencyGroupSeparator
                Dim numString As String = (DecimalValue).ToString("C", Globalization.CultureInfo.CurrentCulture)
                ' Escape makes the separator match literally, so a "." or other regex
                ' metacharacter is not treated as a pattern; every occurrence is removed.
                Return Text.RegularExpressions.Regex.Replace(numString, Text.RegularExpressions.Regex.Escape(CStr(currencySymbol)), "")
            End If
        Else
            If FormWorkspace.AppSettings.DigitGrouping Then
                ' For example DecimalPlaces 2 builds "n2", which gives 1234.5 as 1,234.50 under an
                ' en-US culture.
                Dim numFormatString As String = "n" & DecimalPlaces
                Return (DecimalValue).ToString(numFormatString, Globalization.CultureInfo.CurrentCulture)
            Else
                Return CStr(DecimalValue)
            End If
        End If
    End Function

    Public Function GetFormattedAnswer() As String
        Dim answer As String = String.Empty
        If IsCurrency Then
            If FormWorkspace.AppSettings.DigitGrouping Then
                answer = (RoundedValue).ToString("C2", Globalization.CultureInfo.CurrentCulture)
            Else
                Dim currencySymbol As Char = MyMath.Utilities.GetCurrentCurrencyGroupSeparator
                Dim numString As String = (RoundedValue).ToString("C", Globalization.CultureInfo.CurrentCulture)
                ' This branch returns directly rather than through answer, so no trailing-zero
                ' trimming is applied to currency text.
                Return Text.RegularExpressions.Regex.Replace(numString, Text.RegularExpressions.Regex.Escape(CStr(currencySymbol)), "")
            End If
        Else
            If FormWorkspace.AppSettings.DigitGrouping Then
                Select Case DecimalPlaces
                    ' N0 produces no decimal part, so this case skips the trailing-zero trimming
                    ' done for other counts.
                    Case 0
                        answer = CStr((RoundedValue.ToString("N0", Globalization.CultureInfo.CurrentCulture)))
                    Case Else
                        Dim numFormatString As String = "N" & DecimalPlaces
                        answer = CStr((RoundedValue.ToString(numFormatString, Globalization.CultureInfo.CurrentCulture)))
                        ' The N format pads to DecimalPlaces digits, so the padded zeros are
                        ' stripped here.
                        answer = MyMath.Utilities.RemoveTrailingDecimalZerosInString(answer)
                End Select
            Else
                answer = CStr(RoundedValue)
                answer = MyMath.Utilities.RemoveTrailingDecimalZerosInString(answer)
            End If
        End If
        Return answer
    End Function

    Private Function CanRoundToSelection(ByVal digit As MyMath.Digit, ByVal selectedRoundTo As String) As Boolean
        ' On a match the digit is marked Selected, and its RoundingDecimals become the precision
        ' RoundValue uses.
        If digit.PlaceValue = selectedRoundTo Then
            digit.Selected = True
            RoundTo = selectedRoundTo
            RoundingDecimals = digit.RoundingDecimals
            Return True
        End If
        Return False
    End Function

    Public Sub Clear()
        ' Only the digit breakdown is reset; the value, settings and rounding results keep their
        ' current contents.
        DigitizedNumber.Clear()
    End Sub

    ''' <summary>
    ''' Returns the same writer so calls can be chained; when it is Nothing nothing is written and
    ''' Nothing comes back.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
        If Not writer Is Nothing Then
            writer.WriteStartElement("valueSet")
            ' Invariant culture keeps "." as the decimal separator whatever the user's culture,
            ' which ReadXml relies on.
            writer.WriteAttributeString("doubleValue", DecimalValue.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("decimalPlaces", DecimalPlaces.ToString(System.Globalization.CultureInfo.InvariantCulture))
            ' The attribute order written here is the order ReadXml reads, because ReadXml steps
            ' through attributes by position.
            writer.WriteAttributeString("roundingMethod", RoundingMethod)
            writer.WriteAttributeString("roundTo", RoundTo)
            writer.WriteAttributeString("isCurrency", CStr(IsCurrency))
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Assumes Current is positioned on a valueSet element; values are taken in attribute order,
    ''' not by name, and Number, CanBeRounded and RoundedValue are not restored.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As Xml.XPath.XPathNodeIterator)
        If Not iterator Is Nothing Then
            iterator.Current.MoveToFirstAttribute()
            DecimalValue = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            DecimalPlaces = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            RoundingMethod = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            RoundTo = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            ' CStr(IsCurrency) wrote True or False, which CBool converts back.
            IsCurrency = CBool(iterator.Current.Value)
        End If
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        ' MemberwiseClone copies the properties but shares DigitizedNumber, so that one is cloned
        ' separately next.
        Dim rvs = CType(MemberwiseClone(), RoundingNumbersValueSet)
        rvs.DigitizedNumber = CType(DigitizedNumber.Clone(), MyMath.DigitizedNumber)
        Return rvs
    End Function

End Class
