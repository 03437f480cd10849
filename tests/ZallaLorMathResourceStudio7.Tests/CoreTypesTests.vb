Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Fractions
Imports ZallaLor.MathResourceStudio7.MyCollections

''' <summary>
''' Fraction arithmetic and forms, XML round trips, TCollection copies and balanced random integers,
''' each checked on small worked values.
''' </summary>
Public Class CoreTypesTests

    <Fact>
    Public Sub FractionSumIsInLowestTerms()
        ' 1/2 + 1/3 = 3/6 + 2/6 = 5/6, already in lowest terms, with no whole part.
        Dim sum As Fraction = New Fraction(1, 2, 0) + New Fraction(1, 3, 0)
        Assert.Equal(5L, sum.Numerator)
        Assert.Equal(6L, sum.Denominator)
        Assert.Equal(0L, sum.CardinalNumber)
    End Sub

    <Fact>
    Public Sub MixedNumbersMultiplyAndNormalizeToAWholeNumber()
        ' 1½ × 2/3 = 3/2 × 2/3 = 6/6, and Normalize(True) turns that into the whole number 1 with
        ' numerator 0.
        Dim product As Fraction = New Fraction(1, 2, 1) * New Fraction(2, 3, 0)
        product.Normalize(True)
        Assert.Equal(1L, product.CardinalNumber)
        Assert.Equal(0L, product.Numerator)
    End Sub

    <Fact>
    Public Sub DivisionAndSubtractionGiveNegativeResults()
        ' 1/4 − 1¾ = 1/4 − 7/4 = −6/4 = −1.5, and 1/2 ÷ 1/4 = 2.
        Dim difference As Fraction = New Fraction(1, 4, 0) - New Fraction(3, 4, 1)
        difference.Normalize(True)
        Assert.Equal(-1.5D, difference.ToDecimal())
        Dim quotient As Fraction = New Fraction(1, 2, 0) / New Fraction(1, 4, 0)
        Assert.Equal(2D, quotient.ToDecimal())
    End Sub

    <Fact>
    Public Sub FractionReducesAndChangesForm()
        Dim fraction As New Fraction(6, 8, 0)
        fraction.ToLowestTerms()
        Assert.Equal(3L, fraction.Numerator)
        Assert.Equal(4L, fraction.Denominator)

        ' 2⅓ becomes (2 × 3 + 1)/3 = 7/3, then goes back to 2 1/3.
        Dim improper As New Fraction(1, 3, 2)
        improper.ToImproperFraction()
        Assert.Equal(7L, improper.Numerator)
        Assert.Equal(0L, improper.CardinalNumber)
        improper.ToMixedNumber()
        Assert.Equal(2L, improper.CardinalNumber)
        Assert.Equal(1L, improper.Numerator)
    End Sub

    <Fact>
    Public Sub NegativeMixedNumberKeepsItsSignOnTheCardinalNumber()
        Dim fraction As New Fraction(1, 4, 2)
        ' ToNegative on 2¼ gives −2.25; as an improper fraction the sign moves to the numerator,
        ' giving −9/4.
        fraction.ToNegative()
        Assert.Equal(-2.25D, fraction.ToDecimal())
        fraction.ToImproperFraction()
        Assert.Equal(-9L, fraction.Numerator)
    End Sub

    <Fact>
    Public Sub DecimalBecomesAFraction()
        Dim fraction As New Fraction(2.75D, False)
        fraction.Normalize(True)
        Assert.Equal(2L, fraction.CardinalNumber)
        Assert.Equal(3L, fraction.Numerator)
        Assert.Equal(4L, fraction.Denominator)
        ' With the flag True, 0.33 comes back as 1/3.
        Dim third As New Fraction(0.33D, True)
        Assert.Equal(1L, third.Numerator)
        Assert.Equal(3L, third.Denominator)
    End Sub

    <Fact>
    Public Sub FractionXmlRoundTrip()
        Dim original As New Fraction(2, 5, 3) With {.AllowCardinalNumberZero = True, .HiddenDenominator = True}
        Dim read As New Fraction()
        read.ReadXml(ReadBack(Sub(writer) original.WriteXml(writer)))
        Assert.Equal(2L, read.Numerator)
        Assert.Equal(5L, read.Denominator)
        Assert.Equal(3L, read.CardinalNumber)
        Assert.True(read.HiddenDenominator)
        Assert.False(read.HiddenNumerator)
    End Sub

    <Fact>
    Public Sub CollectionXmlRoundTripCreatesItemsByTypeName()
        Dim fractions As New TCollection(Of Fraction)
        fractions.Add(New Fraction(1, 2, 0))
        fractions.Add(New Fraction(3, 4, 5))
        Dim read As New TCollection(Of Fraction)
        ' read starts with an item of its own, so a count of 2 after ReadXml shows that reading
        ' replaces its items instead of adding to them.
        read.Add(New Fraction(9, 9, 9))
        Dim iterator As XPathNodeIterator = ReadBack(Sub(writer)
                                                         writer.WriteStartElement("valueSet")
                                                         fractions.WriteXml(writer, "Fractions")
                                                         writer.WriteEndElement()
                                                     End Sub)
        read.ReadXml(iterator, "Fractions", "Fractions.Fraction")
        Assert.Equal(2, read.Count)
        Assert.Equal(3L, read(1).Numerator)
        Assert.Equal(5L, read(1).CardinalNumber)
    End Sub

    <Fact>
    Public Sub CollectionCloneCopiesItems()
        Dim fractions As New TCollection(Of Fraction)
        fractions.Add(New Fraction(1, 2, 0))
        Dim copy As TCollection(Of Fraction) = CType(fractions.Clone(), TCollection(Of Fraction))
        ' Changing the copy's item leaves the original's at 1, so Clone copies the items and not
        ' only the list.
        copy(0).Numerator = 5
        Assert.Equal(1L, fractions(0).Numerator)
    End Sub

    ''' <summary>Writes with the given action, then returns an iterator on the element written.</summary>
    Private Shared Function ReadBack(ByVal write As Action(Of XmlWriter)) As XPathNodeIterator
        Dim text As New StringBuilder()
        ' The writer is disposed before the text is read, so everything written has been flushed
        ' into the StringBuilder.
        Using writer As XmlWriter = XmlWriter.Create(text)
            write(writer)
        End Using
        Dim navigator As XPathNavigator = New XPathDocument(New StringReader(text.ToString())).CreateNavigator()
        Dim iterator As XPathNodeIterator = navigator.Select("/*")
        iterator.MoveNext()
        Return iterator
    End Function

    <Fact>
    Public Sub BalancedRandomNumbersStayInRangeAndFavourNoDigitCount()
        Dim bands = MyMath.Utilities.SetRanges(5, 500)
        Dim oneDigit As Integer
        For i As Integer = 1 To 3000
            ' A plain uniform draw from 5 to 500 would give a one-digit value only about 5 times
            ' in 496, about 30 in 3000; about 1000 are expected here, and 800 to 1200 leaves room
            ' for chance.
            Dim value = MyMath.Utilities.GetDistributedRandomInteger(5, 500, DistributionEnumeration.Balanced, bands)
            Assert.InRange(value, 5, 500)
            If value < 10 Then oneDigit += 1
        Next
        ' Each of the three digit bands comes up about a third of the time.
        Assert.InRange(oneDigit, 800, 1200)
    End Sub

End Class
