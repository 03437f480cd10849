' Holds the numbers of one circling exercise and works out which of them are to be circled.
' CalculateSolution fills SelectedNumbers from Numbers according to Task, and the exercise reads
' both lists when it sets label text and circle flags, so the calculation has to be rerun whenever
' Numbers changes. WriteXml and ReadXml store the grouping, the decimal places and the numbers,
' using the same attribute order and invariant number text. Clone gives the copy its own lists.
Option Strict On
Imports System.Xml
Imports System.Xml.XPath 'needed for XPathNodeIterator
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath

Public Class CircleNumbersValueSet
    Implements ICloneable

    ''' <summary>
    ''' Order matters here: the exercise pairs these numbers with its labels by position, and
    ''' IsEqual compares them element by element.
    ''' </summary>
    Private _numbers As New TCollection(Of Decimal)
    ''' <summary>
    ''' CalculateSolution derives this list, and WriteXml does not write it.
    ''' </summary>
    Private _selectedNumbers As New TCollection(Of Decimal)
    Private _decimalPlaces As Integer
    Private _grouping As CircleNumbersGroupingEnumeration
    Private _task As CircleNumbersEnumeration

    Private _smallestNumber As Decimal
    Private _biggestNumber As Decimal

    Public ReadOnly Property Numbers As TCollection(Of Decimal)
        Get
            Return _numbers
        End Get
    End Property

    Public ReadOnly Property SelectedNumbers As TCollection(Of Decimal)
        Get
            Return _selectedNumbers
        End Get
    End Property

    Public Property DecimalPlaces As Integer
        Get
            Return Me._decimalPlaces
        End Get
        Set(value As Integer)
            Me._decimalPlaces = value
        End Set
    End Property

    Public Property Grouping As CircleNumbersGroupingEnumeration
        Get
            Return Me._grouping
        End Get
        Set(value As CircleNumbersGroupingEnumeration)
            Me._grouping = value
        End Set
    End Property

    Public Property Task As CircleNumbersEnumeration
        Get
            Return Me._task
        End Get
        Set(value As CircleNumbersEnumeration)
            Me._task = value
        End Set
    End Property

    Public Property SmallestNumber As Decimal
        Get
            Return Me._smallestNumber
        End Get
        Set(value As Decimal)
            Me._smallestNumber = value
        End Set
    End Property

    Public Property BiggestNumber As Decimal
        Get
            Return Me._biggestNumber
        End Get
        Set(value As Decimal)
            Me._biggestNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Clears SelectedNumbers, then adds values according to Task: the minimum, the maximum, both,
    ''' or every odd or even number. Any other Task value leaves the list empty.
    ''' </summary>
    Public Sub CalculateSolution()

        Me.SelectedNumbers.Clear()

        ' Both properties are reset to the same fixed value, and nothing in this method assigns
        ' them afterwards.
        Me.SmallestNumber = -99999999
        Me.BiggestNumber = -99999999

        Select Case Me.Task

            Case CircleNumbersEnumeration.Smallest

                Dim currentNumber As Decimal
                Dim smallest As New Decimal(9999999)
                For loopcounter As Integer = 0 To Me.Numbers.Count - 1
                    currentNumber = Me.Numbers(loopcounter)

                    ' With <=, equal values keep the same result, so {4, 2, 2} adds 2 once.
                    If currentNumber <= smallest Then smallest = currentNumber
                Next

                Me.SelectedNumbers.Add(smallest)

            Case CircleNumbersEnumeration.Biggest
                Dim currentNumber As Decimal
                Dim biggest As New Decimal(-9999999)
                For loopcounter As Integer = 0 To Me.Numbers.Count - 1
                    currentNumber = Me.Numbers(loopcounter)

                    If currentNumber >= biggest Then biggest = currentNumber
                Next

                Me.SelectedNumbers.Add(biggest)

            ' The smallest value is added before the biggest; when all numbers are equal, as in
            ' {5, 5}, the same value is added twice.
            Case CircleNumbersEnumeration.SmallestBiggest
                Dim currentNumber As Decimal
                Dim smallest As New Decimal(9999999)
                For loopcounter As Integer = 0 To Me.Numbers.Count - 1
                    currentNumber = Me.Numbers(loopcounter)

                    If currentNumber <= smallest Then smallest = currentNumber
                Next

                Me.SelectedNumbers.Add(smallest)

                Dim biggest As New Decimal(-9999999)
                For loopcounter As Integer = 0 To Me.Numbers.Count - 1
                    currentNumber = Me.Numbers(loopcounter)

                    If currentNumber >= biggest Then biggest = currentNumber
                Next

                Me.SelectedNumbers.Add(biggest)

            Case CircleNumbersEnumeration.Odd

                ' Every qualifying entry is added, duplicates included, so Even on {2, 3, 2} gives
                ' {2, 2}; Utilities.IsEven decides parity.
                For loopcounter As Integer = 0 To Me.Numbers.Count - 1
                    If Not Utilities.IsEven(Me.Numbers(loopcounter)) Then
                        ' Then it is odd 
                        Me.SelectedNumbers.Add(Me.Numbers(loopcounter))
                    End If
                Next

            Case CircleNumbersEnumeration.Even

                For loopcounter As Integer = 0 To Me.Numbers.Count - 1
                    If Utilities.IsEven(Me.Numbers(loopcounter)) Then
                        ' Then it is even
                        Me.SelectedNumbers.Add(Me.Numbers(loopcounter))
                    End If
                Next

        End Select

    End Sub

    ''' <summary>
    ''' Appends to Numbers without clearing it, so an exact copy needs an empty collection first,
    ''' which Clone provides.
    ''' </summary>
    Public Sub Copy(ByVal target As TCollection(Of Decimal))
        Dim currentNumber As Decimal

        For counter As Integer = 0 To target.Count - 1
            currentNumber = target(counter)
            Me.Numbers.Add(currentNumber)
        Next
    End Sub

    ''' <summary>
    ''' The comparison is order sensitive, so {1, 2} and {2, 1} are not equal.
    ''' </summary>
    Public Function IsEqual(ByVal target As TCollection(Of Decimal)) As Boolean

        If target.Count <> Me.Numbers.Count Then
            Return False
        Else

            For counter As Integer = 0 To target.Count - 1
                If Me.Numbers(counter) <> target(counter) Then
                    Return False
                End If
            Next
            Return True
        End If

    End Function
    Public Function WriteXml(writer As XmlWriter) As XmlWriter
        '*****************************************************************************************

        If Not writer Is Nothing Then

            writer.WriteStartElement("valueSet")

            ' CStr on the enum writes its underlying number, which ReadXml converts back with
            ' CType.
            writer.WriteAttributeString("grouping", CStr(Me.Grouping))
            writer.WriteAttributeString("decimalPlaces", Me.DecimalPlaces.ToString(Globalization.CultureInfo.InvariantCulture))

            For count As Integer = 0 To Me.Numbers.Count - 1
                writer.WriteStartElement("number")
                ' Invariant culture keeps the written number text the same whatever the machine's
                ' locale is.
                writer.WriteAttributeString("value", Me.Numbers(count).ToString(Globalization.CultureInfo.InvariantCulture))
                writer.WriteEndElement()
            Next
            writer.WriteEndElement()
        End If

        Return writer

    End Function
    ''' <summary>
    ''' Reads attributes by position, so grouping must be the first attribute and decimal places the
    ''' second, the order in which WriteXml writes them. Each node the iterator then yields is read
    ''' through its first attribute and appended to Numbers, which is not cleared first.
    ''' </summary>
    Public Sub ReadXml(iterator As XPathNodeIterator)
        '*****************************************************************************************
        Dim currentNumber As Decimal

        If Not iterator Is Nothing Then

            iterator.Current.MoveToFirstAttribute()
            Me.Grouping = CType(iterator.Current.Value, CircleNumbersGroupingEnumeration)

            iterator.Current.MoveToNextAttribute()
            Me.DecimalPlaces = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            ' Moving back to the parent returns the navigator to the element before iteration
            ' continues.
            iterator.Current.MoveToParent()

            While iterator.MoveNext()
                iterator.Current.MoveToFirstAttribute()

                currentNumber = Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
                Me.Numbers.Add(currentNumber)

                iterator.Current.MoveToParent()
            End While

        End If

    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim newValueSet As CircleNumbersValueSet

        ' MemberwiseClone copies fields shallowly, so the collections are given their own copies
        ' below.
        newValueSet = CType(Me.MemberwiseClone, CircleNumbersValueSet)
        newValueSet._numbers = New TCollection(Of Decimal)
        newValueSet.Copy(Me.Numbers)
        ' SelectedNumbers is copied as well, so the clone already has its circled values without
        ' running CalculateSolution.
        newValueSet._selectedNumbers = New TCollection(Of Decimal)
        For counter As Integer = 0 To Me.SelectedNumbers.Count - 1
            newValueSet._selectedNumbers.Add(Me.SelectedNumbers(counter))
        Next
 
        Return newValueSet
    End Function

End Class
