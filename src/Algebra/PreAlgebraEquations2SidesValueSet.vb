' Generates practice linear equations with a variable on both sides, built around a preset value
' of the unknown, and stores them as XML. A caller fills the numeric properties and
' ComplexityLevel, then calls CalculateSolution. It randomly picks a form for that level and
' computes the constant on the side opposite the variable term, so that both sides are equal when
' the unknown equals Variable. It then fills Expression and Answer. WriteXml and ReadXml save and
' restore only those two strings, in matching attribute order, and Clone makes a shallow copy.
Namespace Algebra

Public Class PreAlgebraEquations2SidesValueSet
    Implements ICloneable

    ''' <summary>
    ''' Selects the equation form in CalculateSolution; levels 1 through 4 each have their own
    ''' branch.
    ''' </summary>
    Public Property ComplexityLevel() As Integer

    Public Property Number1() As Decimal
    Public Property Number2() As Decimal
    ''' <summary>
    ''' The value the unknown must take for the generated equation to hold; every constant on the
    ''' other side is computed from it, and Answer reports it.
    ''' </summary>
    Public Property Variable() As Decimal

    ''' <summary>
    ''' At levels 1 to 3 this is the coefficient of the variable term; at level 4 it is the
    ''' coefficient on the other side, opposite FactorHigh.
    ''' </summary>
    Public Property FactorLow() As Integer
    Public Property FactorHigh() As Integer

    Public Property VariableLetter() As String = String.Empty

    Public Property VariablePosition() As Integer

    Public Property Answer() As String = String.Empty
    Public Property Expression() As String = String.Empty

    Public Sub CalculateSolution()

        Dim expressionWithVariable As String = String.Empty
        Dim otherFactor As Integer
        Dim otherExpression As String = String.Empty
        Dim lowFactor As Integer
        Dim newNumber As Decimal
        Dim newNumber2 As Decimal
        Dim newNumberAsString As String = String.Empty
        Dim newNumber2AsString As String = String.Empty

        ' Each branch writes the variable term with its coefficient first, then evaluates that
        ' side at x = Variable. It builds the other side as a constant plus or minus the bare
        ' variable, with the constant adjusted so both sides match at that value.
        Select Case ComplexityLevel
            Case 1
                otherFactor = FactorLow
                Select Case MyMath.Utilities.GetRandomInteger(0, 2)
                    Case 0
                        expressionWithVariable = CStr(otherFactor) & VariableLetter
                        ' Example: FactorLow = 3, Variable = 4 gives "3x" on one side and 12 - 4 =
                        ' 8, so "8 + x", on the other; both sides equal 12 when x is 4. Case 1
                        ' instead gives 16, so "16 - x".
                        newNumber = (otherFactor * Variable) - Variable
                        newNumberAsString = MyMath.Utilities.NumberToCurrentCultureFormat(newNumber)
                        otherExpression = newNumberAsString & " " & My.Resources.SymbolAddition & " " & VariableLetter
                    Case 1
                        expressionWithVariable = CStr(otherFactor) & VariableLetter
                        newNumber = (otherFactor * Variable) + Variable
                        newNumberAsString = MyMath.Utilities.NumberToCurrentCultureFormat(newNumber)
                        otherExpression = newNumberAsString & " " & My.Resources.SymbolSubtraction & " " & VariableLetter
                End Select

            Case 2
                otherFactor = FactorLow
                Select Case MyMath.Utilities.GetRandomInteger(0, 2)
                    Case 0
                        ' The second random draw only swaps the order of the terms on the variable
                        ' side; the computed constant is the same either way.
                        If MyMath.Utilities.GetRandomInteger(0, 2) = 0 Then
                            expressionWithVariable = Number1 & " " & My.Resources.SymbolAddition & " " & CStr(otherFactor) & VariableLetter
                        Else
                            expressionWithVariable = CStr(otherFactor) & VariableLetter & " " & My.Resources.SymbolAddition & " " & Number1
                        End If
                        ' The variable side is otherFactor*x + Number1, so Number1 is added into
                        ' the constant before the bare variable is removed or added back.
                        newNumber = (otherFactor * Variable) + Number1 - Variable
                        newNumberAsString = MyMath.Utilities.NumberToCurrentCultureFormat(newNumber)
                        otherExpression = newNumberAsString & " " & My.Resources.SymbolAddition & " " & VariableLetter
                    Case 1
                        If MyMath.Utilities.GetRandomInteger(0, 2) = 0 Then
                            expressionWithVariable = Number1 & " " & My.Resources.SymbolAddition & " " & CStr(otherFactor) & VariableLetter
                        Else
                            expressionWithVariable = CStr(otherFactor) & VariableLetter & " " & My.Resources.SymbolAddition & " " & Number1
                        End If
                        newNumber = (otherFactor * Variable) + Number1 + Variable
                        newNumberAsString = MyMath.Utilities.NumberToCurrentCultureFormat(newNumber)
                        otherExpression = newNumberAsString & " " & My.Resources.SymbolSubtraction & " " & VariableLetter
                End Select

            Case 3
                otherFactor = FactorLow
                ' Four forms are possible here. Forms 0 and 1 fold both numbers into one constant,
                ' while forms 2 and 3 split the other side into two constants around the bare
                ' variable.
                Select Case MyMath.Utilities.GetRandomInteger(0, 4)
                    Case 0
                        If MyMath.Utilities.GetRandomInteger(0, 2) = 0 Then
                            expressionWithVariable = Number1 & " " & My.Resources.SymbolAddition & " " & CStr(otherFactor) & VariableLetter & " " & My.Resources.SymbolAddition & " " & Number2
                        Else
                            expressionWithVariable = Number2 & " " & My.Resources.SymbolAddition & " " & CStr(otherFactor) & VariableLetter & " " & My.Resources.SymbolAddition & " " & Number1
                        End If
                        newNumber = (otherFactor * Variable) + Number1 + Number2 - Variable
                        newNumberAsString = MyMath.Utilities.NumberToCurrentCultureFormat(newNumber)
                        otherExpression = newNumberAsString & " " & My.Resources.SymbolAddition & " " & VariableLetter
                    Case 1
                        If MyMath.Utilities.GetRandomInteger(0, 2) = 0 Then
                            expressionWithVariable = Number1 & " " & My.Resources.SymbolAddition & " " & CStr(otherFactor) & VariableLetter & " " & My.Resources.SymbolAddition & " " & Number2
                        Else
                            expressionWithVariable = Number2 & " " & My.Resources.SymbolAddition & " " & CStr(otherFactor) & VariableLetter & " " & My.Resources.SymbolAddition & " " & Number1
                        End If
                        newNumber = (otherFactor * Variable) + Number1 + Number2 + Variable
                        newNumberAsString = MyMath.Utilities.NumberToCurrentCultureFormat(newNumber)
                        otherExpression = newNumberAsString & " " & My.Resources.SymbolSubtraction & " " & VariableLetter
                    Case 2
                        If MyMath.Utilities.GetRandomInteger(0, 2) = 0 Then
                            expressionWithVariable = Number1 & " " & My.Resources.SymbolAddition & " " & CStr(otherFactor) & VariableLetter & " " & My.Resources.SymbolAddition & " " & Number2
                        Else
                            expressionWithVariable = Number2 & " " & My.Resources.SymbolAddition & " " & CStr(otherFactor) & VariableLetter & " " & My.Resources.SymbolAddition & " " & Number1
                        End If
                        ' Example: FactorLow = 2, Number1 = 5, Number2 = 7, Variable = 3 gives 11
                        ' and 4, so the other side is "11 + x + 4". That is 18 at x = 3, matching
                        ' 6 + 5 + 7.
                        newNumber = (otherFactor * Variable) + Number1
                        newNumber2 = Number2 - Variable
                        newNumberAsString = MyMath.Utilities.NumberToCurrentCultureFormat(newNumber)
                        newNumber2AsString = MyMath.Utilities.NumberToCurrentCultureFormat((newNumber2))
                        otherExpression = newNumberAsString & " " & My.Resources.SymbolAddition & " " & VariableLetter & " " & My.Resources.SymbolAddition & " " & newNumber2AsString
                    Case 3
                        If MyMath.Utilities.GetRandomInteger(0, 2) = 0 Then
                            expressionWithVariable = Number1 & " " & My.Resources.SymbolAddition & " " & CStr(otherFactor) & VariableLetter & " " & My.Resources.SymbolAddition & " " & Number2
                        Else
                            expressionWithVariable = Number2 & " " & My.Resources.SymbolAddition & " " & CStr(otherFactor) & VariableLetter & " " & My.Resources.SymbolAddition & " " & Number1
                        End If
                        newNumber = (otherFactor * Variable) + Number1
                        ' Adding Variable here balances the subtracted bare variable in this form:
                        ' the sum is otherFactor*Variable + Number1 - x + Number2 + Variable,
                        ' which equals the variable side when x = Variable.
                        newNumber2 = Number2 + Variable
                        newNumberAsString = MyMath.Utilities.NumberToCurrentCultureFormat(newNumber)
                        newNumber2AsString = MyMath.Utilities.NumberToCurrentCultureFormat((newNumber2))
                        otherExpression = newNumberAsString & " " & My.Resources.SymbolSubtraction & " " & VariableLetter & " " & My.Resources.SymbolAddition & " " & newNumber2AsString
                End Select

            Case 4
                ' Level 4 puts a multiple of the variable on both sides. FactorHigh goes with
                ' Number1, and FactorLow goes with the computed constant.
                otherFactor = FactorHigh
                lowFactor = FactorLow
                Select Case MyMath.Utilities.GetRandomInteger(0, 2)
                    Case 0
                        If MyMath.Utilities.GetRandomInteger(0, 2) = 0 Then
                            expressionWithVariable = Number1 & " " & My.Resources.SymbolAddition & " " & CStr(otherFactor) & VariableLetter
                        Else
                            expressionWithVariable = CStr(otherFactor) & VariableLetter & " " & My.Resources.SymbolAddition & " " & Number1
                        End If
                        ' Example: FactorHigh = 5, FactorLow = 2, Number1 = 1, Variable = 3 gives
                        ' 15 + 1 - 6 = 10, so "5x + 1" faces "10 + 2x"; both are 16 at x = 3.
                        newNumber = (otherFactor * Variable) + Number1 - (lowFactor * Variable)
                        newNumberAsString = MyMath.Utilities.NumberToCurrentCultureFormat(newNumber)
                        If MyMath.Utilities.GetRandomInteger(0, 2) = 0 Then
                            otherExpression = newNumberAsString & " " & My.Resources.SymbolAddition & " " & CStr(lowFactor) & VariableLetter
                        Else
                            otherExpression = CStr(lowFactor) & VariableLetter & " " & My.Resources.SymbolAddition & " " & newNumberAsString
                        End If
                    Case 1
                        If MyMath.Utilities.GetRandomInteger(0, 2) = 0 Then
                            expressionWithVariable = Number1 & " " & My.Resources.SymbolAddition & " " & CStr(otherFactor) & VariableLetter
                        Else
                            expressionWithVariable = CStr(otherFactor) & VariableLetter & " " & My.Resources.SymbolAddition & " " & Number1
                        End If
                        ' For the subtraction form, FactorLow*Variable is added to the constant so
                        ' that taking away FactorLow times x leaves the same total at x =
                        ' Variable.
                        newNumber = (otherFactor * Variable) + Number1 + (lowFactor * Variable)
                        newNumberAsString = MyMath.Utilities.NumberToCurrentCultureFormat(newNumber)
                        otherExpression = newNumberAsString & " " & My.Resources.SymbolSubtraction & " " & CStr(lowFactor) & VariableLetter
                End Select

            Case 5

        End Select


        'Set up the equivalent expressions 
        If MyMath.Utilities.GetRandomInteger(0, 2) = 0 Then
            ' A random draw decides which side is written first; the equation and its solution do
            ' not change.
            Expression = expressionWithVariable & " " & My.Resources.SymbolEquivalent & " " & otherExpression
        Else
            Expression = otherExpression & " " & My.Resources.SymbolEquivalent & " " & expressionWithVariable
        End If


        'Set up answer
        Answer = VariableLetter & " " & My.Resources.SymbolEquivalent & " " & MyMath.Utilities.NumberToCurrentCultureFormat(Variable)

    End Sub

    ''' <summary>
    ''' Writes one valueSet element whose attributes are expression then answer, and returns the
    ''' same writer so calls can be chained. When writer is Nothing, nothing is written and Nothing
    ''' is returned.
    ''' </summary>
    Public Function WriteXml(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter

        If writer IsNot Nothing Then
            'Write open tag for ValueSet
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("expression", Expression)
            writer.WriteAttributeString("answer", Answer)
            'Write closing tag for ValueSet
            writer.WriteEndElement()
        End If

        Return writer

    End Function

    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator IsNot Nothing Then
            ' The attributes are read by position rather than by name, so this relies on
            ' expression preceding answer, as WriteXml writes them. The navigator behind
            ' iterator.Current is left positioned on the answer attribute.
            iterator.Current.MoveToFirstAttribute()
            Expression = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            Answer = iterator.Current.Value
        End If

    End Sub

    ''' <summary>
    ''' MemberwiseClone copies every property value. Since they are Decimal, Integer or String, the
    ''' copy shares nothing that either object can change in place.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return MemberwiseClone()
    End Function
End Class
End Namespace
