' Holds a list of decimal numbers with ordering settings, sorts the numbers into a separate result
' list, and saves and loads itself as XML. Callers fill Numbers through Copy or ReadXml, set
' Order, then call CalculateSolution to rebuild OrderedNumbers, and Numbers itself is never
' reordered. WriteXml and ReadXml must agree on attribute order, because ReadXml reads attributes
' by position rather than by name. Clone gives a separate set whose lists can change without
' affecting the original.
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports System.Globalization
Imports ZallaLor.MathResourceStudio7.MyMath
Imports System.Xml
Imports System.Xml.XPath


Public Class OrderingNumbersValueSet

    Implements ICloneable

    ''' <summary>
    ''' Input numbers in the order they were added. Copy and ReadXml only append to it, so loading
    ''' twice without clearing doubles the contents.
    ''' </summary>
    Private _numbers As New TCollection(Of Decimal)
    ''' <summary>
    ''' Sorted result, cleared and rebuilt by each CalculateSolution call, and empty until the first
    ''' call.
    ''' </summary>
    Private _orderedNumbers As New TCollection(Of Decimal)
    Private _order As OrderingNumbersOrderEnumeration
    Private _decimalPlaces As Integer
    Private _grouping As OrderingNumbersGroupingEnumeration

    ''' <summary>
    ''' The property is read-only, but it returns the live collection, so callers can add or clear
    ''' items directly.
    ''' </summary>
    Public ReadOnly Property Numbers() As TCollection(Of Decimal)
        Get
            Return _numbers
        End Get
    End Property

    Public ReadOnly Property OrderedNumbers() As TCollection(Of Decimal)
        Get
            Return _orderedNumbers
        End Get
    End Property

    Public Property Order() As OrderingNumbersOrderEnumeration
        Get
            Return _order
        End Get
        Set(ByVal value As OrderingNumbersOrderEnumeration)
            _order = value
        End Set
    End Property

    Public Property DecimalPlaces() As Integer
        Get
            Return _decimalPlaces
        End Get
        Set(ByVal value As Integer)
            _decimalPlaces = value
        End Set
    End Property

    Public Property Grouping() As OrderingNumbersGroupingEnumeration
        Get
            Return _grouping
        End Get
        Set(ByVal value As OrderingNumbersGroupingEnumeration)
            _grouping = value
        End Set
    End Property

    ''' <summary>
    ''' Runs a selection sort on a scratch copy. Each pass finds the largest (or smallest) remaining
    ''' value, appends it, and removes one matching entry so the next pass finds the next value. For
    ''' LeastToGreatest, {2,5,1} gives 1, then 2, then 5. Any Order value other than the two handled
    ''' leaves OrderedNumbers empty, and Grouping and DecimalPlaces play no part here.
    ''' </summary>
    Public Sub CalculateSolution()
        Dim tempValue As Decimal, greatestValue As Decimal, leastValue As Decimal
        ' Working on a copy keeps Numbers unchanged while values are removed pass by pass.
        Dim tempNumbers As New TCollection(Of Decimal)
        For i As Integer = 0 To Numbers.Count - 1
            tempValue = Numbers(i)
            tempNumbers.Add(tempValue)
        Next

        OrderedNumbers.Clear()
        Select Case Order
            Case OrderingNumbersOrderEnumeration.GreatestToLeast
                For j As Integer = 0 To Numbers.Count - 1
                    ' Starting from Decimal.MinValue lets the real values replace it as they are
                    ' compared.
                    greatestValue = Decimal.MinValue
                    For k As Integer = 0 To tempNumbers.Count - 1
                        tempValue = tempNumbers(k)
                        If tempValue > greatestValue Then
                            greatestValue = tempValue
                        End If
                    Next
                    OrderedNumbers.Add(greatestValue)
                    ' This loop only checks that the value is present, then calls Remove once and
                    ' stops, so each pass removes by value a single time.
                    For l As Integer = 0 To tempNumbers.Count - 1
                        tempValue = tempNumbers(l)
                        If tempValue = greatestValue Then
                            tempNumbers.Remove(greatestValue)
                            Exit For
                        End If
                    Next
                Next

            Case OrderingNumbersOrderEnumeration.LeastToGreatest
                For m As Integer = 0 To Numbers.Count - 1
                    leastValue = Decimal.MaxValue
                    For n As Integer = 0 To tempNumbers.Count - 1
                        tempValue = tempNumbers(n)
                        If tempValue <= leastValue Then
                            leastValue = tempValue
                        End If
                    Next
                    OrderedNumbers.Add(leastValue)
                    For p As Integer = 0 To tempNumbers.Count - 1
                        tempValue = tempNumbers(p)
                        If tempValue = leastValue Then
                            tempNumbers.Remove(leastValue)
                            Exit For
                        End If
                    Next
                Next

        End Select
    End Sub

    ''' <summary>
    ''' Appends rather than replaces, so Numbers must start empty to become an exact copy. Clone
    ''' relies on this by giving the clone a fresh collection first.
    ''' </summary>
    Public Sub Copy(ByVal target As TCollection(Of Decimal))
        Dim tempValue As Decimal
        For i As Integer = 0 To target.Count - 1
            tempValue = target(i)
            Numbers.Add(tempValue)
        Next
    End Sub

    ''' <summary>
    ''' Compares against Numbers, not OrderedNumbers, position by position. {1,2} and {2,1} count as
    ''' unequal even though they hold the same values.
    ''' </summary>
    Public Function IsEqual(ByVal target As TCollection(Of Decimal)) As Boolean
        Dim targetValue As Decimal, value As Decimal
        If target.Count <> Numbers.Count Then
            Return False
        End If
        For i As Integer = 0 To target.Count - 1
            targetValue = target(i)
            value = Numbers(i)
            If targetValue <> value Then
                Return False
            End If
        Next
        Return True
    End Function

    Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
        Dim number As Decimal
        ' A null writer is handed back unchanged, and nothing is written.
        If writer Is Nothing Then
            Return writer
        End If
        ' Attributes are written as order, grouping, decimalPlaces in that sequence, with the
        ' enums as their integer values, and ReadXml depends on exactly this order.
        writer.WriteStartElement("valueSet")
        writer.WriteAttributeString("order", CStr(CInt(Order)))
        writer.WriteAttributeString("grouping", CStr(CInt(Grouping)))
        writer.WriteAttributeString("decimalPlaces", DecimalPlaces.ToString(CultureInfo.InvariantCulture))
        For i As Integer = 0 To Numbers.Count - 1
            writer.WriteStartElement("number")
            number = Numbers(i)
            writer.WriteAttributeString("value", number.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        Next
        writer.WriteEndElement()
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        Dim number As Decimal
        If iterator Is Nothing Then
            Return
        End If
        ' Expects the iterator to sit on the valueSet element. Attributes are taken by position,
        ' so the first three must be order, grouping and decimalPlaces in that sequence.
        iterator.Current.MoveToFirstAttribute()
        Order = CType(CInt(iterator.Current.Value), OrderingNumbersOrderEnumeration)
        iterator.Current.MoveToNextAttribute()
        Grouping = CType(CInt(iterator.Current.Value), OrderingNumbersGroupingEnumeration)
        iterator.Current.MoveToNextAttribute()
        DecimalPlaces = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        ' Moving back to the element means MoveNext continues from the element rather than from an
        ' attribute.
        iterator.Current.MoveToParent()
        ' Each further node the iterator yields is treated as a number element whose first
        ' attribute holds the value, and the results are appended to Numbers.
        While iterator.MoveNext
            iterator.Current.MoveToFirstAttribute()
            number = Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
            Numbers.Add(number)
            iterator.Current.MoveToParent()
        End While
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim orderingNumbersValueSet As OrderingNumbersValueSet
        ' MemberwiseClone is shallow, so the clone gets its own copies of the Numbers and
        ' OrderedNumbers collections, and adding to one does not show up in the other.
        orderingNumbersValueSet = CType(MemberwiseClone(), OrderingNumbersValueSet)
        orderingNumbersValueSet._numbers = New TCollection(Of Decimal)
        orderingNumbersValueSet._orderedNumbers = New TCollection(Of Decimal)
        orderingNumbersValueSet.Copy(Numbers)
        ' Order, Grouping and DecimalPlaces already came across through MemberwiseClone.
        ' OrderedNumbers is copied too, so the clone shows the same result without another
        ' CalculateSolution call.
        For i As Integer = 0 To OrderedNumbers.Count - 1
            orderingNumbersValueSet._orderedNumbers.Add(OrderedNumbers(i))
        Next
        Return orderingNumbersValueSet
    End Function

End Class
