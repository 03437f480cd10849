' Holds a magic square's size, its cell numbers and its magic sum. It supports choosing hint
' cells, comparing values, XML round-tripping and shallow cloning. Numbers come from AddNumbers or
' ReadXml, and CalculateSolution derives MagicNumber from them.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath

Public Class MagicSquaresValueSet
    Implements ICloneable

    Public Property SquareSize As MagicSquaresSizeEnumeration
    ''' <summary>
    ''' AddNumbers replaces this collection with the caller's own instance, while ReadXml appends to
    ''' whatever it already holds.
    ''' </summary>
    Private _Numbers As New TCollection(Of MagicSquaresNumber)
    Public ReadOnly Property Numbers As TCollection(Of MagicSquaresNumber)
        Get
            Return _Numbers
        End Get
    End Property
    Public Property MagicNumber As Integer

    Public Sub AddNumbers(numbers As TCollection(Of MagicSquaresNumber))
        _Numbers = numbers
    End Sub

    ''' <summary>
    ''' For 3x3 the sum is three times the centre cell, Numbers(4), so a centre of 5 gives 15. For
    ''' 4x4 it is the first four numbers, so 16, 3, 2 and 13 give 34. Other sizes leave MagicNumber
    ''' unchanged.
    ''' </summary>
    Public Sub CalculateSolution()
        Select Case SquareSize
            Case MagicSquaresSizeEnumeration.ThreeXThree
                MagicNumber = Numbers(4).Value * 3
            Case MagicSquaresSizeEnumeration.FourXFour
                MagicNumber = Numbers(0).Value + Numbers(1).Value + _
                              Numbers(2).Value + Numbers(3).Value
        End Select
    End Sub

    ''' <summary>
    ''' Clears every flag first, so repeated calls do not accumulate hints. The first numberOfHints
    ''' entries from GetScrambledIntegers then choose the hint cells, which means numberOfHints must
    ''' stay within that collection's count; a value of 0 leaves no hints.
    ''' </summary>
    Public Sub SetHints(numberOfHints As Integer)
        Dim index As Integer
        Dim indexes As New TCollection(Of Integer)

        For i = 0 To Numbers.Count - 1
            Numbers(i).IsHint = False
        Next

        Select Case SquareSize
            Case MagicSquaresSizeEnumeration.ThreeXThree
                indexes = Utilities.GetScrambledIntegers(9)
                For i = 0 To numberOfHints - 1
                    index = indexes(i)
                    Numbers(index).IsHint = True
                Next
            Case MagicSquaresSizeEnumeration.FourXFour
                indexes = Utilities.GetScrambledIntegers(16)
                For i = 0 To numberOfHints - 1
                    index = indexes(i)
                    Numbers(index).IsHint = True
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Compares only count and values in order; IsHint is ignored.
    ''' </summary>
    Public Function IsEqual(target As TCollection(Of MagicSquaresNumber)) As Boolean
        Dim i As Integer
        If target.Count <> Numbers.Count Then Return False
        For i = 0 To target.Count - 1
            If Numbers(i).Value <> target(i).Value Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' MagicNumber is not written, so a loaded set has a zero sum until CalculateSolution runs.
    ''' </summary>
    Public Function WriteXml(writer As XmlWriter) As XmlWriter
        ' With a Nothing writer nothing is written, and the same Nothing is returned.
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("squareSize", SquareSize)
            For i = 0 To Numbers.Count - 1
                writer.WriteStartElement("number")
                writer.WriteAttributeString("value", Numbers(i).Value.ToString(Globalization.CultureInfo.InvariantCulture))
                ' Written with CStr so that ReadXml can convert it back with CBool.
                writer.WriteAttributeString("isHint", CStr(Numbers(i).IsHint))
                writer.WriteEndElement()
            Next
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Expects iterator.Current to sit on an element whose first attribute is squareSize, and each
    ''' MoveNext to reach a number element. The value attribute must come first, matching the order
    ''' used by WriteXml.
    ''' </summary>
    Public Sub ReadXml(iterator As XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            iterator.Current.MoveToFirstAttribute()
            SquareSize = CInt(iterator.Current.Value)
            iterator.Current.MoveToParent()
            Do While iterator.MoveNext
                iterator.Current.MoveToFirstAttribute()

                Dim number As New MagicSquaresNumber
                number.Value = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                ' The isHint attribute is optional; when it is absent the number keeps the default
                ' False.
                If iterator.Current.MoveToNextAttribute() Then number.IsHint = CBool(iterator.Current.Value)
                Numbers.Add(number)

                iterator.Current.MoveToParent()
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Shallow copy: the clone shares the same Numbers collection and number objects, so SetHints
    ''' on either one changes both.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function
End Class
