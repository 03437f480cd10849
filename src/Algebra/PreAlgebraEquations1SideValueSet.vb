' Holds one generated one-step equation. The caller first sets the operation name, the numbers,
' the factor, the letter and the side flag, then calls CalculateSolution. That method may change
' the numbers so the result stays non-negative or divides evenly, and it builds the Expression and
' Answer strings from them. A random draw inside it decides which operand carries the letter and
' which order the operands take. WriteXml and ReadXml carry only Expression and Answer, so an
' object that was read back has no numbers set.
Namespace Algebra
Public Class PreAlgebraEquations1SideValueSet
    Implements ICloneable

    Private _operation As String = String.Empty
    Private _number As Decimal
    Private _variable As Decimal
    Private _factor As Decimal
    Private _variableLetter As String = String.Empty
    Private _variablePosition As Integer 'Left or Right Side?
    ''' <summary>
    ''' When 0, the operands and symbol come before the equals sign and the result comes after it;
    ''' any other value writes the result first.
    ''' </summary>
    Private _variableSide As Integer
    Private _answer As String = String.Empty
    Private _expression As String = String.Empty

#Region "Properties"
    Public Property Operation() As String
        Get
            Return _operation
        End Get
        Set(ByVal value As String)
            _operation = value
        End Set
    End Property

    Public Property Number() As Decimal
        Get
            Return _number
        End Get
        Set(ByVal value As Decimal)
            _number = value
        End Set
    End Property

    Public Property Variable() As Decimal
        Get
            Return _variable
        End Get
        Set(ByVal value As Decimal)
            _variable = value
        End Set
    End Property

    Public Property Factor() As Decimal
        Get
            Return _factor
        End Get
        Set(ByVal value As Decimal)
            _factor = value
        End Set
    End Property

    Public Property VariableLetter() As String
        Get
            Return _variableLetter
        End Get
        Set(ByVal value As String)
            _variableLetter = value
        End Set
    End Property

    Public Property VariablePosition() As Integer
        Get
            Return _variablePosition
        End Get
        Set(ByVal value As Integer)
            _variablePosition = value
        End Set
    End Property

    Public Property VariableSide() As Integer
        Get
            Return _variableSide
        End Get
        Set(ByVal value As Integer)
            _variableSide = value
        End Set
    End Property

    Public Property Answer() As String
        Get
            Return _answer
        End Get
        Set(ByVal value As String)
            _answer = value
        End Set
    End Property

    Public Property Expression() As String
        Get
            Return _expression
        End Get
        Set(ByVal value As String)
            _expression = value
        End Set
    End Property
#End Region

#Region "Method"
    Public Sub CalculateSolution()
        Dim symbol As String = String.Empty
        Dim leftValue As String = String.Empty
        Dim rightValue As String = String.Empty
        Dim factor As String = String.Empty
        Dim rightSideValue As String = String.Empty
        ' The code only tests whether this is 0. The same draw decides the operand order in each
        ' case and which side of the symbol gets the letter further down.
        Dim rnd As Integer = MyMath.Utilities.GetRandomInteger(0, 2)

        Select Case _operation
            Case "addition"
                symbol = My.Resources.SymbolAddition
                rightSideValue = MyMath.Utilities.NumberToCurrentCultureFormat(_number + _variable)
            Case "subtraction"
                ' The values are swapped so the subtraction never goes negative. With rnd 0,
                ' variable 3 and number 7, they are swapped to 7 and 3, giving "x - 3 = 4" with
                ' answer x = 7.
                Dim originalVariable As Decimal = _variable
                Dim originalNumber As Decimal = _number
                If rnd = 0 Then
                    'Ensure positive answer
                    If _variable < _number Then
                        _variable = originalNumber
                        _number = originalVariable
                    End If
                    rightSideValue = MyMath.Utilities.NumberToCurrentCultureFormat(_variable - _number)
                Else
                    'Ensure positive answer
                    If _variable > _number Then
                        _variable = originalNumber
                        _number = originalVariable
                    End If
                    rightSideValue = MyMath.Utilities.NumberToCurrentCultureFormat(_number - _variable)
                End If

                symbol = My.Resources.SymbolSubtraction
            Case "multiplication"
                symbol = My.Resources.SymbolMultiplication
                rightSideValue = MyMath.Utilities.NumberToCurrentCultureFormat(_number * _variable)
            Case "division"
                ' The unknown is made a multiple of the divisor so the quotient is whole, and a
                ' zero divisor becomes 2. With number 4 and variable 3, variable becomes 12,
                ' giving "x ÷ 4 = 3" and x = 12.
                If rnd = 0 Then
                    If _number = 0 Then
                        _number = 2
                    End If
                    _variable = _number * _variable
                    rightSideValue = MyMath.Utilities.NumberToCurrentCultureFormat(_variable / _number)
                Else
                    If _variable = 0 Then
                        _variable = 2
                    End If
                    _number = _number * _variable
                    rightSideValue = MyMath.Utilities.NumberToCurrentCultureFormat(_number / _variable)
                End If
                symbol = MyMath.Utilities.GetHorizontalDivisionFormat()
            ' The factor is only formatted in this case and the next one. In every other case it
            ' stays empty, so the letter stands alone.
            Case "multiplicationAddition"
                symbol = My.Resources.SymbolAddition
                factor = MyMath.Utilities.NumberToCurrentCultureFormat(_factor)
                rightSideValue = MyMath.Utilities.NumberToCurrentCultureFormat(_number + (_factor * _variable))
            Case "multiplicationSubtraction"
                If rnd = 0 Then
                    ' The smaller of variable and factor is raised by one each pass until their
                    ' product reaches number. With number 20, variable 3 and factor 4, variable
                    ' goes to 4 and then factor to 5. That gives "5x - 20 = 0".
                    Do While _number > (_variable * _factor)
                        If _variable < _factor Then
                            _variable = _variable + 1
                        Else
                            _factor = _factor + 1
                        End If
                    Loop
                    rightSideValue = MyMath.Utilities.NumberToCurrentCultureFormat((_factor * _variable) - _number)
                Else
                    ' Number is raised by steps of 10 until it is at least the product. With
                    ' number 5, variable 3 and factor 4, number becomes 15, giving "15 - 4x = 3".
                    Do While _number < (_variable * _factor)
                        _number += 10
                    Loop
                    rightSideValue = MyMath.Utilities.NumberToCurrentCultureFormat(_number - (_factor * _variable))
                End If
                factor = MyMath.Utilities.NumberToCurrentCultureFormat(_factor)
                symbol = My.Resources.SymbolSubtraction
        End Select

        ' This uses the same rnd as the case above. That keeps the letter on the operand that the
        ' adjustments made the unknown.
        If rnd = 0 Then
            leftValue = factor & _variableLetter
            rightValue = MyMath.Utilities.NumberToCurrentCultureFormat(_number)
        Else
            leftValue = MyMath.Utilities.NumberToCurrentCultureFormat(_number)
            rightValue = factor & _variableLetter
        End If

        If _variableSide = 0 Then
            _expression = leftValue & " " & symbol & " " & rightValue & " " & My.Resources.SymbolEquivalent & " " & rightSideValue
        Else
            _expression = rightSideValue & " " & My.Resources.SymbolEquivalent & " " & leftValue & " " & symbol & " " & rightValue
        End If

        ' This reads _variable after any swap or scaling above, so the answer matches the shown
        ' expression.
        _answer = _variableLetter & " " & My.Resources.SymbolEquivalent & " " & MyMath.Utilities.NumberToCurrentCultureFormat(_variable)
    End Sub

    ''' <summary>
    ''' If the writer is Nothing, nothing is written and Nothing is returned.
    ''' </summary>
    Public Function WriteXml(ByVal writer As Xml.XmlWriter) As Xml.XmlWriter
        If writer IsNot Nothing Then
            'open tag
            writer.WriteStartElement("valueSet")


            writer.WriteAttributeString("expression", Expression)
            writer.WriteAttributeString("answer", Answer)

            'close tag
            writer.WriteEndElement()
        End If

        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            ' Attributes are read by position, expression first and answer second. This matches
            ' the order WriteXml uses, so reordering either method breaks round-tripping.
            iterator.Current.MoveToFirstAttribute()
            Expression = iterator.Current.Value

            iterator.Current.MoveToNextAttribute()
            Answer = iterator.Current.Value
        End If
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        ' MemberwiseClone copies every field. The fields are Decimal, Integer or immutable String,
        ' so changing the copy's properties leaves the original unchanged.
        Dim copy As PreAlgebraEquations1SideValueSet = CType(Me.MemberwiseClone, PreAlgebraEquations1SideValueSet)

        Return copy
    End Function
#End Region

End Class
End Namespace
