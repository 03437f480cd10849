' Supplies the place value names used when a digit's place is put into words. There are 18 of
' them, indexed from hundred thousandths (0) through ones (5) up to trillions (17). Names come
' either from built-in defaults or from XML that is padded to at least 18 entries.
' GetSelectedPlaceValue uses a digit's PlaceValueIndex to look up its name and phrase it.
Option Explicit On

Imports System.Xml.XPath

Friend Module PlaceValueUtilities

    Public Function GetDefaultPlaceValueNames() As MyCollections.TCollection(Of PlaceValueName)
        Dim placeValueNames As New MyCollections.TCollection(Of PlaceValueName)()
        Dim valueName As PlaceValueName
        ' The index equals the place's power of ten plus 5. For example, index 5 is ones (10^0)
        ' and index 8 is thousands (10^3).
        For i As Integer = 0 To 17
            valueName = New PlaceValueName()
            Select Case i
                Case 0
                    valueName.Singular = "hundred thousandth"
                    valueName.Plural = "hundred thousandths"
                Case 1
                    valueName.Singular = "ten thousandth"
                    valueName.Plural = "ten thousandths"
                Case 2
                    valueName.Singular = "thousandth"
                    valueName.Plural = "thousandths"
                Case 3
                    valueName.Singular = "hundredth"
                    valueName.Plural = "hundredths"
                Case 4
                    valueName.Singular = "tenth"
                    valueName.Plural = "tenths"
                Case 5
                    valueName.Singular = "one"
                    valueName.Plural = "ones"
                Case 6
                    valueName.Singular = "ten"
                    valueName.Plural = "tens"
                Case 7
                    valueName.Singular = "hundred"
                    valueName.Plural = "hundreds"
                Case 8
                    valueName.Singular = "thousand"
                    valueName.Plural = "thousands"
                Case 9
                    valueName.Singular = "ten thousand"
                    valueName.Plural = "ten thousands"
                Case 10
                    valueName.Singular = "hundred thousand"
                    valueName.Plural = "hundred thousands"
                Case 11
                    valueName.Singular = "million"
                    valueName.Plural = "millions"
                Case 12
                    valueName.Singular = "ten million"
                    valueName.Plural = "ten millions"
                Case 13
                    valueName.Singular = "hundred million"
                    valueName.Plural = "hundred millions"
                Case 14
                    valueName.Singular = "billion"
                    valueName.Plural = "billions"
                Case 15
                    valueName.Singular = "ten billion"
                    valueName.Plural = "ten billions"
                Case 16
                    valueName.Singular = "hundred billion"
                    valueName.Plural = "hundred billions"
                Case 17
                    valueName.Singular = "trillion"
                    valueName.Plural = "trillions"
            End Select
            placeValueNames.Add(valueName)
        Next

        Return placeValueNames
    End Function

    Public Function LoadPlaceValueNames(navigator As XPathNavigator) As MyCollections.TCollection(Of PlaceValueName)
        Dim valueName As PlaceValueName
        Dim placeValueNames As MyCollections.TCollection(Of PlaceValueName) = New MyCollections.TCollection(Of PlaceValueName)()
        ' Only the first PlaceValueNames element in the given namespace is used, and each of its
        ' child elements is read as one name.
        Dim iterator As XPathNodeIterator = navigator.SelectDescendants("PlaceValueNames", "http://www.zallalor.com", True)
        If iterator.MoveNext() Then
            iterator = iterator.Current.SelectChildren(XPathNodeType.Element)
        End If

        ' If no PlaceValueNames element exists, the descendant iterator has no items, so this is
        ' skipped and the list becomes 18 blank names.
        If iterator.Count > 0 Then
            Do While iterator.MoveNext
                ' An entry that fails with InvalidCastException is kept as a blank name, so every
                ' later name stays at its place value.
                Try
                    valueName = New PlaceValueName()
                    valueName.ReadXml(iterator)
                    placeValueNames.Add(valueName)
                Catch ex As InvalidCastException
                    'eat the error.
                    placeValueNames.Add(New PlaceValueName())
                End Try    'try to read the xml.
            Loop
        End If

        'There are 18 default place value names.  If less are loaded then create default place value names until there are 18.
        If placeValueNames.Count < 18 Then
            ' Padding adds blank names, not the defaults. Example: with 15 loaded, i runs 16 to 18
            ' and adds 3. More than 18 are all kept.
            For i As Integer = placeValueNames.Count + 1 To 18
                valueName = New PlaceValueName()
                placeValueNames.Add(valueName)
            Next
        End If

        Return placeValueNames
    End Function

    Public Function GetSelectedPlaceValue(myDigit As MyMath.Digit, myPlaceValueNames As MyCollections.TCollection(Of PlaceValueName), includeNumberValue As Boolean) As String
        Dim placeValue As String = String.Empty
        Dim singularPlaceValue As String = String.Empty
        Dim pluralPlaceValue As String = String.Empty

        Try
            ' Each form falls back to the other, then to "none", so a half-filled name still
            ' reads.
            If myPlaceValueNames.Item(myDigit.PlaceValueIndex).Singular.Trim = String.Empty Then
                singularPlaceValue = myPlaceValueNames.Item(myDigit.PlaceValueIndex).Plural
            Else
                singularPlaceValue = myPlaceValueNames.Item(myDigit.PlaceValueIndex).Singular
            End If
            If myPlaceValueNames.Item(myDigit.PlaceValueIndex).Plural.Trim = String.Empty Then
                pluralPlaceValue = myPlaceValueNames.Item(myDigit.PlaceValueIndex).Singular
            Else
                pluralPlaceValue = myPlaceValueNames.Item(myDigit.PlaceValueIndex).Plural
            End If

            If pluralPlaceValue.Trim = String.Empty Then
                pluralPlaceValue = "none"
            End If
            If singularPlaceValue.Trim = String.Empty Then
                singularPlaceValue = "none"
            End If

            ' Example: digit "3" at index 6 gives "3 tens" and digit "1" gives "1 ten". Without
            ' the number, only "tens" is returned.
            If includeNumberValue = False Then
                placeValue = pluralPlaceValue
            Else
                If myDigit.StringValue = CStr(1) Then
                    placeValue = myDigit.StringValue + " " + singularPlaceValue
                Else
                    placeValue = myDigit.StringValue + " " + pluralPlaceValue
                End If
            End If
        Catch ex As Exception

        End Try
        Return placeValue
    End Function
End Module
