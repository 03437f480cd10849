' Holds the inputs for one wages problem (hourly rate, hours worked, deduction percentage, names,
' a template and which quantity to solve for) and turns them into problem text and an answer.
' CreateQuestion must run after those properties are set. It derives gross pay, deductions and net
' pay, formats every amount, fills the template through WagesUtilities.GetProblemText and picks
' the Solution string by SolveFor. WriteXml and ReadXml persist only ProblemText and Solution, so
' a set read back from XML can be shown but not regenerated from its numbers.
Imports ZallaLor.MathResourceStudio7.ConsumerMath
Imports ZallaLor.MathResourceStudio7.WordProblems
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Utilities

Namespace ConsumerMath
Public Class WagesValueSet
    Implements ICloneable

    Private m_grossPay As Decimal
    Private m_netPay As Decimal
    Private m_deductions As Decimal

    Public Enum SolveForOption
        GrossPay
        NetPay
        HourlyRate
        HoursWorked
        DeductionsPercent
        Deductions
    End Enum

#Region " Properties "

    Private _itemIndex As Integer
    Public Property ItemIndex() As Integer
        Get
            Return _itemIndex
        End Get
        Set(ByVal value As Integer)
            _itemIndex = value
        End Set
    End Property

    Private _solveFor As Integer
    ''' <summary>
    ''' Holds a SolveForOption value as an Integer; CreateQuestion uses it to choose which formatted
    ''' amount becomes Solution.
    ''' </summary>
    Public Property SolveFor() As Integer
        Get
            Return _solveFor
        End Get
        Set(ByVal value As Integer)
            _solveFor = value
        End Set
    End Property

    Private _problemTemplate As String = String.Empty
    Public Property ProblemTemplate() As String
        Get
            Return _problemTemplate
        End Get
        Set(ByVal value As String)
            _problemTemplate = value
        End Set
    End Property

    Private _problemText As String = String.Empty
    Public Property ProblemText() As String
        Get
            Return _problemText
        End Get
        Set(ByVal value As String)
            _problemText = value
        End Set
    End Property

    Private _hoursWorked As Decimal
    Public Property HoursWorked() As Decimal
        Get
            Return _hoursWorked
        End Get
        Set(ByVal value As Decimal)
            _hoursWorked = value
        End Set
    End Property

    Private _hourlyRate As Decimal
    Public Property HourlyRate() As Decimal
        Get
            Return _hourlyRate
        End Get
        Set(ByVal value As Decimal)
            _hourlyRate = value
        End Set
    End Property

    Private _deductionRate As Decimal
    Public Property DeductionRate() As Decimal
        Get
            Return _deductionRate
        End Get
        Set(ByVal value As Decimal)
            _deductionRate = value
        End Set
    End Property

    Private _solution As String = String.Empty
    Public Property Solution() As String
        Get
            Return _solution
        End Get
        Set(ByVal value As String)
            _solution = value
        End Set
    End Property

    'Rather than .Name and .NameMale
    Private _name1 As String = String.Empty
    Public Property Name1() As String
        Get
            Return _name1
        End Get
        Set(ByVal value As String)
            _name1 = value
        End Set
    End Property

    Private _nameMale1 As String = String.Empty
    Public Property NameMale1() As String
        Get
            Return _nameMale1
        End Get
        Set(ByVal value As String)
            _nameMale1 = value
        End Set
    End Property

    Private _nameFemale1 As String = String.Empty
    Public Property NameFemale1() As String
        Get
            Return _nameFemale1
        End Get
        Set(ByVal value As String)
            _nameFemale1 = value
        End Set
    End Property

#End Region

    Public Sub CreateQuestion()
        Dim grossPayString As String = String.Empty
        Dim netPayString As String = String.Empty
        Dim hourlyRateString As String = String.Empty
        Dim hoursWorkedString As String = String.Empty
        Dim deductionsPercentString As String = String.Empty
        Dim deductionsString As String = String.Empty

        ' Gross pay is rate times hours, and the deduction is that percentage of it rounded to
        ' cents, half away from zero; for example 10.25 × 3 = 30.75, 7% of that is 2.1525, giving
        ' 2.15 and a net pay of 28.60.
        Dim gp As Decimal = Decimal.Multiply(Me.HourlyRate, Me.HoursWorked)
        Dim dv As Decimal = Math.Round(gp * (Me.DeductionRate * 0.01D), 2, MidpointRounding.AwayFromZero)
        ' dv is rounded to cents before this subtraction, so the shown deduction and net pay
        ' add up to the gross.
        Dim np As Decimal = Decimal.Subtract(gp, dv)

        ' Every amount is formatted, not just the answer, because any template may quote any of
        ' them; FormatCurrency uses the current culture's currency format with two decimals.
        hourlyRateString = FormatCurrency(Me.HourlyRate, 2)
        hoursWorkedString = StringUtilities.SmallNumToWord(Me.HoursWorked) & " " & StringUtilities.TimePluralityHours(Me.HoursWorked)
        ' The rate keeps the form of its Decimal value, so 7 gives 7% and 7.5 gives 7.5%.
        deductionsPercentString = Me.DeductionRate & "%"
        deductionsString = FormatCurrency(dv, 2)
        grossPayString = FormatCurrency(gp, 2)
        netPayString = FormatCurrency(np, 2)

        ProblemText = WagesUtilities.GetProblemText(ProblemTemplate, grossPayString, netPayString, hourlyRateString, hoursWorkedString, deductionsPercentString, deductionsString, Name1, NameMale1, NameFemale1, SolveFor)
        ' A SolveFor outside the six options matches no case and leaves Solution as it was before
        ' the call.
        Select Case SolveFor
            Case WagesValueSet.SolveForOption.GrossPay
                Solution = grossPayString
            Case WagesValueSet.SolveForOption.NetPay
                Solution = netPayString
            Case WagesValueSet.SolveForOption.HourlyRate
                Solution = hourlyRateString
            Case WagesValueSet.SolveForOption.HoursWorked
                Solution = hoursWorkedString
            Case WagesValueSet.SolveForOption.DeductionsPercent
                Solution = deductionsPercentString
            Case WagesValueSet.SolveForOption.Deductions
                Solution = deductionsString
        End Select
    End Sub

#Region " Xml Processing "

    ''' <summary>
    ''' A null writer is handed straight back; otherwise one valueSet element with two attributes is
    ''' written.
    ''' </summary>
    Public Function WriteXml(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If writer Is Nothing Then Return writer
        writer.WriteStartElement("valueSet")
        writer.WriteAttributeString("problemText", Me.ProblemText)
        writer.WriteAttributeString("solution", Me.Solution)
        writer.WriteEndElement()
        Return writer
    End Function

    Public Sub ReadXml(ByVal myIterator As System.Xml.XPath.XPathNodeIterator)
        If myIterator Is Nothing Then Return
        ' The first attribute is read before the loop because MoveToNextAttribute only advances
        ' from an attribute already reached. Names are compared in lower case, and itemText is
        ' accepted as another name for problemText.
        myIterator.Current.MoveToFirstAttribute()
        Select Case myIterator.Current.Name.ToLowerInvariant
            Case "itemText".ToLowerInvariant, "problemText".ToLowerInvariant
                Me.ProblemText = myIterator.Current.Value
            Case "solution".ToLowerInvariant
                Me.Solution = myIterator.Current.Value
        End Select
        ' A later attribute with a matching name overwrites an earlier one; unknown attributes are
        ' skipped.
        While myIterator.Current.MoveToNextAttribute
            Select Case myIterator.Current.Name.ToLowerInvariant
                Case "itemText".ToLowerInvariant, "problemText".ToLowerInvariant
                    Me.ProblemText = myIterator.Current.Value
                Case "solution".ToLowerInvariant
                    Me.Solution = myIterator.Current.Value
            End Select
        End While
    End Sub

#End Region

    Public Function Clone() As Object Implements ICloneable.Clone
        ' Every field is a Decimal, Integer or String, so the member-wise copy shares nothing that
        ' can be changed in place.
        Dim newClone As WagesValueSet = MemberwiseClone()  ' Shallow copy is all I need for this
        Return newClone
    End Function

End Class
End Namespace
