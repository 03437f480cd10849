' Builds a random spinner for probability exercises. CreateHitValues fills NumberOfSectors sectors
' with runs of consecutive integers starting at 1, counts how many sectors carry each value, and
' stores fraction, decimal and percent probability text in SpinnerWayToHit entries. It then hands
' the list to CreateOddEvenValues, which does the same for even versus odd sectors.
' CalculateSolution reads both collections to build three SpinnerQuestion items in one chosen
' format, so it must run after them. WriteXml and ReadXml carry the sector values through the
' HitValuesString text form, and Clone gives the copy its own list and collection objects.
Imports ZallaLor.MathResourceStudio7.Fractions
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports System.Xml
Imports System.Xml.XPath
Imports System.ComponentModel

Namespace Probability
    ''' <summary>
    ''' Holds one spinner's sectors, the probability entries derived from them and the questions
    ''' asked about them; the three generating methods each assign a newly built collection rather
    ''' than editing the existing one.
    ''' </summary>
    Public Class SpinnerValueSet
        Implements ICloneable
#Region "Properties"

        ''' <summary>
        ''' Count of sectors that CreateHitValues fills; 0 until set.
        ''' </summary>
        Private _numberOfSectors As Integer
        ''' <summary>
        ''' Set by CreateHitValues from GetRandomInteger(0, NumberOfSectors).
        ''' </summary>
        Private _pointerIndex As Integer
        ''' <summary>
        ''' Text form of _hitValues used only for XML: WriteXml fills it from the list and ReadXml
        ''' rebuilds the list from it.
        ''' </summary>
        Private _hitValuesString As String
        ''' <summary>
        ''' One entry per sector, so after CreateHitValues its count equals NumberOfSectors.
        ''' </summary>
        Private _hitValues As List(Of Integer)

        ''' <summary>
        ''' One entry per distinct sector value, in ascending value order starting at 1.
        ''' </summary>
        Private _waysToHitValue As TCollection(Of SpinnerWayToHit)
        ''' <summary>
        ''' Two entries after CreateOddEvenValues: index 0 counts even sectors (HitValue 0) and
        ''' index 1 odd sectors (HitValue 1).
        ''' </summary>
        Private _waysToHitOddEven As TCollection(Of SpinnerWayToHit)
        ''' <summary>
        ''' The three questions last built by CalculateSolution.
        ''' </summary>
        Private _questions As TCollection(Of SpinnerQuestion)

        Public Sub New()
            ' Assigning Nothing to an Integer stores 0.
            _numberOfSectors = Nothing
            _pointerIndex = Nothing
            _hitValuesString = String.Empty
            _hitValues = New List(Of Integer)

            _waysToHitValue = New TCollection(Of SpinnerWayToHit)
            _waysToHitOddEven = New TCollection(Of SpinnerWayToHit)
            _questions = New TCollection(Of SpinnerQuestion)
        End Sub

        <Browsable(True)>
        Public Property NumberOfSectors() As Integer
            Get
                Return _numberOfSectors
            End Get
            Set(ByVal value As Integer)
                _numberOfSectors = value
            End Set
        End Property

        <Browsable(True)>
        Public Property PointerIndex() As Integer
            Get
                Return _pointerIndex
            End Get
            Set(ByVal value As Integer)
                _pointerIndex = value
            End Set
        End Property

        <Browsable(True)>
        Public Property HitValuesString() As String
            Get
                Return _hitValuesString
            End Get
            Set(ByVal value As String)
                _hitValuesString = value
            End Set
        End Property

        Public Property HitValues() As List(Of Integer)
            Get
                Return _hitValues
            End Get
            Set(ByVal value As List(Of Integer))
                _hitValues = value
            End Set
        End Property

        Public Property WaysToHitValue() As TCollection(Of SpinnerWayToHit)
            Get
                Return _waysToHitValue
            End Get
            Set(ByVal value As TCollection(Of SpinnerWayToHit))
                _waysToHitValue = value
            End Set
        End Property

        Public Property WaysToHitOddEven() As TCollection(Of SpinnerWayToHit)
            Get
                Return _waysToHitOddEven
            End Get
            Set(ByVal value As TCollection(Of SpinnerWayToHit))
                _waysToHitOddEven = value
            End Set
        End Property

        Public Property Questions() As TCollection(Of SpinnerQuestion)
            Get
                Return _questions
            End Get
            Set(ByVal value As TCollection(Of SpinnerQuestion))
                _questions = value
            End Set
        End Property

#End Region 'Properties

        ''' <summary>
        ''' NumberOfSectors must be set first; the method fills HitValues, WaysToHitValue and,
        ''' through CreateOddEvenValues, WaysToHitOddEven.
        ''' </summary>
        Public Sub CreateHitValues()
            ' used to reduce randomness
            Dim randomnessFactor As Integer = NumberOfSectors \ 2 + 1
            ' first, choose a pointer index
            PointerIndex = GetRandomInteger(0, NumberOfSectors)

            Dim range As Integer
            ' Starts at 0 and is incremented before each use, so values begin at 1 and every pass
            ' adds the next integer, giving a list sorted ascending with no gaps.
            Dim hitValue As Integer
            Dim hitValuesList As New List(Of Integer)

            ' Runs until the list holds NumberOfSectors entries, while the inner exit fires one
            ' entry earlier, so the final pass always adds a single new value. With 6 sectors and
            ' runs of 3 and 4: 1,1,1 then 2,2 stops at five entries, and one more pass adds 3,
            ' giving 1,1,1,2,2,3. With 0 sectors the condition holds at once and the list stays
            ' empty.
            Do Until hitValuesList.Count > NumberOfSectors - 1
                ' Run length for the current value; randomnessFactor is NumberOfSectors \ 2 + 1,
                ' so with 6 sectors the call is GetRandomInteger(1, 5).
                range = GetRandomInteger(1, randomnessFactor + 1)
                hitValue += 1
                For j As Integer = 0 To range - 1
                    hitValuesList.Add(hitValue)
                    If hitValuesList.Count >= NumberOfSectors - 1 Then
                        Exit For
                    End If
                Next
            Loop

            ' next, create a list that contains individual hit items.
            ' Waystohit collection theorectically selects an item as being the only ways to hit, so it wouldn't have the duplicates that we see in the hit values
            Dim waysToHitCollection As New TCollection(Of SpinnerWayToHit)
            ' The counting below relies on the sorted, gap-free list: currentHitValue starts at 1
            ' to match the first value, and i indexes the entry added last.
            Dim waysToHit As SpinnerWayToHit = Nothing
            Dim firstHit As Boolean = True
            Dim i As Integer = -1
            Dim currentHitValue As Integer = 1
            For s As Integer = 0 To hitValuesList.Count - 1
                ' Because values only grow by one, any mismatch means the next value has begun,
                ' and the Else branch creates its entry already counting this sector.
                If hitValuesList(s) = currentHitValue Then
                    ' Only value 1 reaches this without an entry, since firstHit is cleared once
                    ' the first entry exists.
                    If firstHit Then
                        waysToHit = New SpinnerWayToHit
                        waysToHit.HitValue = currentHitValue
                        ' Every entry's denominator is the full sector count, e.g. 6 for the list
                        ' 1,1,1,2,2,3.
                        waysToHit.TotalWaysToHit = hitValuesList.Count
                        waysToHitCollection.Add(waysToHit)
                        i += 1
                        firstHit = False
                    End If
                    ' Counts this sector on the entry for the current value, which is the last one
                    ' added.
                    With waysToHitCollection(i)
                        .WaysToHitOnValue += 1
                    End With
                Else
                    currentHitValue += 1
                    waysToHit = New SpinnerWayToHit
                    waysToHit.HitValue = currentHitValue
                    waysToHit.TotalWaysToHit = hitValuesList.Count
                    With waysToHit
                        .WaysToHitOnValue += 1
                    End With
                    waysToHitCollection.Add(waysToHit)
                    i += 1
                    firstHit = False
                End If
            Next
            ' for each waytohit, calculate probability
            Dim strPercent As String = String.Empty
            Dim strDecimal As String = String.Empty
            Dim strFraction As String = String.Empty
            Dim frac As Fraction
            ' For 1,1,1,2,2,3 the entries are 3/6, 2/6 and 1/6; 3/6 gives decimal "0.5" and "50%",
            ' and 2/6 gives "0.333" and "33%".
            For v As Integer = 0 To waysToHitCollection.Count - 1
                waysToHit = waysToHitCollection(v)
                frac = New Fraction(waysToHit.WaysToHitOnValue, waysToHit.TotalWaysToHit, 0)
                frac.ToLowestTerms()
                strFraction = frac.ToString()
                ' Integer "/" yields a Double, which is converted to Decimal before rounding.
                Dim decResult As Decimal = CDec(waysToHit.WaysToHitOnValue / waysToHit.TotalWaysToHit)
                ' Decimal.Round with no mode rounds halves to even, so 1/8 stays 0.125 to three
                ' places while 12.5 percent becomes "12%"; CStr uses the current culture's decimal
                ' separator.
                strDecimal = CStr(Decimal.Round(decResult, 3))
                Dim decPercent As Decimal = decResult * 100
                decPercent = Decimal.Round(decPercent, 0)
                strPercent = CStr(decPercent) & "%"

                ' All three texts are kept so CalculateSolution can pick whichever format it is
                ' asked for.
                waysToHit.ProbabilityFractional = strFraction
                waysToHit.ProbabilityDecimal = strDecimal
                waysToHit.ProbabilityPercent = strPercent
            Next

            ' Only HitValues goes through RandomizeListOfIntegers; WaysToHitValue was built from
            ' the sorted list and stays in ascending value order.
            HitValues = RandomizeListOfIntegers(hitValuesList)
            WaysToHitValue = waysToHitCollection
            ' Odd and even counts do not depend on order, so the sorted list gives the same counts
            ' as the randomized one.
            CreateOddEvenValues(hitValuesList)
        End Sub

        ''' <summary>The odd/even entries from the sectors' values, which a saved spinner keeps.</summary>
        Public Sub CreateOddEvenValues(ByVal hitValuesList As List(Of Integer))
            Dim frac As Fraction, strFraction, strDecimal, strPercent As String
            ' build a collection of ways to hit with any odd/even
            ' first, determine number of odd, number of even
            Dim aWaysToHitCollection As New TCollection(Of SpinnerWayToHit)
            Dim aWaysToHit As SpinnerWayToHit = Nothing
            Dim numberEven As Integer = Nothing
            Dim numberOdd As Integer = Nothing
            ' Each sector counts once, as even by IsEven or else as odd, so numberEven plus
            ' numberOdd equals the list count; for 1,1,1,2,2,3 that is 2 even and 4 odd, giving
            ' "0.333" with "33%" and "0.667" with "67%".
            For ii As Integer = 0 To hitValuesList.Count - 1
                If IsEven(hitValuesList(ii)) Then
                    numberEven += 1
                Else
                    numberOdd += 1
                End If
            Next

            ' Even goes in first and odd second; CalculateSolution picks by index, and the
            ' question carries the HitValue text "0" or "1".
            aWaysToHit = New SpinnerWayToHit
            aWaysToHit.HitValue = 0
            aWaysToHit.WaysToHitOnValue = numberEven
            aWaysToHit.TotalWaysToHit = hitValuesList.Count
            aWaysToHitCollection.Add(aWaysToHit)

            aWaysToHit = New SpinnerWayToHit
            aWaysToHit.HitValue = 1
            aWaysToHit.WaysToHitOnValue = numberOdd
            aWaysToHit.TotalWaysToHit = hitValuesList.Count
            aWaysToHitCollection.Add(aWaysToHit)

            'now, calculate probabilities
            For jj As Integer = 0 To aWaysToHitCollection.Count - 1
                aWaysToHit = aWaysToHitCollection(jj)
                frac = New Fraction(aWaysToHit.WaysToHitOnValue, aWaysToHit.TotalWaysToHit, 0)
                frac.ToLowestTerms()
                strFraction = frac.ToString()
                ' With an empty list both totals are 0, and 0 / 0 as a Double is NaN, which CDec
                ' rejects with an OverflowException if the Fraction calls before it complete.
                Dim decResult As Decimal = CDec(aWaysToHit.WaysToHitOnValue / aWaysToHit.TotalWaysToHit)
                strDecimal = CStr(Decimal.Round(decResult, 3))
                Dim decPercent As Decimal = decResult * 100
                decPercent = Decimal.Round(decPercent, 0)
                strPercent = CStr(decPercent) & "%"

                aWaysToHit.ProbabilityFractional = strFraction
                aWaysToHit.ProbabilityDecimal = strDecimal
                aWaysToHit.ProbabilityPercent = strPercent

            Next

            WaysToHitOddEven = aWaysToHitCollection
        End Sub

        ''' <summary>
        ''' Needs WaysToHitValue and WaysToHitOddEven already filled, so CreateHitValues (or
        ''' CreateOddEvenValues for the odd/even part) must run first.
        ''' </summary>
        Public Sub CalculateSolution(ByVal probabilityFormat As ProbabilityFormatEnumeration)
            ' pick two probabilities
            ' pick one likely (0 or 1)
            ' choose *at random* a 'hit value' for each question
            Dim theQuestions As TCollection(Of SpinnerQuestion) = New TCollection(Of SpinnerQuestion)
            Dim theQuestion As SpinnerQuestion = Nothing
            ' The first two positions of this index list choose the two value questions, so
            ' WaysToHitValue needs at least two entries; CreateHitValues yields that for any
            ' NumberOfSectors of 2 or more, because its last pass always adds a new value.
            Dim randomIndexes As List(Of Integer) = GetScrambledIntegersList(WaysToHitValue.Count)
            Dim questionNumber As Integer

            For i As Integer = 0 To 1
                questionNumber = randomIndexes(i)
                theQuestion = New SpinnerQuestion
                theQuestion.HitValue = CStr(WaysToHitValue(questionNumber).HitValue)
                ' A format outside these three cases leaves Probability as the empty string set by
                ' the SpinnerQuestion constructor.
                Select Case probabilityFormat
                    Case ProbabilityFormatEnumeration.IsDecimal
                        theQuestion.Probability = WaysToHitValue(questionNumber).ProbabilityDecimal
                    Case ProbabilityFormatEnumeration.IsFraction
                        theQuestion.Probability = WaysToHitValue(questionNumber).ProbabilityFractional
                    Case ProbabilityFormatEnumeration.IsPercent
                        theQuestion.Probability = WaysToHitValue(questionNumber).ProbabilityPercent
                End Select
                theQuestions.Add(theQuestion)
            Next
            ' Picks index 0 (even) or 1 (odd) in WaysToHitOddEven, so the third question's
            ' HitValue "0" or "1" names a parity, not a sector value.
            questionNumber = GetRandomInteger(2)
            Dim theWayToHit As SpinnerWayToHit = WaysToHitOddEven(questionNumber)
            theQuestion = New SpinnerQuestion
            theQuestion.HitValue = CStr(theWayToHit.HitValue)
            Select Case probabilityFormat
                Case ProbabilityFormatEnumeration.IsDecimal
                    theQuestion.Probability = theWayToHit.ProbabilityDecimal
                Case ProbabilityFormatEnumeration.IsFraction
                    theQuestion.Probability = theWayToHit.ProbabilityFractional
                Case ProbabilityFormatEnumeration.IsPercent
                    theQuestion.Probability = theWayToHit.ProbabilityPercent
            End Select
            theQuestions.Add(theQuestion)

            ' Replacing the collection discards earlier questions instead of adding to them.
            Questions = theQuestions

        End Sub

#Region "Read/Write XML"

        Public Function WriteXml(ByVal myWriter As XmlWriter) As XmlWriter
            ' A Nothing writer is passed back untouched. HitValuesString is refreshed before
            ' WriteProperties so the saved text matches the current HitValues. Only the WaysToHit
            ' and Questions collections are written, not the odd/even entries.
            If myWriter IsNot Nothing Then
                'start object
                myWriter.WriteStartElement("valueSet")

                ' serialization
                HitValuesString = IntegerListToIntegerString(HitValues)

                ' write properties
                myWriter = WriteProperties(myWriter, Me, "General")
                ' write type safe collections
                myWriter = WaysToHitValue.WriteXml(myWriter, "WaysToHit")
                myWriter = Questions.WriteXml(myWriter, "Questions")

                ' end this object
                myWriter.WriteEndElement()
            End If
            ' Returns the writer from the last helper call so callers can keep chaining.
            Return myWriter
        End Function

        ''' <summary>
        ''' Properties are read first so that HitValuesString is loaded before HitValues is rebuilt
        ''' from it at the end; the collections are read by the same names WriteXml used.
        ''' </summary>
        Public Sub ReadXml(ByVal myIterator As XPathNodeIterator)
            If myIterator IsNot Nothing Then
                ' read properties
                ReadProperties(myIterator, Me, "General", False)
                ' read type safe collections
                WaysToHitValue.ReadXml(myIterator, "WaysToHit", "Probability.SpinnerWayToHit")
                Questions.ReadXml(myIterator, "Questions", "Probability.SpinnerQuestion")


                ' deserialization
                HitValues = IntegerStringToIntegerList(HitValuesString)
            End If
        End Sub
        ''' <summary>
        ''' MemberwiseClone copies the Integer and String fields but shares the references, so each
        ''' reference member is then replaced with a new List or the collection's Clone, and the
        ''' copy owns its own objects.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim myClone As SpinnerValueSet = CType(MemberwiseClone(), SpinnerValueSet)
            ' deep-copy the members that are objects (as opposed to value types)
            myClone.HitValues = New List(Of Integer)(Me.HitValues)
            myClone.WaysToHitValue = CType(Me.WaysToHitValue.Clone(), TCollection(Of SpinnerWayToHit))
            myClone.WaysToHitOddEven = CType(Me.WaysToHitOddEven.Clone(), TCollection(Of SpinnerWayToHit))
            myClone.Questions = CType(Me.Questions.Clone(), TCollection(Of SpinnerQuestion))
            Return myClone
        End Function

#End Region 'Read/Write XML

    End Class

    ''' <summary>
    ''' One probability entry: WaysToHitOnValue out of TotalWaysToHit sectors, with the same ratio
    ''' as fraction, decimal and percent text filled in by SpinnerValueSet.
    ''' </summary>
    Public Class SpinnerWayToHit
        Implements ICloneable, IDisposable, IWriteRead
#Region "Properties"

        ''' <summary>
        ''' A sector value from 1 upward in WaysToHitValue, or 0 for even and 1 for odd in
        ''' WaysToHitOddEven.
        ''' </summary>
        Private _hitValue As Integer
        ''' <summary>
        ''' Numerator: how many sectors carry this value or parity.
        ''' </summary>
        Private _waysToHitOnValue As Integer
        ''' <summary>
        ''' Denominator: the full sector count, the same in every entry of one spinner.
        ''' </summary>
        Private _totalWaysToHit As Integer
        ''' <summary>
        ''' Rounded to a whole number with a trailing "%".
        ''' </summary>
        Private _probabilityPercent As String
        ''' <summary>
        ''' Rounded to three places.
        ''' </summary>
        Private _probabilityDecimal As String
        Private _probabilityFractional As String

        Public Sub New()
            _hitValue = Nothing
            _waysToHitOnValue = Nothing
            _totalWaysToHit = Nothing
            _probabilityPercent = String.Empty
            _probabilityDecimal = String.Empty
            _probabilityFractional = String.Empty
        End Sub

        <Browsable(True)>
        Public Property HitValue() As Integer
            Get
                Return _hitValue
            End Get
            Set(ByVal value As Integer)
                _hitValue = value
            End Set
        End Property

        <Browsable(True)>
        Public Property WaysToHitOnValue() As Integer
            Get
                Return _waysToHitOnValue
            End Get
            Set(ByVal value As Integer)
                _waysToHitOnValue = value
            End Set
        End Property

        <Browsable(True)>
        Public Property TotalWaysToHit() As Integer
            Get
                Return _totalWaysToHit
            End Get
            Set(ByVal value As Integer)
                _totalWaysToHit = value
            End Set
        End Property

        <Browsable(True)>
        Public Property ProbabilityPercent() As String
            Get
                Return _probabilityPercent
            End Get
            Set(ByVal value As String)
                _probabilityPercent = value
            End Set
        End Property

        <Browsable(True)>
        Public Property ProbabilityDecimal() As String
            Get
                Return _probabilityDecimal
            End Get
            Set(ByVal value As String)
                _probabilityDecimal = value
            End Set
        End Property

        <Browsable(True)>
        Public Property ProbabilityFractional() As String
            Get
                Return _probabilityFractional
            End Get
            Set(ByVal value As String)
                _probabilityFractional = value
            End Set
        End Property

#End Region 'Properties

#Region "Read/Write XML"

        ''' <summary>
        ''' Writes one element holding the properties grouped under "Properties"; ReadXml reads the
        ''' same group name, so the two strings must change together.
        ''' </summary>
        Public Function WriteXml(ByVal myWriter As XmlWriter) As XmlWriter Implements IWriteRead.WriteXml
            If myWriter IsNot Nothing Then
                myWriter.WriteStartElement("SpinnerWayToHit", "http://www.mathpublisher.example")
                'write basic properties
                myWriter = WriteProperties(myWriter, Me, "Properties")
                myWriter.WriteEndElement() 'end this object
            End If
            Return myWriter
        End Function

        Public Sub ReadXml(ByVal myIterator As XPathNodeIterator) Implements IWriteRead.ReadXml
            If myIterator IsNot Nothing Then
                ' basic properties
                ReadProperties(myIterator, Me, "Properties", False)
            End If
        End Sub
        ''' <summary>
        ''' Every field is an Integer or a String, so the shallow copy is already independent of the
        ''' original.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Return MemberwiseClone()
        End Function

#End Region 'Read/Write XML

#Region "IDisposable Support"

        ''' <summary>
        ''' The class holds no resources, so disposing only sets this flag.
        ''' </summary>
        Private disposedValue As Boolean = False ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region 'IDisposable Support
    End Class

    ''' <summary>
    ''' One question: the value asked about, as text, and its probability text in the format
    ''' CalculateSolution was given.
    ''' </summary>
    Public Class SpinnerQuestion
        Implements ICloneable, IDisposable, IWriteRead
#Region "Properties"

        ''' <summary>
        ''' A sector value for the first two questions, or "0"/"1" for even/odd in the third.
        ''' </summary>
        Private _hitValue As String
        Private _probability As String

        Public Sub New()
            _hitValue = String.Empty
            _probability = String.Empty
        End Sub

        <Browsable(True)>
        Public Property HitValue() As String
            Get
                Return _hitValue
            End Get
            Set(ByVal value As String)
                _hitValue = value
            End Set
        End Property

        <Browsable(True)>
        Public Property Probability() As String
            Get
                Return _probability
            End Get
            Set(ByVal value As String)
                _probability = value
            End Set
        End Property

#End Region 'Properties

#Region "Read/Write XML"

        ''' <summary>
        ''' Same layout as SpinnerWayToHit.WriteXml; the "Properties" group name must match ReadXml.
        ''' </summary>
        Public Function WriteXml(ByVal myWriter As XmlWriter) As XmlWriter Implements IWriteRead.WriteXml
            If myWriter IsNot Nothing Then
                myWriter.WriteStartElement("SpinnerQuestion", "http://www.mathpublisher.example")
                'write basic properties
                myWriter = WriteProperties(myWriter, Me, "Properties")
                myWriter.WriteEndElement() 'end this object
            End If
            Return myWriter
        End Function

        Public Sub ReadXml(ByVal myIterator As XPathNodeIterator) Implements IWriteRead.ReadXml
            If myIterator IsNot Nothing Then
                ' basic properties
                ReadProperties(myIterator, Me, "Properties", False)
            End If
        End Sub
        ''' <summary>
        ''' Both fields are Strings, so the shallow copy is already independent of the original.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Return MemberwiseClone()
        End Function

#End Region 'Read/Write XML

#Region "IDisposable Support"

        ''' <summary>
        ''' Nothing is released on dispose; only this flag changes.
        ''' </summary>
        Private disposedValue As Boolean = False ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region 'IDisposable Support
    End Class

End Namespace
