' Holds the inputs for one shopping problem (a template, up to three items with quantities,
' optional discount and sales tax rates, and names) and turns them into problem text and an
' answer. Callers set the properties and then call CreateQuestion, which uses
' ShoppingProblems2Utilities to format values, fills the template and stores ProblemText and
' Solution. WriteXml and ReadXml save and restore only those two results, so a value set read back
' from XML has none of the inputs needed to build its question again. Clone makes a shallow copy.
Imports ZallaLor.MathResourceStudio7.WordProblems
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath

Namespace ConsumerMath

Public Class ShoppingProblems2ValueSet
    Implements System.ICloneable
    Private m_grossPay, m_netPay, m_deductions As Decimal
    Private _itemIndex As Integer
    ''' <summary>
    ''' Code for the answer that CreateQuestion stores: 0 total cost, 1 sales tax, 2 discount.
    ''' </summary>
    Private _solveFor As Integer
    Private _problemTemplate As String = String.Empty
    Private _problemText As String = String.Empty
    ''' <summary>
    ''' These flags decide which items CreateQuestion prices and formats; the item for any flag that
    ''' is set must be non-null by then.
    ''' </summary>
    Private _hasItem1 As Boolean
    Private _hasItem2 As Boolean
    Private _hasItem3 As Boolean
    Private _item1 As ShoppingItem
    Private _quantity1 As Integer
    Private _item2 As ShoppingItem
    Private _quantity2 As Integer
    Private _item3 As ShoppingItem
    Private _quantity3 As Integer
    ''' <summary>
    ''' By default, quantities below ten are written as words and larger ones as numerals.
    ''' </summary>
    Private _quantityFormat As NumberFormatType = NumberFormatType.NumbersLessThanTenAsWords
    Private _hasSalesTax As Boolean
    ''' <summary>
    ''' Rates are whole percentages, e.g. 8 means 8%, and CreateQuestion scales them by 0.01.
    ''' </summary>
    Private _salesTaxRate As Decimal
    Private _hasDiscount As Boolean
    Private _discountRate As Decimal
    Private _solution As String = String.Empty
    Private _name1 As String = String.Empty
    Private _nameMale1 As String = String.Empty
    Private _nameFemale1 As String = String.Empty
#Region " Properties "
    Public Property ItemIndex() As Integer
        Get
            Return _itemIndex
        End Get
        Set(ByVal Value As Integer)
            _itemIndex = Value
        End Set
    End Property
    Public Property SolveFor() As Integer
        Get
            Return _solveFor
        End Get
        Set(ByVal Value As Integer)
            _solveFor = Value
        End Set
    End Property
    Public Property ProblemTemplate() As String
        Get
            Return _problemTemplate
        End Get
        Set(Value As String)
            _problemTemplate = Value
        End Set
    End Property
    Public Property ProblemText() As String
        Get
            Return _problemText
        End Get
        Set(Value As String)
            _problemText = Value
        End Set
    End Property
    Public Property HasItem1() As Boolean
        Get
            Return _hasItem1
        End Get
        Set(value As Boolean)
            _hasItem1 = value
        End Set
    End Property
    Public Property HasItem2() As Boolean
        Get
            Return _hasItem2
        End Get
        Set(Value As Boolean)
            _hasItem2 = Value
        End Set
    End Property
    Public Property HasItem3() As Boolean
        Get
            Return _hasItem3
        End Get
        Set(Value As Boolean)
            _hasItem3 = Value
        End Set
    End Property
    Public Property Item1() As ShoppingItem
        Get
            Return _item1
        End Get
        Set(value As ShoppingItem)
            _item1 = value
        End Set
    End Property
    Public Property Quantity1() As Integer
        Get
            Return _quantity1
        End Get
        Set(value As Integer)
            _quantity1 = value
        End Set
    End Property
    Public Property Item2() As ShoppingItem
        Get
            Return _item2
        End Get
        Set(value As ShoppingItem)
            _item2 = value
        End Set
    End Property
    Public Property Quantity2() As Integer
        Get
            Return _quantity2
        End Get
        Set(value As Integer)
            _quantity2 = value
        End Set
    End Property
    Public Property Item3() As ShoppingItem
        Get
            Return _item3
        End Get
        Set(value As ShoppingItem)
            _item3 = value
        End Set
    End Property
    Public Property Quantity3() As Integer
        Get
            Return _quantity3
        End Get
        Set(value As Integer)
            _quantity3 = value
        End Set
    End Property
    Public Property QuantityFormat() As NumberFormatType
        Get
            Return _quantityFormat
        End Get
        Set(value As NumberFormatType)
            _quantityFormat = value
        End Set
    End Property
    Public Property HasSalesTax() As Boolean
        Get
            Return _hasSalesTax
        End Get
        Set(value As Boolean)
            _hasSalesTax = value
        End Set
    End Property
    Public Property SalesTaxRate() As Decimal
        Get
            Return _salesTaxRate
        End Get
        Set(value As Decimal)
            _salesTaxRate = value
        End Set
    End Property
    Public Property HasDiscount() As Boolean
        Get
            Return _hasDiscount
        End Get
        Set(value As Boolean)
            _hasDiscount = value
        End Set
    End Property
    Public Property DiscountRate() As Decimal
        Get
            Return _discountRate
        End Get
        Set(value As Decimal)
            _discountRate = value
        End Set
    End Property
    Public Property Solution() As String
        Get
            Return _solution
        End Get
        Set(value As String)
            _solution = value
        End Set
    End Property
    Public Property Name1() As String
        Get
            Return _name1
        End Get
        Set(value As String)
            _name1 = value
        End Set
    End Property
    Public Property NameMale1() As String
        Get
            Return _nameMale1
        End Get
        Set(value As String)
            _nameMale1 = value
        End Set
    End Property
    Public Property NameFemale1() As String
        Get
            Return _nameFemale1
        End Get
        Set(value As String)
            _nameFemale1 = value
        End Set
    End Property
#End Region
#Region " Public Methods "
    ''' <summary>
    ''' Prices each flagged item, applies the discount to the subtotal, and then charges sales tax
    ''' on the discounted subtotal. Example: 3 at $2.00 and 2 at $1.50 give 9.00; a 10% discount
    ''' takes 0.90, leaving 8.10; 8% tax adds 0.648, for 8.748, shown as $8.75 under a US culture.
    ''' </summary>
    Public Sub CreateQuestion()
        Dim item1Name As String = String.Empty
        Dim item1Price As String = String.Empty
        Dim item1QuantityString As String = String.Empty
        Dim item2Name As String = String.Empty
        Dim item2Price As String = String.Empty
        Dim item2quantityString As String = String.Empty
        Dim item3Name As String = String.Empty
        Dim item3Price As String = String.Empty
        Dim item3quantityString As String = String.Empty
        Dim salesTax As Decimal
        Dim salesTaxRateString As String = String.Empty
        Dim salesTaxPercentString As String = String.Empty
        Dim discount As Decimal
        Dim discountRateString As String = String.Empty
        Dim discountPercentString As String = String.Empty
        Dim subtotal As Decimal
        Dim totalString = String.Empty
        ' subtotal starts at the Decimal default of 0, so assigning it here and adding in the
        ' later blocks gives the right sum even when item 1 is off.
        If HasItem1 Then
            item1Name = ShoppingProblems2Utilities.GetItemNameString(Me.Item1, Me.Quantity1)
            ' The price is formatted to two decimals in the current culture and then escaped,
            ' because GetProblemText uses it as a regex replacement string.
            item1Price = FormatCurrency(Me.Item1.UnitPrice, 2)
            item1Price = ShoppingProblems2Utilities.PrepareCurrencyStringForRegex(item1Price)
            item1QuantityString = ShoppingProblems2Utilities.GetQuantityFormattedString(Me.Quantity1, Me.QuantityFormat)
            subtotal = Me.Item1.UnitPrice * Me.Quantity1
        End If
        If HasItem2 Then
            item2Name = ShoppingProblems2Utilities.GetItemNameString(Me.Item2, Me.Quantity2)
            item2Price = FormatCurrency(Me.Item2.UnitPrice, 2)
            item2Price = ShoppingProblems2Utilities.PrepareCurrencyStringForRegex(item2Price)
            item2quantityString = ShoppingProblems2Utilities.GetQuantityFormattedString(Me.Quantity2, Me.QuantityFormat)
            subtotal += Me.Item2.UnitPrice * Me.Quantity2
        End If
        If HasItem3 Then
            item3Name = ShoppingProblems2Utilities.GetItemNameString(Me.Item3, Me.Quantity3)
            item3Price = FormatCurrency(Me.Item3.UnitPrice, 2)
            item3Price = ShoppingProblems2Utilities.PrepareCurrencyStringForRegex(item3Price)
            item3quantityString = ShoppingProblems2Utilities.GetQuantityFormattedString(Me.Quantity3, Me.QuantityFormat)
            subtotal += Me.Item3.UnitPrice * Me.Quantity3
        End If

        ' The discount comes off before the tax, so the tax is charged on the reduced amount;
        ' swapping these blocks would change both the tax and the total.
        If HasDiscount Then
            discount = subtotal * (Me.DiscountRate * 0.01)
            ' Rate text such as "10%" goes into the question; the currency amount in
            ' discountPercentString is used only as the discount answer.
            discountRateString = CStr(Me.DiscountRate) & "%"
            discountPercentString = FormatCurrency(discount, 2)
            subtotal = subtotal - discount
        End If
        If HasSalesTax Then
            salesTax = subtotal * (Me.SalesTaxRate * 0.01)
            salesTaxRateString = CStr(Me.SalesTaxRate) & "%"
            salesTaxPercentString = FormatCurrency(salesTax, 2)
            subtotal = subtotal + salesTax
        End If
        totalString = FormatCurrency(subtotal, 2)
        ' The rate strings fill the <st> and <d> placeholders, so the question states percentages
        ' while the answers are currency amounts.
        Me.ProblemText = ShoppingProblems2Utilities.GetProblemText(Me.ProblemTemplate,
                                                                   item1Name, item1Price, item1QuantityString,
                                                                   item2Name, item2Price, item2quantityString,
                                                                   item3Name, item3Price, item3quantityString,
                                                                   salesTaxRateString, discountRateString,
                                                                   Me.Name1, Me.NameMale1, Me.NameFemale1)
        ' A code other than 0, 1 or 2 leaves Solution as it was; asking for sales tax or discount
        ' while that flag is off gives an empty answer.
        Select Case SolveFor
            Case 0
                Solution = totalString
            Case 1
                Solution = salesTaxPercentString
            Case 2
                Solution = discountPercentString
        End Select
    End Sub
    ''' <summary>
    ''' Writes one valueSet element with problemText and solution attributes and returns the same
    ''' writer so calls can be chained; with a null writer nothing is written and Nothing is
    ''' returned.
    ''' </summary>
    Public Function WriteXml(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If Not writer Is Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("problemText", Me.ProblemText)
            writer.WriteAttributeString("solution", Me.Solution)
            writer.WriteEndElement()
        End If
        Return writer
    End Function
    ''' <summary>
    ''' Expects the iterator's current node to be the valueSet element. Attribute names are compared
    ''' case-insensitively, "itemText" is accepted as another name for problemText, and other
    ''' attributes are ignored. If there are no attributes, the first check sees the element's own
    ''' name and matches nothing, and the loop does not run.
    ''' </summary>
    Public Sub ReadXml(ByVal myIterator As System.Xml.XPath.XPathNodeIterator)
        If Not myIterator Is Nothing Then
            ' This moves the navigator itself onto the attributes; when any exist, it is left on
            ' the last one, not back on the element.
            myIterator.Current.MoveToFirstAttribute()
            Dim readString As String = myIterator.Current.Name.ToLowerInvariant
            If readString = "itemText".ToLowerInvariant OrElse readString = "problemText".ToLowerInvariant Then
                Me.ProblemText = myIterator.Current.Value
            ElseIf readString = "solution".ToLowerInvariant Then
                Me.Solution = myIterator.Current.Value
            End If
            Do While (myIterator.Current.MoveToNextAttribute())
                Dim readString2 As String = myIterator.Current.Name.ToLowerInvariant
                If readString2 = "itemText".ToLowerInvariant OrElse readString2 = "problemText".ToLowerInvariant Then
                    Me.ProblemText = myIterator.Current.Value
                ElseIf readString2 = "solution".ToLowerInvariant Then
                    Me.Solution = myIterator.Current.Value
                End If
            Loop
        End If
    End Sub
#End Region
#Region " Clone "
    ''' <summary>
    ''' MemberwiseClone copies fields shallowly, so the copy shares the ShoppingItem references with
    ''' the original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return MemberwiseClone()
    End Function
#End Region

End Class
End Namespace
