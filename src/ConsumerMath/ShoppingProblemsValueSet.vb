' Holds the inputs for one shopping word problem and turns them into a question string and an
' answer string. A caller sets the rates, the ProblemName and the items (through AddItems),
' chooses ProblemIndex, and then calls CalculateSolution. CalculateSolution dispatches to one
' private generator, which totals the items, applies any discount and tax, picks one of several
' phrasings at random, and writes ProblemText and ProblemSolution. ShoppingProblemsExercise reads
' those two strings into its "problem" and "solution" labels and returns the solution from
' AcquireStringSolution. WriteXml and ReadXml save and restore only the index and the two finished
' strings, so a reloaded set keeps its wording but not the items, rates or name used to build it.
Imports ZallaLor.MathResourceStudio7.WordProblems
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports System.Xml
Imports System.Xml.XPath
Imports System.Globalization

Namespace ConsumerMath
''' <summary>
''' Represents the values to be used for a specific Shopping Problem Exercise
''' </summary>
Public Class ShoppingProblemsValueSet
    Implements ICloneable

    ''' <summary>
    ''' Creates instance of ShoppingProblemsValueSet
    ''' </summary>
    Public Sub New()

    End Sub

#Region " Member Variables "

    ''' <summary>
    ''' Chooses which generator CalculateSolution runs. The values 1000 through 1013 each have their
    ''' own method, and every other value, including the default 0, falls back to Problem1000. It is
    ''' also the first attribute that WriteXml saves.
    ''' </summary>
    Private _problemIndex As Integer
    ''' <summary>
    ''' The question text that ShoppingProblemsExercise shows in its "problem" label. Each generator
    ''' or ReadXml sets it, and it starts empty rather than Nothing.
    ''' </summary>
    Private _problemText As String = String.Empty
    ''' <summary>
    ''' The answer string. The exercise draws it in its key-coloured "solution" label only when the
    ''' key is drawn, and returns it from AcquireStringSolution.
    ''' </summary>
    Private _problemSolution As String = String.Empty
    ''' <summary>
    ''' Supplies the name and the subjective, objective and possessive pronouns spliced into
    ''' problems 1001–1004, 1006, 1007, 1009, 1010, 1012 and 1013. Problems 1000, 1005, 1008 and
    ''' 1011 never read it.
    ''' </summary>
    Private _problemName As ProblemName
    ''' <summary>
    ''' Read by problems 1005–1007 and 1011–1013 both for the tax calculation and for the percent
    ''' wording. This way the stated rate and the answer always come from the same value.
    ''' </summary>
    Private _salesTaxRate As Decimal
    ''' <summary>
    ''' Read by problems 1008–1013 both for the discount calculation and for the stated percentage.
    ''' </summary>
    Private _discountRate As Decimal
    ''' <summary>
    ''' Starts as an empty collection, so Items is not Nothing before AddItems runs. AddItems
    ''' replaces this reference instead of filling it.
    ''' </summary>
    Private _items As New TCollection(Of ShoppingItem)
    Private _itemQuantity As Integer

#End Region

#Region " Member Variable (T) Properties "

    ''' <summary>
    ''' Gets and sets the problem index
    ''' </summary>
    ''' <value>The value to give the problem index</value>
    Public Property ProblemIndex As Integer
        Get
            Return _problemIndex
        End Get
        Set(value As Integer)
            _problemIndex = value
        End Set
    End Property

    ''' <summary>
    ''' Gets and sets the problem text
    ''' </summary>
    ''' <value>The value to give the problem text</value>
    Public Property ProblemText As String
        Get
            Return _problemText
        End Get
        Set(value As String)
            _problemText = value
        End Set
    End Property

    ''' <summary>
    ''' Gets and sets the problem solution
    ''' </summary>
    ''' <value>The value to give the problem solution</value>
    Public Property ProblemSolution As String
        Get
            Return _problemSolution
        End Get
        Set(value As String)
            _problemSolution = value
        End Set
    End Property

    ''' <summary>
    ''' Gets and sets the problem name
    ''' </summary>
    ''' <value>The value to give the problem name</value>
    Public Property ProblemName As ProblemName
        Get
            Return _problemName
        End Get
        Set(value As ProblemName)
            _problemName = value
        End Set
    End Property

    ''' <summary>
    ''' Gets and sets the sales tax rate
    ''' </summary>
    ''' <value>The value to give the sales tax rate</value>
    Public Property SalesTaxRate As Decimal
        Get
            Return _salesTaxRate
        End Get
        Set(value As Decimal)
            _salesTaxRate = value
        End Set
    End Property

    ''' <summary>
    ''' Gets and sets the discount rate
    ''' </summary>
    ''' <value>The value to give the discount rate</value>
    Public Property DiscountRate As Decimal
        Get
            Return _discountRate
        End Get
        Set(value As Decimal)
            _discountRate = value
        End Set
    End Property

    ''' <summary>
    ''' Gets the items
    ''' </summary>
    ''' <value>Value of the items</value>
    Public ReadOnly Property Items As TCollection(Of ShoppingItem)
        Get
            ' Returns the live collection rather than a copy. Changes a caller makes through it
            ' therefore affect the next CalculateSolution, and they also affect any clone that
            ' shares the collection.
            Return _items
        End Get
    End Property

    ''' <summary>
    ''' Gets and sets the item quantity
    ''' </summary>
    ''' <value>Value of the item quantity</value>
    Public Property ItemQuantity() As Integer
        Get
            Return _itemQuantity
        End Get
        Set(value As Integer)
            _itemQuantity = value
        End Set
    End Property

#End Region

#Region " Value Loader Methods "

    ''' <summary>
    ''' Adds Shopping Items for Exercise to Collection
    ''' </summary>
    ''' <param name="items">Collection of Items for the Exercise</param>
    Public Sub AddItems(items As TCollection(Of ShoppingItem))
        ' Keeps the caller's collection by reference. Later edits to that collection show up in
        ' the generated problem, and passing Nothing leaves Items returning Nothing.
        _items = items
    End Sub

#End Region

#Region " Value Calculator Methods "

    ''' <summary>
    ''' Calculates the solution to the given problem
    ''' </summary>
    Public Sub CalculateSolution()
        ' Run this only after Items, the rates and ProblemName are set, because every generator
        ' reads them. Each call overwrites ProblemText and ProblemSolution, including values
        ' restored by ReadXml. Repeated calls can give different wording for the same numbers
        ' because each generator picks its phrasing at random.
        Select Case ProblemIndex
            Case 1000 : Problem1000()
            Case 1001 : Problem1001()
            Case 1002 : Problem1002()
            Case 1003 : Problem1003()
            Case 1004 : Problem1004()
            Case 1005 : Problem1005()
            Case 1006 : Problem1006()
            Case 1007 : Problem1007()
            Case 1008 : Problem1008()
            Case 1009 : Problem1009()
            Case 1010 : Problem1010()
            Case 1011 : Problem1011()
            Case 1012 : Problem1012()
            Case 1013 : Problem1013()
            ' An unknown index falls back to the plain total-cost question instead of raising an
            ' error.
            Case Else : Problem1000()
        End Select
    End Sub

    ''' <summary>
    ''' Calculates the solution for Problem 1000
    ''' </summary>
    Private Sub Problem1000()
        ' The item wording and the total come from the same collection, so the question lists
        ' exactly the items that the answer sums.
        Dim itemsString As String = GetItemsString(Items)
        Dim totalCost As Decimal = CalculateTotalItemsCost(Items)

        ' Impersonal form: it needs no name or pronoun and supplies its own closing question mark.
        ProblemText = "What is the total cost of " & itemsString & "?"
        ProblemSolution = ToCurrencyString(totalCost)
    End Sub

    ''' <summary>
    ''' Calculates the solution for Problem 1001
    ''' </summary>
    Private Sub Problem1001()
        Dim itemsString As String = GetItemsString(Items)
        Dim totalCost As Decimal = CalculateTotalItemsCost(Items)

        Dim pronounString As String = String.Empty
        ' Each case gives a different phrasing of the same question. The numeric answer does not
        ' depend on which one is picked, and each suffix starts with a comma because the sentence
        ' opens with "If".
        Select Case MyMath.Utilities.GetRandomInteger(0, 3)
            Case 0 : pronounString = ", how much would it cost " & ProblemName.ObjectivePronoun & "?"
            Case 1 : pronounString = ", how much would " & ProblemName.SubjectivePronoun & " have to pay?"
            Case 2 : pronounString = ", how much money would " & ProblemName.SubjectivePronoun & " need?"
        End Select

        ' Produces text such as "If <name> wanted to buy <items>, how much would <subjective
        ' pronoun> have to pay?".
        ProblemText = "If " & ProblemName.Name & " wanted to buy " & itemsString & pronounString
        ProblemSolution = ToCurrencyString(totalCost)
    End Sub

    ''' <summary>
    ''' Calculates the solution for Problem 1002
    ''' </summary>
    Private Sub Problem1002()
        Dim itemsString As String = GetItemsString(Items)
        Dim totalCost As Decimal = CalculateTotalItemsCost(Items)

        Dim pronounString As String = String.Empty
        ' Same as 1001, but the setup is a statement, so each suffix starts a new sentence with ".
        ' " and uses "will" instead of "would".
        Select Case MyMath.Utilities.GetRandomInteger(0, 3)
            Case 0 : pronounString = ". How much will it cost " & ProblemName.ObjectivePronoun & "?"
            Case 1 : pronounString = ". How much will " & ProblemName.SubjectivePronoun & " have to pay?"
            Case 2 : pronounString = ". How much money will " & ProblemName.SubjectivePronoun & " need?"
        End Select

        ProblemText = ProblemName.Name & " wants to buy " & itemsString & pronounString
        ProblemSolution = ToCurrencyString(totalCost)
    End Sub

    ''' <summary>
    ''' Calculates the solution for Problem 1003
    ''' </summary>
    Private Sub Problem1003()
        Dim itemsString As String = GetItemsString(Items)
        Dim totalCost As Decimal = CalculateTotalItemsCost(Items)
        ' The payment is derived from the total, and the change is derived from both. The answer
        ' is the change, while the paid amount appears only in the question, so the reader is
        ' given both numbers needed.
        Dim paidAmount As Decimal = CalculateAmountPaid(totalCost)
        Dim change As Decimal = CalculateChange(totalCost, paidAmount)

        Dim pronounString As String = String.Empty
        ' Four phrasings here instead of three, and each one includes the formatted paid amount.
        Select Case MyMath.Utilities.GetRandomInteger(0, 4)
            Case 0 : pronounString = ", what will " & ProblemName.PossessivePronoun & " change be if " & ProblemName.SubjectivePronoun & " pays " & ToCurrencyString(paidAmount) & "?"
            Case 1 : pronounString = ", how much change will " & ProblemName.SubjectivePronoun & " get back from " & ToCurrencyString(paidAmount) & "?"
            Case 2 : pronounString = ", how much money will " & ProblemName.SubjectivePronoun & " get back if " & ProblemName.SubjectivePronoun & " pays " & ToCurrencyString(paidAmount) & "?"
            Case 3 : pronounString = ", and if " & ProblemName.SubjectivePronoun & " had " & ToCurrencyString(paidAmount) & ", how much money will " & ProblemName.SubjectivePronoun & " have left?"
        End Select

        ' The "If … buys" opening is joined to a comma-led suffix from the cases above.
        ProblemText = "If " & ProblemName.Name & " buys " & itemsString & pronounString
        ProblemSolution = ToCurrencyString(change)
    End Sub

    ''' <summary>
    ''' Calculates the solution for Problem 1004
    ''' </summary>
    Private Sub Problem1004()
        Dim itemsString As String = GetItemsString(Items)
        Dim totalCost As Decimal = CalculateTotalItemsCost(Items)
        Dim paidAmount As Decimal = CalculateAmountPaid(totalCost)
        Dim change As Decimal = CalculateChange(totalCost, paidAmount)

        Dim pronounString As String = String.Empty
        ' Statement form of problem 1003: it opens with "<name> purchases" and uses suffixes that
        ' start with ". ".
        Select Case MyMath.Utilities.GetRandomInteger(0, 4)
            Case 0 : pronounString = ". What will " & ProblemName.PossessivePronoun & " change be if " & ProblemName.SubjectivePronoun & " pays " & ToCurrencyString(paidAmount) & "?"
            Case 1 : pronounString = ". How much change will " & ProblemName.SubjectivePronoun & " get back from " & ToCurrencyString(paidAmount) & "?"
            Case 2 : pronounString = ". How much money will " & ProblemName.SubjectivePronoun & " get back if " & ProblemName.SubjectivePronoun & " pays " & ToCurrencyString(paidAmount) & "?"
            Case 3 : pronounString = ". If " & ProblemName.SubjectivePronoun & " had " & ToCurrencyString(paidAmount) & ", how much money will " & ProblemName.SubjectivePronoun & " have left?"
        End Select

        ProblemText = ProblemName.Name & " purchases " & itemsString & pronounString
        ProblemSolution = ToCurrencyString(change)
    End Sub

    ''' <summary>
    ''' Calculates the solution for Problem 1005
    ''' </summary>
    Private Sub Problem1005()
        Dim itemsString As String = GetItemsString(Items)
        Dim totalCost As Decimal = CalculateTotalItemsCost(Items)
        ' Tax is computed on the undiscounted total and then added. For a total of 20.00, if the
        ' tax helper returns 1.20, the answer is formatted from 21.20.
        Dim salesTax As Decimal = CalculateSalesTax(SalesTaxRate, totalCost)
        Dim finalCost As Decimal = totalCost + salesTax

        ' The rate is formatted once and reused in whichever phrasing is picked.
        Dim salesTaxRateString = ToPercentString(SalesTaxRate)

        Dim pronounString As String = String.Empty
        ' Both suffixes attach directly, with no comma, because the sentence already opens with
        ' "What is the total cost of".
        Select Case MyMath.Utilities.GetRandomInteger(0, 2)
            Case 0 : pronounString = " if there is a " & salesTaxRateString & " sales tax?"
            Case 1 : pronounString = " if the sales tax is " & salesTaxRateString & "?"
        End Select

        ProblemText = "What is the total cost of " & itemsString & pronounString
        ProblemSolution = ToCurrencyString(finalCost)
    End Sub

    ''' <summary>
    ''' Calculates the solution for Problem 1006
    ''' </summary>
    Private Sub Problem1006()
        Dim itemsString As String = GetItemsString(Items)
        Dim totalCost As Decimal = CalculateTotalItemsCost(Items)
        Dim salesTax As Decimal = CalculateSalesTax(SalesTaxRate, totalCost)
        Dim finalCost As Decimal = totalCost + salesTax

        Dim salesTaxRateString = ToPercentString(SalesTaxRate)

        Dim pronounString As String = String.Empty
        ' Same tax arithmetic as 1005, wrapped in the "If <name> wanted to buy" form with the
        ' name's pronouns.
        Select Case MyMath.Utilities.GetRandomInteger(0, 3)
            Case 0 : pronounString = ", how much would it cost " & ProblemName.ObjectivePronoun & " if " & ProblemName.SubjectivePronoun & " also had to pay a " & salesTaxRateString & " sales tax?"
            Case 1 : pronounString = ", how much would " & ProblemName.SubjectivePronoun & " have to pay if there was a " & salesTaxRateString & " sales tax?"
            Case 2 : pronounString = ", how much money would " & ProblemName.SubjectivePronoun & " need if the sales tax was " & salesTaxRateString & "?"
        End Select

        ProblemText = "If " & ProblemName.Name & " wanted to buy " & itemsString & pronounString
        ProblemSolution = ToCurrencyString(finalCost)
    End Sub

    ''' <summary>
    ''' Calculates the solution for Problem 1007
    ''' </summary>
    Private Sub Problem1007()
        Dim itemsString As String = GetItemsString(Items)
        Dim totalCost As Decimal = CalculateTotalItemsCost(Items)
        Dim salesTax As Decimal = CalculateSalesTax(SalesTaxRate, totalCost)
        Dim finalCost As Decimal = totalCost + salesTax

        Dim salesTaxRateString = ToPercentString(SalesTaxRate)

        Dim pronounString As String = String.Empty
        ' Statement form of problem 1006, using "purchases" and suffixes that start with ". ".
        Select Case MyMath.Utilities.GetRandomInteger(0, 3)
            Case 0 : pronounString = ". How much would it cost " & ProblemName.ObjectivePronoun & " if " & ProblemName.SubjectivePronoun & " also had to pay a " & salesTaxRateString & " sales tax?"
            Case 1 : pronounString = ". How much would " & ProblemName.SubjectivePronoun & " have to pay if there was a " & salesTaxRateString & " sales tax?"
            Case 2 : pronounString = ". How much money would " & ProblemName.SubjectivePronoun & " need if the sales tax was " & salesTaxRateString & "?"
        End Select

        ProblemText = ProblemName.Name & " purchases " & itemsString & pronounString
        ProblemSolution = ToCurrencyString(finalCost)
    End Sub

    ''' <summary>
    ''' Calculates the solution for Problem 1008
    ''' </summary>
    Private Sub Problem1008()
        Dim itemsString As String = GetItemsString(Items)
        Dim totalCost As Decimal = CalculateTotalItemsCost(Items)
        ' The discount is subtracted rather than added. For a total of 40.00, if the discount
        ' helper returns 10.00, the answer is formatted from 30.00.
        Dim discount As Decimal = CalculateDiscount(DiscountRate, totalCost)
        Dim finalCost As Decimal = totalCost - discount

        Dim discountRateString = ToPercentString(DiscountRate)

        Dim pronounString As String = String.Empty
        Select Case MyMath.Utilities.GetRandomInteger(0, 2)
            Case 0 : pronounString = " if there is a " & discountRateString & " discount?"
            ' States the same rate as case 0, worded as an amount "off the regular price".
            Case 1 : pronounString = " if the items are on sale for " & discountRateString & " off the regular price?"
        End Select

        ProblemText = "What is the total cost of " & itemsString & pronounString
        ProblemSolution = ToCurrencyString(finalCost)
    End Sub

    ''' <summary>
    ''' Calculates the solution for Problem 1009
    ''' </summary>
    Private Sub Problem1009()
        Dim itemsString As String = GetItemsString(Items)
        Dim totalCost As Decimal = CalculateTotalItemsCost(Items)
        Dim discount As Decimal = CalculateDiscount(DiscountRate, totalCost)
        Dim finalCost As Decimal = totalCost - discount

        Dim discountRateString = ToPercentString(DiscountRate)

        Dim pronounString As String = String.Empty
        ' Same discount arithmetic as 1008, phrased around the name and its pronouns.
        Select Case MyMath.Utilities.GetRandomInteger(0, 3)
            Case 0 : pronounString = ", how much would it cost " & ProblemName.ObjectivePronoun & " if there was a " & discountRateString & " discount?"
            Case 1 : pronounString = ", how much would " & ProblemName.SubjectivePronoun & " have to pay if the items were on sale for " & discountRateString & " off the regular price?"
            Case 2 : pronounString = ", how much money would " & ProblemName.SubjectivePronoun & " need if the items were reduced by " & discountRateString & "?"
        End Select

        ProblemText = "If " & ProblemName.Name & " wanted to buy " & itemsString & pronounString
        ProblemSolution = ToCurrencyString(finalCost)
    End Sub

    ''' <summary>
    ''' Calculates the solution for Problem 1010
    ''' </summary>
    Private Sub Problem1010()
        Dim itemsString As String = GetItemsString(Items)
        Dim totalCost As Decimal = CalculateTotalItemsCost(Items)
        Dim discount As Decimal = CalculateDiscount(DiscountRate, totalCost)
        Dim finalCost As Decimal = totalCost - discount

        Dim discountRateString = ToPercentString(DiscountRate)

        Dim pronounString As String = String.Empty
        ' Statement form of problem 1009.
        Select Case MyMath.Utilities.GetRandomInteger(0, 3)
            Case 0 : pronounString = ". How much would it cost " & ProblemName.ObjectivePronoun & " if there was a " & discountRateString & " discount?"
            Case 1 : pronounString = ". How much would " & ProblemName.SubjectivePronoun & " have to pay if the items were on sale for " & discountRateString & " off the regular price?"
            Case 2 : pronounString = ". How much money would " & ProblemName.SubjectivePronoun & " need if the items were reduced by " & discountRateString & "?"
        End Select

        ProblemText = ProblemName.Name & " purchases " & itemsString & pronounString
        ProblemSolution = ToCurrencyString(finalCost)
    End Sub

    ''' <summary>
    ''' Calculates the solution for Problem 1011
    ''' </summary>
    Private Sub Problem1011()
        Dim itemsString As String = GetItemsString(Items)
        Dim totalCost As Decimal = CalculateTotalItemsCost(Items)
        ' Order matters: the discount is applied first, and tax is then computed on the reduced
        ' cost. With a total of 50.00 and a discount of 5.00, the tax helper is given 45.00, not
        ' 50.00.
        Dim discount As Decimal = CalculateDiscount(DiscountRate, totalCost)
        Dim costAfterDiscount As Decimal = totalCost - discount
        Dim salesTax As Decimal = CalculateSalesTax(SalesTaxRate, costAfterDiscount)
        Dim finalCost As Decimal = costAfterDiscount + salesTax

        Dim salesTaxRateString = ToPercentString(SalesTaxRate)
        Dim discountRateString = ToPercentString(DiscountRate)

        Dim pronounString As String = String.Empty
        ' Both phrasings name both rates, so the question carries everything needed to reach
        ' finalCost.
        Select Case MyMath.Utilities.GetRandomInteger(0, 2)
            Case 0 : pronounString = " if there is a " & discountRateString & " discount as well as a " & salesTaxRateString & " sales tax?"
            Case 1 : pronounString = " if the items are on sale for " & discountRateString & " off the regular price and there is a sales tax of " & salesTaxRateString & "?"
        End Select

        ProblemText = "What is the total cost of " & itemsString & pronounString
        ProblemSolution = ToCurrencyString(finalCost)
    End Sub

    ''' <summary>
    ''' Calculates the solution for Problem 1012
    ''' </summary>
    Private Sub Problem1012()
        Dim itemsString As String = GetItemsString(Items)
        Dim totalCost As Decimal = CalculateTotalItemsCost(Items)
        Dim discount As Decimal = CalculateDiscount(DiscountRate, totalCost)
        ' Same discount-then-tax order as 1011; this variant differs only in wording.
        Dim costAfterDiscount As Decimal = totalCost - discount
        Dim salesTax As Decimal = CalculateSalesTax(SalesTaxRate, costAfterDiscount)
        Dim finalCost As Decimal = costAfterDiscount + salesTax

        Dim salesTaxRateString = ToPercentString(SalesTaxRate)
        Dim discountRateString = ToPercentString(DiscountRate)

        Dim pronounString As String = String.Empty
        Select Case MyMath.Utilities.GetRandomInteger(0, 3)
            Case 0 : pronounString = ", how much would it cost " & ProblemName.ObjectivePronoun & " if there was a " & discountRateString & " discount as well as a " & salesTaxRateString & " sales tax?"
            Case 1 : pronounString = ", how much would " & ProblemName.SubjectivePronoun & " have to pay if the items were on sale for " & discountRateString & " off the regular price and there was a sales tax of " & salesTaxRateString & "?"
            Case 2 : pronounString = ", how much money would " & ProblemName.SubjectivePronoun & " need if the items were reduced by " & discountRateString & " and there was also a " & salesTaxRateString & " sales tax?"
        End Select

        ProblemText = "If " & ProblemName.Name & " wanted to buy " & itemsString & pronounString
        ProblemSolution = ToCurrencyString(finalCost)
    End Sub

    ''' <summary>
    ''' Calculates the solution for Problem 1013
    ''' </summary>
    Private Sub Problem1013()
        Dim itemsString As String = GetItemsString(Items)
        Dim totalCost As Decimal = CalculateTotalItemsCost(Items)
        Dim discount As Decimal = CalculateDiscount(DiscountRate, totalCost)
        ' Same discount-then-tax order as 1011, in the statement form.
        Dim costAfterDiscount As Decimal = totalCost - discount
        Dim salesTax As Decimal = CalculateSalesTax(SalesTaxRate, costAfterDiscount)
        Dim finalCost As Decimal = costAfterDiscount + salesTax

        Dim salesTaxRateString = ToPercentString(SalesTaxRate)
        Dim discountRateString = ToPercentString(DiscountRate)

        Dim pronounString As String = String.Empty
        Select Case MyMath.Utilities.GetRandomInteger(0, 3)
            Case 0 : pronounString = ". How much would it cost " & ProblemName.ObjectivePronoun & " if there was a " & discountRateString & " discount as well as a " & salesTaxRateString & " sales tax?"
            Case 1 : pronounString = ". How much would " & ProblemName.SubjectivePronoun & " have to pay if the items were on sale for " & discountRateString & " off the regular price and there was a sales tax of " & salesTaxRateString & "?"
            Case 2 : pronounString = ". How much money would " & ProblemName.SubjectivePronoun & " need if the items were reduced by " & discountRateString & " and there was also a " & salesTaxRateString & " sales tax?"
        End Select

        ProblemText = ProblemName.Name & " purchases " & itemsString & pronounString
        ProblemSolution = ToCurrencyString(finalCost)
    End Sub

#End Region

#Region " Write XML Methods "

    ''' <summary>
    ''' Writes the xml for this valuset.
    ''' </summary>
    ''' <param name="writer">The XMLWriter we are using to write the Xml</param>
    ''' <returns>XmlWriter</returns>
    Public Function WriteXml(writer As XmlWriter) As XmlWriter

        ' With a Nothing writer, nothing is written and Nothing is returned. Otherwise the same
        ' writer is returned so callers can keep writing after this element.
        If Not writer Is Nothing Then
            ' Writes one element with three attributes. The items, rates, name and quantity are
            ' not saved.
            writer.WriteStartElement("valueSet")

            ' Invariant culture keeps the number's text free of regional formatting before ReadXml
            ' parses it back with CInt.
            writer.WriteAttributeString("problemIndex", ProblemIndex.ToString(CultureInfo.InvariantCulture))
            ' The attribute order here must match the positional reads in ReadXml: index, then
            ' text, then solution.
            writer.WriteAttributeString("problemText", ProblemText)
            writer.WriteAttributeString("problemSolution", ProblemSolution)

            writer.WriteEndElement()
        End If

        'Return XmlWriter
        Return writer

    End Function

#End Region

#Region " Read XML Method "

    ''' <summary>
    ''' Reads the next node set to this ValueSet
    ''' </summary>
    ''' <param name="iterator">XPathNodeIterator of this node</param>
    Public Sub ReadXml(iterator As XPathNodeIterator)

        ' Reads attributes by position, not by name, so iterator.Current must sit on the element
        ' that WriteXml produced.
        If Not iterator Is Nothing Then
            iterator.Current.MoveToFirstAttribute()
            ' CInt throws if the first attribute is not numeric text, for example if the attribute
            ' order written to the file differs from the one above.
            ProblemIndex = CInt(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            ProblemText = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            ' Restores only the three saved values. Items, the rates and ProblemName keep whatever
            ' this instance already held, and the navigator is left on the last attribute rather
            ' than on the element.
            ProblemSolution = iterator.Current.Value
        End If

    End Sub

#End Region

#Region " Implementation of ICloneable "

    ''' <summary>
    ''' Creates a deep copy of this object
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone

        ' MemberwiseClone copies each field into the new object. The strings, numbers and rates
        ' become independent values, but the clone and the original hold the same Items
        ' collection, so adding or removing items through one is seen by the other.
        Return MemberwiseClone()

    End Function

#End Region

End Class
End Namespace
