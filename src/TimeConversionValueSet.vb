' Converts a time quantity between seconds, minutes, hours, days, weeks and years, then turns the
' result into a question string and a solution string that can be written to and read back from
' XML. A caller sets UnitPairName, OriginalValue and RemainderOptions and then calls
' CalculateSolution. That method picks the whole-number path (quotient plus leftover) or the
' decimal path, and each path fills ConvertedValue and both abbreviations. Only after that are the
' formatted strings built, because they use those abbreviations. WriteXml and ReadXml store and
' restore only the two formatted strings, not the numeric inputs.
Imports System.Xml
Imports System.Xml.XPath

Public Class TimeConversionValueSet
    Implements ICloneable

    ''' <summary>
    ''' Leftover of the original unit after whole-number division, for example 10 in "2 min 10 sec".
    ''' Only GetTimeConversion sets it to something other than zero, and CalculateSolution clears it
    ''' first so a value from an earlier run cannot appear in a later decimal result.
    ''' </summary>
    Private Remainder As Integer
    ''' <summary>
    ''' Must match one of the labels in the Select Case blocks exactly as spelled. Any other text
    ''' matches no case, so ConvertedValue and both abbreviations keep whatever values they held
    ''' before.
    ''' </summary>
    Public Property UnitPairName As String = String.Empty
    Public Property OriginalValue As Decimal
    Public Property ConvertedValue As Decimal
    Public Property OriginalAbbreviation As String = String.Empty
    Public Property ConvertedAbbreviation As String = String.Empty
    ''' <summary>
    ''' Remainders and NoRemainders both take the whole-number path. DecimalRemainders takes the
    ''' fractional path. Any other value runs no conversion, and only the formatting step runs.
    ''' </summary>
    Public Property RemainderOptions As TimeConversionRemaindersEnumeration
    Public Property FormattedSolution As String
    Public Property FormattedQuestion As String


    ''' <summary>
    ''' Runs the conversion chosen by RemainderOptions and then rebuilds FormattedQuestion and
    ''' FormattedSolution from the results. Call it again whenever an input property changes,
    ''' because the formatted strings are not updated automatically.
    ''' </summary>
    Public Sub CalculateSolution()
        Remainder = 0
        Select Case RemainderOptions
            Case TimeConversionRemaindersEnumeration.Remainders, TimeConversionRemaindersEnumeration.NoRemainders
                GetTimeConversion()
            Case TimeConversionRemaindersEnumeration.DecimalRemainders
                GetTimeConversionWithDecimals()
                ' Keeps four decimal places, with ties rounded away from zero. For example, 100
                ' sec to min gives 1.6666… and is shown as 1.6667.
                ConvertedValue = Decimal.Round(ConvertedValue, 4, MidpointRounding.AwayFromZero)
        End Select

        ' This runs after the conversion because OriginalAbbreviation is set inside the conversion
        ' methods. If the order were reversed, the question would show the previous abbreviation,
        ' or an empty one the first time.
        FormattedQuestion = MyMath.Utilities.NumberToCurrentCultureFormat(OriginalValue) & " " & OriginalAbbreviation
        Dim convertedString As String = MyMath.Utilities.NumberToCurrentCultureFormat(ConvertedValue)
        Dim remainderString As String = MyMath.Utilities.NumberToCurrentCultureFormat(Remainder)

        ' A zero leftover is left out of the solution. So 120 sec gives "2 min", while 130 sec
        ' gives "2 min 10 sec", with the leftover labelled in the original unit.
        If Remainder = 0 Then
            FormattedSolution = convertedString & " " & ConvertedAbbreviation
        Else
            FormattedSolution = convertedString & " " & ConvertedAbbreviation & " " & remainderString & " " & OriginalAbbreviation
        End If
    End Sub

    ''' <summary>
    ''' Handles whole-number answers. When going to a larger unit, the quotient comes from Long
    ''' integer division and the leftover comes from Decimal.Remainder. When going to a smaller
    ''' unit, it multiplies and leaves Remainder at zero, so fractional input stays fractional.
    ''' </summary>
    Private Sub GetTimeConversion()
        Select Case UnitPairName
            Case "Seconds to Minutes"
                ' CLng rounds a fractional input to a whole number before dividing, but
                ' Decimal.Remainder uses the unrounded value and CInt then rounds it. For 90.7:
                ' CLng gives 91, and 91 \ 60 = 1; the remainder is 30.7, which rounds to 31,
                ' giving "1 min 31 sec". Negative input truncates toward zero and gives a negative
                ' leftover, so -130 gives -2 and -10.
                ConvertedValue = CLng(OriginalValue) \ 60
                Remainder = CInt(Decimal.Remainder(OriginalValue, 60))
                OriginalAbbreviation = "sec"
                ConvertedAbbreviation = "min"

            Case "Seconds to Hours"
                ConvertedValue = CLng(OriginalValue) \ 3600
                Remainder = CInt(Decimal.Remainder(OriginalValue, 3600))
                OriginalAbbreviation = "sec"
                ConvertedAbbreviation = "hr"

            Case "Seconds to Days"
                ConvertedValue = CLng(OriginalValue) \ 86400
                Remainder = CInt(Decimal.Remainder(OriginalValue, 86400))
                OriginalAbbreviation = "sec"
                ConvertedAbbreviation = "dy"

            Case "Seconds to Weeks"
                ConvertedValue = CLng(OriginalValue) \ 604800
                Remainder = CInt(Decimal.Remainder(OriginalValue, 604800))
                OriginalAbbreviation = "sec"
                ConvertedAbbreviation = "wk"

            ' 31536000 is 365 × 86400, so a year here is 365 days. The minute and hour factors
            ' below (525600, 8760) use the same 365-day year.
            Case "Seconds to Years"
                ConvertedValue = CLng(OriginalValue) \ 31536000
                Remainder = CInt(Decimal.Remainder(OriginalValue, 31536000))
                OriginalAbbreviation = "sec"
                ConvertedAbbreviation = "yr"


            ' Going to a smaller unit is plain multiplication and leaves no leftover. Very large
            ' inputs can make the Decimal product exceed its range and raise an OverflowException.
            Case "Minutes to Seconds"
                ConvertedValue = OriginalValue * 60
                OriginalAbbreviation = "min"
                ConvertedAbbreviation = "sec"

            Case "Minutes to Hours"
                ConvertedValue = CLng(OriginalValue) \ 60
                Remainder = CInt(Decimal.Remainder(OriginalValue, 60))
                OriginalAbbreviation = "min"
                ConvertedAbbreviation = "hr"

            Case "Minutes to Days"
                ConvertedValue = CLng(OriginalValue) \ 1440
                Remainder = CInt(Decimal.Remainder(OriginalValue, 1440))
                OriginalAbbreviation = "min"
                ConvertedAbbreviation = "dy"

            Case "Minutes to Weeks"
                ConvertedValue = CLng(OriginalValue) \ 10080
                Remainder = CInt(Decimal.Remainder(OriginalValue, 10080))
                OriginalAbbreviation = "min"
                ConvertedAbbreviation = "wk"

            Case "Minutes to Years"
                ConvertedValue = CLng(OriginalValue) \ 525600
                Remainder = CInt(Decimal.Remainder(OriginalValue, 525600))
                OriginalAbbreviation = "min"
                ConvertedAbbreviation = "yr"

            Case "Hours to Seconds"
                ConvertedValue = OriginalValue * 3600
                OriginalAbbreviation = "hr"
                ConvertedAbbreviation = "sec"

            Case "Hours to Minutes"
                ConvertedValue = OriginalValue * 60
                OriginalAbbreviation = "hr"
                ConvertedAbbreviation = "min"

            Case "Hours to Days"
                ConvertedValue = CLng(OriginalValue) \ 24
                Remainder = CInt(Decimal.Remainder(OriginalValue, 24))
                OriginalAbbreviation = "hr"
                ConvertedAbbreviation = "dy"

            Case "Hours to Weeks"
                ConvertedValue = CLng(OriginalValue) \ 168
                Remainder = CInt(Decimal.Remainder(OriginalValue, 168))
                OriginalAbbreviation = "hr"
                ConvertedAbbreviation = "wk"

            Case "Hours to Years"
                ConvertedValue = CLng(OriginalValue) \ 8760
                Remainder = CInt(Decimal.Remainder(OriginalValue, 8760))
                OriginalAbbreviation = "hr"
                ConvertedAbbreviation = "yr"


            Case "Days to Seconds"
                ConvertedValue = OriginalValue * 86400
                OriginalAbbreviation = "dy"
                ConvertedAbbreviation = "sec"

            Case "Days to Minutes"
                ConvertedValue = OriginalValue * 1440
                OriginalAbbreviation = "dy"
                ConvertedAbbreviation = "min"

            Case "Days to Hours"
                ConvertedValue = OriginalValue * 24
                OriginalAbbreviation = "dy"
                ConvertedAbbreviation = "hr"

            Case "Days to Weeks"
                ConvertedValue = CLng(OriginalValue) \ 7
                Remainder = CInt(Decimal.Remainder(OriginalValue, 7))
                OriginalAbbreviation = "dy"
                ConvertedAbbreviation = "wk"

            Case "Days to Years"
                ConvertedValue = CLng(OriginalValue) \ 365
                Remainder = CInt(Decimal.Remainder(OriginalValue, 365))
                OriginalAbbreviation = "dy"
                ConvertedAbbreviation = "yr"


            Case "Weeks to Seconds"
                ConvertedValue = OriginalValue * 604800
                OriginalAbbreviation = "wk"
                ConvertedAbbreviation = "sec"

            Case "Weeks to Minutes"
                ConvertedValue = OriginalValue * 10080
                OriginalAbbreviation = "wk"
                ConvertedAbbreviation = "min"

            Case "Weeks to Hours"
                ConvertedValue = OriginalValue * 168
                OriginalAbbreviation = "wk"
                ConvertedAbbreviation = "hr"

            Case "Weeks to Days"
                ConvertedValue = OriginalValue * 7
                OriginalAbbreviation = "wk"
                ConvertedAbbreviation = "dy"

            ' The factor here is 52, so this pair divides by 52 weeks per year. The day-based
            ' pairs instead divide by 365 days.
            Case "Weeks to Years"
                ConvertedValue = CLng(OriginalValue) \ 52
                Remainder = CInt(Decimal.Remainder(OriginalValue, 52))
                OriginalAbbreviation = "wk"
                ConvertedAbbreviation = "yr"


            Case "Years to Seconds"
                ConvertedValue = OriginalValue * 31536000
                OriginalAbbreviation = "yr"
                ConvertedAbbreviation = "sec"

            Case "Years to Minutes"
                ConvertedValue = OriginalValue * 525600
                OriginalAbbreviation = "yr"
                ConvertedAbbreviation = "min"

            Case "Years to Hours"
                ConvertedValue = OriginalValue * 8760
                OriginalAbbreviation = "yr"
                ConvertedAbbreviation = "hr"

            Case "Years to Days"
                ConvertedValue = OriginalValue * 365
                OriginalAbbreviation = "yr"
                ConvertedAbbreviation = "dy"

            Case "Years to Weeks"
                ConvertedValue = OriginalValue * 52
                OriginalAbbreviation = "yr"
                ConvertedAbbreviation = "wk"

        End Select
    End Sub

    ''' <summary>
    ''' Same unit pairs and abbreviations as GetTimeConversion, but the larger-unit cases use
    ''' Decimal division, so the answer carries the fraction and there is no leftover.
    ''' CalculateSolution then rounds the result.
    ''' </summary>
    Private Sub GetTimeConversionWithDecimals()
        Select Case UnitPairName

            Case "Seconds to Minutes"
                ' For example, 90 sec / 60 = 1.5, so the solution is "1.5 min" with no remainder
                ' part.
                ConvertedValue = OriginalValue / 60
                OriginalAbbreviation = "sec"
                ConvertedAbbreviation = "min"

            Case "Seconds to Hours"
                ConvertedValue = OriginalValue / 3600
                OriginalAbbreviation = "sec"
                ConvertedAbbreviation = "hr"

            Case "Seconds to Days"
                ConvertedValue = OriginalValue / 86400
                OriginalAbbreviation = "sec"
                ConvertedAbbreviation = "dy"

            Case "Seconds to Weeks"
                ConvertedValue = OriginalValue / 604800
                OriginalAbbreviation = "sec"
                ConvertedAbbreviation = "wk"

            Case "Seconds to Years"
                ConvertedValue = OriginalValue / 31536000
                OriginalAbbreviation = "sec"
                ConvertedAbbreviation = "yr"


            Case "Minutes to Seconds"
                ConvertedValue = OriginalValue * 60
                OriginalAbbreviation = "min"
                ConvertedAbbreviation = "sec"

            Case "Minutes to Hours"
                ConvertedValue = OriginalValue / 60
                OriginalAbbreviation = "min"
                ConvertedAbbreviation = "hr"

            Case "Minutes to Days"
                ConvertedValue = OriginalValue / 1440
                OriginalAbbreviation = "min"
                ConvertedAbbreviation = "dy"

            Case "Minutes to Weeks"
                ConvertedValue = OriginalValue / 10080
                OriginalAbbreviation = "min"
                ConvertedAbbreviation = "wk"

            Case "Minutes to Years"
                ConvertedValue = OriginalValue / 525600
                OriginalAbbreviation = "min"
                ConvertedAbbreviation = "yr"


            Case "Hours to Seconds"
                ConvertedValue = OriginalValue * 3600
                OriginalAbbreviation = "hr"
                ConvertedAbbreviation = "sec"

            Case "Hours to Minutes"
                ConvertedValue = OriginalValue * 60
                OriginalAbbreviation = "hr"
                ConvertedAbbreviation = "min"

            Case "Hours to Days"
                ConvertedValue = OriginalValue / 24
                OriginalAbbreviation = "hr"
                ConvertedAbbreviation = "dy"

            Case "Hours to Weeks"
                ConvertedValue = OriginalValue / 168
                OriginalAbbreviation = "hr"
                ConvertedAbbreviation = "wk"

            Case "Hours to Years"
                ConvertedValue = OriginalValue / 8760
                OriginalAbbreviation = "hr"
                ConvertedAbbreviation = "yr"


            Case "Days to Seconds"
                ConvertedValue = OriginalValue * 86400
                OriginalAbbreviation = "dy"
                ConvertedAbbreviation = "sec"

            Case "Days to Minutes"
                ConvertedValue = OriginalValue * 1440
                OriginalAbbreviation = "dy"
                ConvertedAbbreviation = "min"

            Case "Days to Hours"
                ConvertedValue = OriginalValue * 24
                OriginalAbbreviation = "dy"
                ConvertedAbbreviation = "hr"

            Case "Days to Weeks"
                ConvertedValue = OriginalValue / 7
                OriginalAbbreviation = "dy"
                ConvertedAbbreviation = "wk"

            Case "Days to Years"
                ConvertedValue = OriginalValue / 365
                OriginalAbbreviation = "dy"
                ConvertedAbbreviation = "yr"


            Case "Weeks to Seconds"
                ConvertedValue = OriginalValue * 604800
                OriginalAbbreviation = "wk"
                ConvertedAbbreviation = "sec"

            Case "Weeks to Minutes"
                ConvertedValue = OriginalValue * 10080
                OriginalAbbreviation = "wk"
                ConvertedAbbreviation = "min"

            Case "Weeks to Hours"
                ConvertedValue = OriginalValue * 168
                OriginalAbbreviation = "wk"
                ConvertedAbbreviation = "hr"

            Case "Weeks to Days"
                ConvertedValue = OriginalValue * 7
                OriginalAbbreviation = "wk"
                ConvertedAbbreviation = "dy"

            Case "Weeks to Years"
                ConvertedValue = OriginalValue / 52
                OriginalAbbreviation = "wk"
                ConvertedAbbreviation = "yr"


            Case "Years to Seconds"
                ConvertedValue = OriginalValue * 31536000
                OriginalAbbreviation = "yr"
                ConvertedAbbreviation = "sec"

            Case "Years to Minutes"
                ConvertedValue = OriginalValue * 525600
                OriginalAbbreviation = "yr"
                ConvertedAbbreviation = "min"

            Case "Years to Hours"
                ConvertedValue = OriginalValue * 8760
                OriginalAbbreviation = "yr"
                ConvertedAbbreviation = "hr"

            Case "Years to Days"
                ConvertedValue = OriginalValue * 365
                OriginalAbbreviation = "yr"
                ConvertedAbbreviation = "dy"

            ' Smaller-unit cases here are identical to the whole-number path, so both modes give
            ' the same result for these pairs.
            Case "Years to Weeks"
                ConvertedValue = OriginalValue * 52
                OriginalAbbreviation = "yr"
                ConvertedAbbreviation = "wk"


        End Select

    End Sub

    ''' <summary>
    ''' Writes one valueSet element with question and solution attributes taken from the formatted
    ''' strings, so CalculateSolution must run first or those attributes will be empty or stale. It
    ''' returns the same writer so calls can be chained. If writer is Nothing, it writes nothing and
    ''' returns Nothing.
    ''' </summary>
    Function WriteXml(writer As XmlWriter) As XmlWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("question", FormattedQuestion)
            writer.WriteAttributeString("solution", FormattedSolution)
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Expects iterator.Current to be positioned on a valueSet element. It copies the question and
    ''' solution attributes back into the formatted strings, matching names without regard to case
    ''' and ignoring other attributes. Attributes that are missing leave the matching property
    ''' unchanged.
    ''' </summary>
    Sub ReadXml(iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            ' The result of this move is not checked. If the element has no attributes, the
            ' navigator stays on the element, whose name matches neither case, and the loop below
            ' then finds no next attribute.
            iterator.Current.MoveToFirstAttribute()
            Select Case iterator.Current.Name.ToLowerInvariant
                Case "question"
                    FormattedQuestion = iterator.Current.Value
                Case "solution"
                    FormattedSolution = iterator.Current.Value
            End Select

            ' The first attribute is handled separately above because MoveToFirstAttribute has
            ' already moved onto it. This loop then visits each following attribute.
            While iterator.Current.MoveToNextAttribute()
                Select Case iterator.Current.Name.ToLowerInvariant
                    Case "question"
                        FormattedQuestion = iterator.Current.Value
                    Case "solution"
                        FormattedSolution = iterator.Current.Value
                End Select
            End While
        End If
    End Sub

    ''' <summary>
    ''' Returns a shallow member-by-member copy. The fields are Decimals, an Integer, Strings and
    ''' the options value, so changing a property on the copy does not change the original.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim newTimeConversionValueSet As TimeConversionValueSet
        newTimeConversionValueSet = CType(MemberwiseClone(), TimeConversionValueSet)
        Return newTimeConversionValueSet
    End Function
End Class
