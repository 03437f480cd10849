' Builds a one-off preview of a shopping word problem from the template text, so the template can
' be checked before use. PreviewTemplate draws random names, up to three shopping items,
' quantities, a sales-tax percentage and a discount percentage from the configured ranges, then
' prices only the items the template refers to. The discount comes off the subtotal before tax is
' added, and the SolveFor value picks which figure becomes the answer. The filled-in problem and
' the answer are written together into the inherited TextBoxCheck.
Option Explicit On

Imports ZallaLor.MathResourceStudio7.ConsumerMath
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.WordProblems
Public Class ShoppingProblems2TemplateChecker
Inherits ProblemTemplateChecker

#Region "Properties"
  Public Property QuantityFormat As WordProblems.NumberFormatType = _
   WordProblems.NumberFormatType.NumbersLessThanTenAsWords

  ''' <summary>
  ''' Both bounds default to 1, so every generated quantity is 1 until a caller widens the range.
  ''' </summary>
  Public Property QuantityLow As Integer = 1

  Public Property QuantityHigh As Integer = 1

  ''' <summary>
  ''' Used both when filtering the active items and in each chosen item's SetUnitPrice, so selection
  ''' and pricing follow the same rounding setting.
  ''' </summary>
  Public Property RoundPrices As String = "0.10"

  Public Property SalesTaxHigh As Integer = 30

  Public Property SalesTaxLow As Integer = 10

  Public Property SalesTaxDecimals As String = 0

  Public Property DiscountHigh As Integer = 30

  Public Property DiscountLow As Integer = 10

  Public Property DiscountDecimals As String = 0

  ''' <summary>
  ''' Selects the answer: 0 gives the final total, 1 the tax and 2 the discount; any other value
  ''' leaves the answer line empty.
  ''' </summary>
  Public Property SolveFor As Integer

#End Region

  Public Sub New()
    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
    Me.Text = "Template Check and Preview"
  End Sub
#Region "Methods"
  ''' <summary>
  ''' Runs the preview on the inherited TemplateText.
  ''' </summary>
  Public Overrides Sub CheckTemplate()
    PreviewTemplate(TemplateText)
  End Sub
  Private Sub PreviewTemplate(template As String)
    ' Each name pool gets two random indexes, but only the first index of each is used below.
    Dim activeNames As TCollection(Of ProblemName) =
     ProblemUtilities.GetActiveNamesCollection(ProblemNames, "mixed")
    Dim aryNameIndexes As ArrayList =
     MyMath.Utilities.GetRandomIndexArray(activeNames.Count, 2)
    Dim activeMaleNames As TCollection(Of ProblemName) =
     ProblemUtilities.GetActiveNamesCollection(ProblemNames, "male")
    Dim aryMaleNameIndexes As ArrayList =
     MyMath.Utilities.GetRandomIndexArray(activeMaleNames.Count, 2)
    Dim activeFeMaleNames As TCollection(Of ProblemName) =
     ProblemUtilities.GetActiveNamesCollection(ProblemNames, "female")
    Dim aryFeMaleNameIndexes As ArrayList =
     MyMath.Utilities.GetRandomIndexArray(activeFeMaleNames.Count, 2)

    Dim activeItems As TCollection(Of ShoppingItem) = _
     ProblemUtilities.GetActiveShoppingItems(ProblemShoppingItems, RoundPrices)
    'Create the item index array
    Dim itemIndexes As List(Of Integer) = MyMath.Utilities.ShuffleListOfIntegers(activeItems.Count, 3)

    'Create the random quantity array
    Dim quantity As Integer() =
     MyMath.Utilities.AcquireGeneratedValueArray(QuantityLow, QuantityHigh, Enumerations.DistributionEnumeration.Normal, 3)

    'Create the random sales tax array
    Dim salesTaxInteger As Integer() =
     MyMath.Utilities.AcquireGeneratedValueArray(SalesTaxLow, SalesTaxHigh, Enumerations.DistributionEnumeration.Normal, 2)
    Dim salesTaxMultipliers As Decimal() = MyMath.Utilities.AcquireDecimalMultipliers(SalesTaxDecimals, 2)
    ' Only the first of the two generated values and multipliers is used; the percentage is that
    ' integer scaled by its multiplier.
    Dim salesTax As Decimal = salesTaxInteger(0) * salesTaxMultipliers(0)

    'Create the random discount array
    Dim discountInteger As Integer() =
     MyMath.Utilities.AcquireGeneratedValueArray(DiscountLow, DiscountHigh, Enumerations.DistributionEnumeration.Normal, 2)
    Dim discountMultipliers As Decimal() = MyMath.Utilities.AcquireDecimalMultipliers(DiscountDecimals, 2)
    Dim discountPercent As Decimal = discountInteger(0) * discountMultipliers(0)

    Dim name1 As String = activeNames(CInt(aryNameIndexes(0))).Name
    Dim maleName As String = activeMaleNames(CInt(aryMaleNameIndexes(0))).Name
    Dim feMaleName As String = activeFeMaleNames(CInt(aryFeMaleNameIndexes(0))).Name

    Dim item1 As ShoppingItem = activeItems(itemIndexes(0))
    item1.SetUnitPrice(RoundPrices)
    Dim item2 As ShoppingItem
    Dim item1Qty As Integer = quantity(0)
    ' With exactly one active item, items 2 and 3 fall back to the same item as item 1, so all
    ' three share one object and its price.
    If activeItems.Count > 1 Then
      item2 = activeItems(itemIndexes(1))
    Else
      item2 = activeItems(itemIndexes(0))
    End If
    item2.SetUnitPrice(RoundPrices)

    Dim item2Qty As Integer = quantity(1)
    Dim item3 As ShoppingItem
    If activeItems.Count > 1 Then
      item3 = activeItems(itemIndexes(2))
    Else
      item3 = activeItems(itemIndexes(0))
    End If
    item3.SetUnitPrice(RoundPrices)

    Dim item3Qty As Integer = quantity(2)
    'Get the active ShoppingItems(indexes) contained in the template
    Dim itemIdxList As List(Of Integer) = ShoppingProblems2Utilities.GetActiveShoppingItemsInTemplate(template)
    ' The subtotal counts only items whose index (1, 2 or 3) the template contains; the strings of
    ' items it omits stay empty.
    Dim total As Decimal = 0
    Dim totalString As String = String.Empty
    Dim item1String As String = String.Empty
    Dim item1PriceString As String = String.Empty
    Dim item1QtyString As String = String.Empty
    Dim item2String As String = String.Empty
    Dim item2PriceString As String = String.Empty
    Dim item2QtyString As String = String.Empty
    Dim item3String As String = String.Empty
    Dim item3PriceString As String = String.Empty
    Dim item3QtyString As String = String.Empty
    Dim tax As Decimal
    Dim taxPercentString As String = String.Empty
    Dim taxString As String = String.Empty
    Dim discount As Decimal
    Dim discountPercentString As String = String.Empty
    Dim discountString As String = String.Empty
    If itemIdxList.Contains(1) Then
      item1String = ShoppingProblems2Utilities.GetItemNameString(item1, item1Qty)
      item1PriceString = FormatCurrency(item1.UnitPrice, 2)
      ' The formatted price goes through PrepareCurrencyStringForRegex before it is handed to
      ' GetProblemText.
      item1PriceString = ShoppingProblems2Utilities.PrepareCurrencyStringForRegex(item1PriceString)
      item1QtyString = ShoppingProblems2Utilities.GetQuantityFormattedString(item1Qty, QuantityFormat)
      total += item1.UnitPrice * item1Qty
    End If
    If itemIdxList.Contains(2) Then
      item2String = ShoppingProblems2Utilities.GetItemNameString(item2, item2Qty)
      item2PriceString = FormatCurrency(item2.UnitPrice, 2)
      item2PriceString = ShoppingProblems2Utilities.PrepareCurrencyStringForRegex(item2PriceString)
      item2QtyString = ShoppingProblems2Utilities.GetQuantityFormattedString(item2Qty, QuantityFormat)
      total += item2.UnitPrice * item2Qty
    End If
    If itemIdxList.Contains(3) Then
      item3String = ShoppingProblems2Utilities.GetItemNameString(item3, item3Qty)
      item3PriceString = FormatCurrency(item3.UnitPrice, 2)
      item3PriceString = ShoppingProblems2Utilities.PrepareCurrencyStringForRegex(item3PriceString)
      item3QtyString = ShoppingProblems2Utilities.GetQuantityFormattedString(item3Qty, QuantityFormat)
      total += item3.UnitPrice * item3Qty
    End If
    'Get the discount
    If ShoppingProblems2Utilities.HasDiscountInTemplate(template) Then
      ' The discount is taken from the subtotal before tax, so tax is later charged on the reduced
      ' amount; for example, a 20.00 subtotal with 10% off gives a 2.00 discount and leaves 18.00.
      discount = total * (discountPercent * 0.01)
      discountPercentString = discountPercent & "%"
      discountString = FormatCurrency(discount, 2)
      total -= discount
    End If

    ' Tax applies to the post-discount total: continuing the example, 5% of 18.00 is 0.90, giving
    ' 18.90. When the template has no tax, the tax strings stay empty and the total is unchanged.
    If ShoppingProblems2Utilities.HasSalesTaxInTemplate(template) Then
      'Get the sales tax
      tax = total * (salesTax * 0.01)
      taxPercentString = salesTax & "%"
      taxString = FormatCurrency(tax, 2)
      total += tax
    End If

    totalString = FormatCurrency(total, 2)

    'Get the solve for type
    Dim solveForString As String = String.Empty
    ' taxString and discountString stay empty when the template lacks that part, so solving for
    ' one of them then yields no answer line.
    Select Case SolveFor
      Case 0
        solveForString = totalString
      Case 1
        solveForString = taxString
      Case 2
        solveForString = discountString
    End Select

    ' Empty strings are passed for any item, tax or discount that the template does not use.
    Dim problemText As String = ShoppingProblems2Utilities.GetProblemText _
     (template, item1String, item1PriceString, item1QtyString, item2String, _
      item2PriceString, item2QtyString, item3String, item3PriceString, item3QtyString, _
            taxPercentString, discountPercentString, name1, maleName, feMaleName)

    Dim answerText As String = String.Empty
    ' An empty answer string suppresses the answer line, and "?" produces the missing-value
    ' message instead of a figure.
    Select Case solveForString.Trim
      Case String.Empty
        answerText = String.Empty
      Case "?"
        answerText = "Answer: Could not be calculated due to missing value(s)."
      Case Else
        answerText = "Answer: " & solveForString
    End Select

    ' Problem and answer are separated by a blank line in the preview box.
    Dim checkText As String = problemText & vbNewLine & vbNewLine & answerText
    TextBoxCheck.Text = checkText

  End Sub
#End Region
End Class
