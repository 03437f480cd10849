' Holds one counting-money problem: the ordered currency units to show, the display choices, and
' the solution text derived from them. CalculateSolution sums the unit values and formats the
' total either as a currency amount or as a whole number of cents, so it gives a meaningful result
' only after CurrencyUnits is filled. ReadXml restores the solution and units from a valueSet
' element. If it finds no units, it falls back to an older "units" layout and matches each stored
' unit by value against CurrencyUnitCollection, so that collection has to be populated before
' reading.
Option Strict On
Option Explicit On
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports System.Globalization
Imports System.Xml
Imports ZallaLor.MathResourceStudio7.MyMath
Imports System.Xml.XPath

Namespace ConsumerMath


    Public Class CountingMoneyValueSet
      Implements ICloneable
        ''' <summary>
        ''' Primary (already filtered and ordered) set of currency units
        ''' </summary>
        ''' <remarks></remarks>
        Private _currencyUnits As New TCollection(Of CurrencyUnit)
        Friend ReadOnly Property CurrencyUnits() As TCollection(Of CurrencyUnit)
            Get
                Return Me._currencyUnits
            End Get
        End Property

        ''' <summary>
        ''' List of currency units (MoneyUnit), as defined by the "units" element in the file.
        ''' Holds the "active" property for units, not certain that active should go on the CurrencyUnit
        ''' </summary>
        ''' <remarks></remarks>
        Private _currencyUnitCollection As New TCollection(Of CurrencyUnit)
        ''' <summary>
        ''' Lookup list for the legacy read: units found there are cloned into CurrencyUnits. This
        ''' collection is not copied by Clone, so clones share it.
        ''' </summary>
        Friend Property CurrencyUnitCollection() As TCollection(Of CurrencyUnit)
            Get
                Return Me._currencyUnitCollection
            End Get
            Set(ByVal value As TCollection(Of CurrencyUnit))
                Me._currencyUnitCollection = value
            End Set
        End Property

        Private _currencyDisplay As CurrencyDisplayEnumeration
        Public Property CurrencyDisplay() As CurrencyDisplayEnumeration
            Get
                Return Me._currencyDisplay
            End Get
            Set(ByVal value As CurrencyDisplayEnumeration)
                Me._currencyDisplay = value
            End Set
        End Property

        Private _answerAsCents As AnswerAsCentsEnumeration = AnswerAsCentsEnumeration.None
        Public Property AnswerAsCents() As AnswerAsCentsEnumeration
            Get
                Return Me._answerAsCents
            End Get
            Set(ByVal value As AnswerAsCentsEnumeration)
                Me._answerAsCents = value
            End Set
        End Property

        Private _solution As String
        Public Property Solution() As String
            Get
                Return Me._solution
            End Get
            Set(ByVal value As String)
                Me._solution = value
            End Set
        End Property

        ''' <summary>
        ''' This was formerly performed within the Exercise.CreateStructure method.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub CalculateSolution()
            ' If CurrencyDisplay or AnswerAsCents matches no case below, Solution keeps whatever
            ' value it had before.
            Dim equalsString As String = String.Empty
            Dim value As Decimal = CalculateTotalValue(Me.CurrencyUnits)
            ' For example, units worth 0.25, 0.10 and 0.05 total 0.40. With None and Dollar
            ' display this gives the dollar symbol followed by NumberToCurrencyFormat(0.40). With
            ' AnswerAsCents set to Dollar it gives 40 followed by the cent symbol.
            If Me.AnswerAsCents = AnswerAsCentsEnumeration.None Then
                Select Case Me.CurrencyDisplay

                    Case CurrencyDisplayEnumeration.Dollar
                        equalsString = My.Resources.Resources.SymbolCurrencyDollar
                        Me.Solution = equalsString & NumberToCurrencyFormat(value)

                    ' The euro symbol goes before the amount, separated by a space; EuroTrailing
                    ' below puts the same symbol after the amount.
                    Case CurrencyDisplayEnumeration.EuroPreceding
                        equalsString = My.Resources.Resources.SymbolCurrencyEuro
                        Me.Solution = equalsString & " " & NumberToCurrencyFormat(value)

                    Case CurrencyDisplayEnumeration.EuroTrailing
                        equalsString = My.Resources.Resources.SymbolCurrencyEuro
                        Me.Solution = NumberToCurrencyFormat(value) & " " & equalsString

                    Case CurrencyDisplayEnumeration.Pound
                        equalsString = My.Resources.Resources.SymbolCurrencyPound
                        Me.Solution = equalsString & NumberToCurrencyFormat(value)

                    ' The system format supplies its own symbol, so no separate symbol is added.
                    Case CurrencyDisplayEnumeration.SystemDefault
                        Me.Solution = NumberToSystemCurrencyFormat(value)
                End Select
            Else
                Select Case Me.AnswerAsCents
                    ' for some reason, System and Current culture did not return the right symbol here.
                    Case AnswerAsCentsEnumeration.Dollar
                        ' "n0" formats the cent count with no decimals and the current culture's
                        ' group separator, so a total of 12.34 becomes 1234 cents, shown as
                        ' "1,234" in a culture that uses commas.
                        Me.Solution = (value * 100).ToString("n0", CultureInfo.CurrentCulture) & My.Resources.Resources.SymbolCurrencyCent
                    Case AnswerAsCentsEnumeration.Euro
                        Me.Solution = (value * 100).ToString("n0", CultureInfo.CurrentCulture) & "c"
                    Case AnswerAsCentsEnumeration.Pound
                        Me.Solution = (value * 100).ToString("n0", CultureInfo.CurrentCulture) & "p"

                End Select
            End If
        End Sub

        ''' <summary>
        ''' An empty collection gives 0, so the solution then shows a zero amount.
        ''' </summary>
        Private Shared Function CalculateTotalValue(ByVal units As TCollection(Of CurrencyUnit)) As Decimal
            Dim totalValue As Decimal

            For Each unit As CurrencyUnit In units
                totalValue += unit.Value
            Next
            Return totalValue
        End Function

        ''' <summary>
        ''' Compares only unit values, position by position, so the same coins in a different order
        ''' are not equal; Solution and the display settings are ignored.
        ''' </summary>
        Public Function IsEqual(ByVal target As CountingMoneyValueSet) As Boolean
            If target.CurrencyUnits.Count <> Me.CurrencyUnits.Count Then
                Return False
            Else
                For i As Integer = 0 To target.CurrencyUnits.Count - 1
                    If target.CurrencyUnits(i).Value <> Me.CurrencyUnits(i).Value Then
                        Return False
                    End If
                Next
                Return True
            End If
        End Function

        ''' <summary>
        ''' With no writer nothing is written and Nothing is returned; otherwise the solution goes
        ''' out as an attribute and the units as a nested "CurrencyUnits" element.
        ''' </summary>
        Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
            If Not writer Is Nothing Then
                writer.WriteStartElement("valueSet")
                writer.WriteAttributeString("solution", Me.Solution)
                Me.CurrencyUnits.WriteXml(writer, "CurrencyUnits")
                writer.WriteEndElement()
            End If
            Return writer
        End Function

        Public Sub ReadXml(ByVal myIterator As XPathNodeIterator)
            If Not myIterator Is Nothing Then
                ' Only the first attribute is examined, and it sets Solution only when its name is
                ' "solution"; MoveToParent then returns to the element so the units can be read
                ' from it.
                myIterator.Current.MoveToFirstAttribute()
                Select Case myIterator.Current.Name.ToLowerInvariant
                    Case "solution".ToLowerInvariant : Me.Solution = myIterator.Current.Value
                End Select
                myIterator.Current.MoveToParent()
                Me.CurrencyUnits.ReadXml(myIterator, "CurrencyUnits", "ConsumerMath.CurrencyUnit")
                ' No units under "CurrencyUnits" means the data uses the older layout, which is
                ' read instead.
                If Me.CurrencyUnits.Count = 0 Then
                    ReadXmlLegacy(myIterator)
                End If
            End If
        End Sub

        Private Sub ReadXmlLegacy(ByVal myIterator As XPathNodeIterator)
            ' first read units into a TCollection(MoneyUnit)
            Dim unitIterator As XPathNodeIterator
            Dim attributeIterator As XPathNodeIterator
            Dim childIterator As XPathNodeIterator
            Dim unit As MoneyUnit
            Dim unitCollection As New TCollection(Of MoneyUnit)
            ' Searches the current node and its descendants for "units" in the given namespace;
            ' only the first match is used, and each child element of it becomes a MoneyUnit read
            ' from that element's own children.
            unitIterator = myIterator.Current.SelectDescendants("units", "http://www.zallalor.com", True)
            If unitIterator.Count > 0 Then
                unitIterator.MoveNext()
                attributeIterator = unitIterator.Current.SelectChildren(XPathNodeType.Element)
                If attributeIterator.Count > 0 Then
                    While attributeIterator.MoveNext
                        unit = New MoneyUnit
                        childIterator = attributeIterator.Current.SelectChildren(XPathNodeType.Element)
                        unit.ReadXml(childIterator)
                        unitCollection.Add(unit)
                    End While
                End If
            End If
            ' now search CurrencyUnitCollection for match on Value,
            ' return found object
            Dim returnUnit As CurrencyUnit = Nothing
            ' Each legacy unit takes the first entry in CurrencyUnitCollection with an equal
            ' value, cloned and given the legacy active flag, so the result follows the file's
            ' order. A legacy unit with no match is dropped, and repeated values produce separate
            ' clones.
            For Each unitItr As MoneyUnit In unitCollection
                For Each thisUnit As CurrencyUnit In Me.CurrencyUnitCollection
                    If unitItr.Value = thisUnit.Value Then
                        returnUnit = CType(thisUnit.Clone(), CurrencyUnit)
                        returnUnit.IsActive = unitItr.Active
                        Me.CurrencyUnits.Add(returnUnit)
                        Exit For
                    End If
                Next
            Next
        End Sub

        ''' <summary>
        ''' The copy gets a cloned CurrencyUnits collection so that its units list can change
        ''' without affecting this one, while every other field is copied as is.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim copy As CountingMoneyValueSet = CType(Me.MemberwiseClone, CountingMoneyValueSet)
            copy._currencyUnits = CType(Me.CurrencyUnits.Clone(), TCollection(Of CurrencyUnit))
            Return copy
        End Function

    End Class

End Namespace
