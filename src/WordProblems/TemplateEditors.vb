Imports ZallaLor.MathResourceStudio7.MyCollections

Namespace WordProblems
    ''' <summary>
    ''' Template editor of the whole-number word problems; Check Template opens the checker with the
    ''' activity's value ranges, number format, names and objects.
    ''' </summary>
    Public MustInherit Class WholeNumberTemplateEditor
        Inherits TemplateGridEditor

        ''' <summary>
        ''' Title returned by the Caption override; each derived editor passes its own title through
        ''' the constructor, so none of them overrides Caption itself.
        ''' </summary>
        Private ReadOnly _caption As String
        ''' <summary>
        ''' Returned by the FileType override and fixed at construction; each derived editor passes
        ''' its own value, such as "DivisionProblemTemplates" for division.
        ''' </summary>
        Private ReadOnly _fileType As String
        ''' <summary>
        ''' Set by the constructor and settable afterwards; CheckTemplate copies the current value
        ''' into the checker on every run, so a change shows up in the next check.
        ''' </summary>
        Public Property NumberFormat As NumberFormatType
        ''' <summary>
        ''' The four range bounds are not set by the constructor, so they stay 0 until the caller
        ''' assigns them. They are copied into the checker as they are, and nothing here checks that
        ''' a low bound is at most its high bound.
        ''' </summary>
        Public Property FirstValueRangeLow As Integer
        Public Property FirstValueRangeHigh As Integer
        Public Property SecondValueRangeLow As Integer
        Public Property SecondValueRangeHigh As Integer

        ''' <summary>
        ''' Passes templates and filePath to the base editor first, since Visual Basic requires the
        ''' base constructor call to come first. It then stores the caption and file type that back
        ''' Caption and FileType. It also fills the inherited ProblemNames and ProblemObjects, which
        ''' ShowChecker later hands to the checker.
        ''' </summary>
        Protected Sub New(ByVal caption As String, ByVal fileType As String, ByVal templates As TCollection(Of WordProblemTemplate), ByVal numberFormat As NumberFormatType,
                          ByVal names As TCollection(Of ProblemName), ByVal objects As TCollection(Of ProblemObject), ByVal filePath As String)
            MyBase.New(templates, filePath)
            _caption = caption
            _fileType = fileType
            Me.NumberFormat = numberFormat
            ProblemNames = names
            ProblemObjects = objects
        End Sub

        ''' <summary>
        ''' Caption and FileType return only what the constructor stored, so they stay the same for
        ''' the editor's whole life.
        ''' </summary>
        Protected Overrides ReadOnly Property Caption As String
            Get
                Return _caption
            End Get
        End Property

        Protected Overrides ReadOnly Property FileType As String
            Get
                Return _fileType
            End Get
        End Property

        ''' <summary>Fills the checker's common settings, shows it and disposes it.</summary>
        Protected Sub ShowChecker(ByVal checker As ProblemTemplateChecker, ByVal template As String)
            ' The Using block takes ownership of the checker and disposes it when the dialog
            ' closes or if any step throws. Callers must not touch the checker after ShowChecker
            ' returns.
            Using checker
                ' Every setting goes on before ShowDialog, because ShowDialog blocks until the
                ' checker closes. Anything set afterwards would come too late for the check.
                checker.TemplateText = template
                checker.ProblemNames = ProblemNames
                ' The checker's property for objects is named ProblemObjects1, and the editor's
                ' ProblemObjects goes there.
                checker.ProblemObjects1 = ProblemObjects
                ' Shown modally with this editor as owner; the dialog's result is not read.
                checker.ShowDialog(Me)
            End Using
        End Sub

    End Class

    ''' <summary>
    ''' Division editor: supplies the caption and file type to the shared constructor and uses
    ''' ProblemsDivisionTemplateChecker for checking. The addition, subtraction and multiplication
    ''' editors below follow the same pattern and differ only in these three things.
    ''' </summary>
    Public Class ProblemsDivisionTemplateEditor
        Inherits WholeNumberTemplateEditor

        Public Sub New(ByVal templates As TCollection(Of WordProblemTemplate), ByVal numberFormat As NumberFormatType, ByVal names As TCollection(Of ProblemName), ByVal objects As TCollection(Of ProblemObject), ByVal filePath As String)
            MyBase.New("Division Problem Templates", "DivisionProblemTemplates", templates, numberFormat, names, objects, filePath)
        End Sub

        ''' <summary>
        ''' Creates the division checker and copies the number format and the four range bounds onto
        ''' it. It leaves the shared settings, the showing and the disposal to ShowChecker, whose
        ''' Using disposes the checker, so there is no Using here.
        ''' </summary>
        Protected Overrides Sub CheckTemplate(ByVal template As String, ByVal solveFor As Integer)
            Dim checker As New ProblemsDivisionTemplateChecker
            checker.NumberFormat = NumberFormat
            checker.FirstValueRangeLow = FirstValueRangeLow
            checker.FirstValueRangeHigh = FirstValueRangeHigh
            checker.SecondValueRangeLow = SecondValueRangeLow
            checker.SecondValueRangeHigh = SecondValueRangeHigh
            ShowChecker(checker, template)
        End Sub
    End Class
End Namespace

Namespace ConsumerMath
    ''' <summary>
    ''' Simple-interest editor: derives straight from TemplateGridEditor and passes no names or
    ''' objects. Its principal, rate and time settings are set by a caller after construction, and
    ''' CheckTemplate copies them onto the checker.
    ''' </summary>
    Public Class SimpleInterestTemplateEditor
        Inherits WordProblems.TemplateGridEditor

        Public Property PrincipalRangeHigh As Integer
        Public Property PrincipalRangeLow As Integer
        Public Property RateRangeHigh As Integer
        Public Property RateRangeLow As Integer
        ''' <summary>
        ''' Rate decimals are kept as text and handed to the checker unchanged, while the range
        ''' bounds are whole numbers.
        ''' </summary>
        Public Property RateDecimals As String = String.Empty
        Public Property TimeRangeHigh As Integer
        Public Property TimeRangeLow As Integer
        Public Property PrincipalDistribution As Enumerations.DistributionEnumeration
        Public Property RoundPrincipal As Boolean
        Public Property PrincipalShowCents As Boolean

        Public Sub New(ByVal templates As TCollection(Of WordProblems.WordProblemTemplate), ByVal filePath As String)
            MyBase.New(templates, filePath)
        End Sub

        Protected Overrides ReadOnly Property Caption As String
            Get
                Return "Simple Interest Problem Templates"
            End Get
        End Property
        Protected Overrides ReadOnly Property FileType As String
            Get
                Return "SimpleInterestProblemTemplates"
            End Get
        End Property
        ''' <summary>
        ''' Unlike the whole-number editors, which keep the base class's choices, this override
        ''' lists five values a simple-interest template can solve for.
        ''' </summary>
        Protected Overrides ReadOnly Property SolveForChoices As String()
            Get
                Return {"Interest", "Principal", "Time", "Rate", "Balance"}
            End Get
        End Property

        ''' <summary>
        ''' Builds the checker inside Using and copies the template text and every setting onto it.
        ''' It shows the checker modally and disposes it when it closes.
        ''' </summary>
        Protected Overrides Sub CheckTemplate(ByVal template As String, ByVal solveFor As Integer)
            Using p As New SimpleInterestTemplateChecker
                p.TemplateText = template
                p.PrincipalRangeHigh = PrincipalRangeHigh
                p.PrincipalRangeLow = PrincipalRangeLow
                p.RateRangeHigh = RateRangeHigh
                p.RateRangeLow = RateRangeLow
                p.RateDecimals = RateDecimals
                p.TimeRangeHigh = TimeRangeHigh
                p.TimeRangeLow = TimeRangeLow
                p.PrincipalDistribution = PrincipalDistribution
                p.RoundPrincipal = RoundPrincipal
                p.PrincipalShowCents = PrincipalShowCents
                ' The solveFor value that CheckTemplate receives goes to the checker here.
                p.SolveFor = solveFor
                p.ShowDialog(Me)
            End Using
        End Sub
    End Class

    ''' <summary>
    ''' Wages editor: takes names but no objects. Its pay settings are set by the caller after
    ''' construction and copied onto the checker in CheckTemplate.
    ''' </summary>
    Public Class WagesTemplateEditor
        Inherits WordProblems.TemplateGridEditor

        Public Property HourlyRateHigh As Integer
        Public Property HourlyRateLow As Integer
        Public Property HoursWorkedHigh As Integer
        Public Property HoursWorkedLow As Integer
        ''' <summary>
        ''' Rounding step for the hourly rate, kept as text ("0.10" unless the caller changes it)
        ''' and handed to the checker unchanged.
        ''' </summary>
        Public Property RoundHourlyRate As String = "0.10"
        Public Property DeductionsHigh As Integer
        Public Property DeductionsLow As Integer
        ''' <summary>
        ''' Decimals for deductions, also text, "0" by default.
        ''' </summary>
        Public Property DeductionsDecimals As String = "0"

        ''' <summary>
        ''' Stores the names after the base constructor has run; no objects are passed to this
        ''' editor.
        ''' </summary>
        Public Sub New(ByVal templates As TCollection(Of WordProblems.WordProblemTemplate), ByVal names As TCollection(Of WordProblems.ProblemName), ByVal filePath As String)
            MyBase.New(templates, filePath)
            ProblemNames = names
        End Sub

        Protected Overrides ReadOnly Property Caption As String
            Get
                Return "Wages Problem Templates"
            End Get
        End Property
        Protected Overrides ReadOnly Property FileType As String
            Get
                Return "WagesProblemTemplates"
            End Get
        End Property
        Protected Overrides ReadOnly Property SolveForChoices As String()
            Get
                Return {"Gross Pay", "Net Pay", "Hourly Rate", "Hours Worked", "Deductions Percent", "Deductions"}
            End Get
        End Property

        ''' <summary>
        ''' Same pattern as the simple-interest check. It puts a checker in Using and sets the
        ''' template text, the names, every pay setting and the solve-for value, then shows it
        ''' modally.
        ''' </summary>
        Protected Overrides Sub CheckTemplate(ByVal template As String, ByVal solveFor As Integer)
            Using p As New WagesTemplateChecker
                p.TemplateText = template
                p.ProblemNames = ProblemNames
                p.HourlyRateHigh = HourlyRateHigh
                p.HourlyRateLow = HourlyRateLow
                p.HoursWorkedHigh = HoursWorkedHigh
                p.HoursWorkedLow = HoursWorkedLow
                p.RoundHourlyRate = RoundHourlyRate
                p.DeductionsHigh = DeductionsHigh
                p.DeductionsLow = DeductionsLow
                p.DeductionsDecimals = DeductionsDecimals
                p.SolveFor = solveFor
                p.ShowDialog(Me)
            End Using
        End Sub
    End Class

    ''' <summary>
    ''' Shopping editor: besides names it takes a collection of ShoppingItem values. These are
    ''' stored in the inherited ProblemShoppingItems and handed to the checker.
    ''' </summary>
    Public Class ShoppingProblems2TemplateEditor
        Inherits WordProblems.TemplateGridEditor

        Public Property SalesTaxHigh As Integer
        Public Property SalesTaxLow As Integer
        Public Property SalesTaxDecimals As String = "0"
        Public Property DiscountHigh As Integer
        Public Property DiscountLow As Integer
        Public Property DiscountDecimals As String = "0"
        Public Property QuantityHigh As Integer
        Public Property QuantityLow As Integer
        ''' <summary>
        ''' The quantity format uses the NumberFormatType of the WordProblems namespace.
        ''' </summary>
        Public Property QuantityFormat As WordProblems.NumberFormatType
        ''' <summary>
        ''' Price rounding step as text, "0.10" by default, passed to the checker unchanged.
        ''' </summary>
        Public Property RoundPrices As String = "0.10"

        Public Sub New(ByVal templates As TCollection(Of WordProblems.WordProblemTemplate), ByVal names As TCollection(Of WordProblems.ProblemName), ByVal items As TCollection(Of ShoppingItem), ByVal filePath As String)
            MyBase.New(templates, filePath)
            ProblemNames = names
            ProblemShoppingItems = items
        End Sub

        Protected Overrides ReadOnly Property Caption As String
            Get
                Return "Shopping Problem Templates"
            End Get
        End Property
        Protected Overrides ReadOnly Property FileType As String
            Get
                Return "ShoppingProblems2Templates"
            End Get
        End Property
        Protected Overrides ReadOnly Property SolveForChoices As String()
            Get
                Return {"Total Cost", "Sales Tax", "Discount"}
            End Get
        End Property

        ''' <summary>
        ''' Copies the template, names, shopping items, tax, discount and quantity settings and the
        ''' solve-for value onto the checker. It then shows the checker modally and disposes it on
        ''' close.
        ''' </summary>
        Protected Overrides Sub CheckTemplate(ByVal template As String, ByVal solveFor As Integer)
            Using p As New ShoppingProblems2TemplateChecker
                p.TemplateText = template
                p.ProblemNames = ProblemNames
                p.ProblemShoppingItems = ProblemShoppingItems
                p.SalesTaxHigh = SalesTaxHigh
                p.SalesTaxLow = SalesTaxLow
                p.SalesTaxDecimals = SalesTaxDecimals
                p.DiscountHigh = DiscountHigh
                p.DiscountLow = DiscountLow
                p.DiscountDecimals = DiscountDecimals
                p.QuantityHigh = QuantityHigh
                p.QuantityLow = QuantityLow
                p.QuantityFormat = QuantityFormat
                p.RoundPrices = RoundPrices
                p.SolveFor = solveFor
                p.ShowDialog(Me)
            End Using
        End Sub
    End Class
End Namespace

Namespace WordProblems
    ''' <summary>
    ''' Addition editor: same as the division editor except for the caption, file type and checker
    ''' class.
    ''' </summary>
    Public Class ProblemsAdditionTemplateEditor
        Inherits WholeNumberTemplateEditor

        Public Sub New(ByVal templates As TCollection(Of WordProblemTemplate), ByVal numberFormat As NumberFormatType, ByVal names As TCollection(Of ProblemName), ByVal objects As TCollection(Of ProblemObject), ByVal filePath As String)
            MyBase.New("Addition Problem Templates", "AdditionProblemTemplates", templates, numberFormat, names, objects, filePath)
        End Sub

        Protected Overrides Sub CheckTemplate(ByVal template As String, ByVal solveFor As Integer)
            Dim checker As New ProblemsAdditionTemplateChecker
            checker.NumberFormat = NumberFormat
            checker.FirstValueRangeLow = FirstValueRangeLow
            checker.FirstValueRangeHigh = FirstValueRangeHigh
            checker.SecondValueRangeLow = SecondValueRangeLow
            checker.SecondValueRangeHigh = SecondValueRangeHigh
            ShowChecker(checker, template)
        End Sub
    End Class

    ''' <summary>
    ''' Subtraction editor: same as the division editor except for the caption, file type and
    ''' checker class.
    ''' </summary>
    Public Class ProblemsSubtractionTemplateEditor
        Inherits WholeNumberTemplateEditor

        Public Sub New(ByVal templates As TCollection(Of WordProblemTemplate), ByVal numberFormat As NumberFormatType, ByVal names As TCollection(Of ProblemName), ByVal objects As TCollection(Of ProblemObject), ByVal filePath As String)
            MyBase.New("Subtraction Problem Templates", "SubtractionProblemTemplates", templates, numberFormat, names, objects, filePath)
        End Sub

        Protected Overrides Sub CheckTemplate(ByVal template As String, ByVal solveFor As Integer)
            Dim checker As New ProblemsSubtractionTemplateChecker
            checker.NumberFormat = NumberFormat
            checker.FirstValueRangeLow = FirstValueRangeLow
            checker.FirstValueRangeHigh = FirstValueRangeHigh
            checker.SecondValueRangeLow = SecondValueRangeLow
            checker.SecondValueRangeHigh = SecondValueRangeHigh
            ShowChecker(checker, template)
        End Sub
    End Class

    ''' <summary>
    ''' Multiplication editor: same as the division editor except for the caption, file type and
    ''' checker class.
    ''' </summary>
    Public Class ProblemsMultiplicationTemplateEditor
        Inherits WholeNumberTemplateEditor

        Public Sub New(ByVal templates As TCollection(Of WordProblemTemplate), ByVal numberFormat As NumberFormatType, ByVal names As TCollection(Of ProblemName), ByVal objects As TCollection(Of ProblemObject), ByVal filePath As String)
            MyBase.New("Multiplication Problem Templates", "MultiplicationProblemTemplates", templates, numberFormat, names, objects, filePath)
        End Sub

        Protected Overrides Sub CheckTemplate(ByVal template As String, ByVal solveFor As Integer)
            Dim checker As New ProblemsMultiplicationTemplateChecker
            checker.NumberFormat = NumberFormat
            checker.FirstValueRangeLow = FirstValueRangeLow
            checker.FirstValueRangeHigh = FirstValueRangeHigh
            checker.SecondValueRangeLow = SecondValueRangeLow
            checker.SecondValueRangeHigh = SecondValueRangeHigh
            ShowChecker(checker, template)
        End Sub
    End Class
End Namespace

Namespace WordProblems
    ''' <summary>
    ''' Percent editor: it takes names and objects like the whole-number editors, yet derives
    ''' straight from TemplateGridEditor. It therefore copies them to its checker itself in
    ''' CheckTemplate, beside its value and percent settings.
    ''' </summary>
    Public Class ProblemsPercentTemplateEditor
        Inherits TemplateGridEditor

        Public Property ValueRangeHigh As Integer
        Public Property ValueRangeLow As Integer
        ''' <summary>
        ''' Decimals for values, like PercentDecimals below, are text, "0" by default, and passed to
        ''' the checker unchanged.
        ''' </summary>
        Public Property Decimals As String = "0"
        Public Property Round As Boolean
        Public Property Distribution As Enumerations.DistributionEnumeration
        Public Property PercentRangeHigh As Integer
        Public Property PercentRangeLow As Integer
        Public Property PercentDecimals As String = "0"
        Public Property FavorNonFractionalAnswers As Boolean

        Public Sub New(ByVal templates As TCollection(Of WordProblemTemplate), ByVal names As TCollection(Of ProblemName), ByVal objects As TCollection(Of ProblemObject), ByVal filePath As String)
            MyBase.New(templates, filePath)
            ProblemNames = names
            ProblemObjects = objects
        End Sub

        Protected Overrides ReadOnly Property Caption As String
            Get
                Return "Percent Problem Templates"
            End Get
        End Property
        Protected Overrides ReadOnly Property FileType As String
            Get
                Return "PercentProblemTemplates"
            End Get
        End Property
        ''' <summary>
        ''' Three values a percent template can solve for.
        ''' </summary>
        Protected Overrides ReadOnly Property SolveForChoices As String()
            Get
                Return {"Total Value", "Percent of Value", "Remaining Value"}
            End Get
        End Property

        ''' <summary>
        ''' Builds the checker in Using and copies the template, names, objects, every range and
        ''' flag and the solve-for value onto it. It then shows the checker modally and disposes it
        ''' on close.
        ''' </summary>
        Protected Overrides Sub CheckTemplate(ByVal template As String, ByVal solveFor As Integer)
            Using p As New ProblemPercentTemplateChecker
                p.TemplateText = template
                p.ProblemNames = ProblemNames
                ' As in ShowChecker, the objects go to the checker's ProblemObjects1.
                p.ProblemObjects1 = ProblemObjects
                p.ValueRangeHigh = ValueRangeHigh
                p.ValueRangeLow = ValueRangeLow
                p.Decimals = Decimals
                p.Round = Round
                p.Distribution = Distribution
                p.PercentRangeHigh = PercentRangeHigh
                p.PercentRangeLow = PercentRangeLow
                p.PercentDecimals = PercentDecimals
                p.FavorNonFractionalAnswers = FavorNonFractionalAnswers
                p.SolveFor = solveFor
                p.ShowDialog(Me)
            End Using
        End Sub
    End Class
End Namespace
