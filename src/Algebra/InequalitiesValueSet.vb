' Holds the numbers, symbols and layout choices of one linear inequality exercise, and turns them
' into two ordered lists of display elements (one for the question, one for the answer) plus a
' plain-text answer string. CreateQuestionElements and CreateAnswerElements each clear and rebuild
' their list from the current property values, so the properties must be set first, either
' directly or through ReadXml. CreateAnswerElements may also change FinalValue,
' FinalValueFractionIsNegative and AnswerInequalitySymbol as it runs. WriteXml and ReadXml carry
' the scalar properties as attributes of a single valueSet element; the element lists are not
' stored and are rebuilt by calling the two Create methods. Clone gives the copy its own element
' collections.
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports System.Xml
Imports System.Xml.XPath

Namespace Algebra
   Public Class InequalitiesValueSet
      Implements ICloneable
      ''' <summary>
      ''' A value of 1 puts the right-hand value and the reversed symbol before the variable
      ''' expression, and 0 puts the symbol and right-hand value after it. Any other value leaves
      ''' both out of the question.
      ''' </summary>
      Private _variableSide As Integer
      Private _inequalitySymbol As String = String.Empty
      ''' <summary>
      ''' Filled in by CreateAnswerElements when blank. WriteXml does not write it, so a freshly
      ''' read value set starts blank and recomputes it from InequalitySymbol.
      ''' </summary>
      Private _answerInequalitySymbol As String = String.Empty
      ''' <summary>
      ''' Unlike the other symbol fields it has no initializer, so it is Nothing until assigned or
      ''' read. It is used in the question when VariableSide is 1, and in the answer when the
      ''' solving step flips the inequality.
      ''' </summary>
      Private _reversedInequalitySymbol As String
      Private _variableLetter As String = String.Empty
      Private _operationSymbol As String = String.Empty
      Private _variable As String = String.Empty
      ''' <summary>
      ''' Compared against members of both EquationOperation (Addition, Subtraction) and
      ''' NumericOperation (Multiplication, Division).
      ''' </summary>
      Private _operation As Integer
      Private _leftSideValue As Integer
      Private _rightSideValue As Integer
      Private _finalValue As Long
      ''' <summary>
      ''' When Operation is multiplication and this is nonzero, the answer is shown as
      ''' FinalValueNumerator/FinalValueDenominator instead of FinalValue.
      ''' </summary>
      Private _finalValueNumerator As Long
      Private _finalValueDenominator As Long
      ''' <summary>
      ''' Set only by SolutionIsNegative. It decides whether a separate minus element goes in front
      ''' of a fractional answer.
      ''' </summary>
      Private _finalValueFractionIsNegative As Boolean
      ''' <summary>
      ''' Selects one of the LinearInequalityElementOrder layouts in CreateQuestionElements. A value
      ''' that matches none of them adds no variable expression at all.
      ''' </summary>
      Private _elementOrder As Integer
      ''' <summary>
      ''' Space-separated text of the answer, rebuilt by CreateAnswerElements, for example "x &lt;
      ''' 5".
      ''' </summary>
      Private _answerBankSolution As String = String.Empty
      Private _questionElements As New TCollection(Of InequalityElement)
      Private _answerElements As New TCollection(Of InequalityElement)

      Public Property VariableSide() As Integer
         Get
            Return Me._variableSide
         End Get
         Set(ByVal Value As Integer)
            Me._variableSide = Value
         End Set
      End Property
      Public Property InequalitySymbol() As String
         Get
            Return Me._inequalitySymbol
         End Get
         Set(ByVal Value As String)
            Me._inequalitySymbol = Value
         End Set
      End Property
      Public Property AnswerInequalitySymbol() As String
         Get
            Return Me._answerInequalitySymbol
         End Get
         Set(ByVal Value As String)
            Me._answerInequalitySymbol = Value
         End Set
      End Property
      Public Property ReversedInequalitySymbol() As String
         Get
            Return Me._reversedInequalitySymbol
         End Get
         Set(ByVal Value As String)
            Me._reversedInequalitySymbol = Value
         End Set
      End Property
      Public Property VariableLetter() As String
         Get
            Return Me._variableLetter
         End Get
         Set(ByVal Value As String)
            Me._variableLetter = Value
         End Set
      End Property
      Public Property OperationSymbol() As String
         Get
            Return Me._operationSymbol
         End Get
         Set(ByVal Value As String)
            Me._operationSymbol = Value
         End Set
      End Property
      Public Property Variable() As String
         Get
            Return Me._variable
         End Get
         Set(ByVal Value As String)
            Me._variable = Value
         End Set
      End Property
      Public Property Operation() As Integer
         Get
            Return Me._operation
         End Get
         Set(ByVal Value As Integer)
            Me._operation = Value
         End Set
      End Property
      Public Property LeftSideValue() As Integer
         Get
            Return Me._leftSideValue
         End Get
         Set(ByVal Value As Integer)
            Me._leftSideValue = Value
         End Set
      End Property
      Public Property RightSideValue() As Integer
         Get
            Return Me._rightSideValue
         End Get
         Set(ByVal Value As Integer)
            Me._rightSideValue = Value
         End Set
      End Property
      Public Property FinalValue() As Long
         Get
            Return Me._finalValue
         End Get
         Set(ByVal Value As Long)
            Me._finalValue = Value
         End Set
      End Property
      Public Property FinalValueNumerator() As Long
         Get
            Return Me._finalValueNumerator
         End Get
         Set(ByVal Value As Long)
            Me._finalValueNumerator = Value
         End Set
      End Property
      Public Property FinalValueDenominator() As Long
         Get
            Return Me._finalValueDenominator
         End Get

         Set(ByVal Value As Long)
            Me._finalValueDenominator = Value
         End Set
      End Property
      Public Property FinalValueFractionIsNegative() As Boolean
         Get
            Return Me._finalValueFractionIsNegative
         End Get
         Set(ByVal Value As Boolean)
            Me._finalValueFractionIsNegative = Value
         End Set
      End Property
      Public Property ElementOrder() As Integer
         Get
            Return Me._elementOrder
         End Get
         Set(ByVal Value As Integer)
            Me._elementOrder = Value
         End Set
      End Property
      Public Property AnswerBankSolution() As String
         Get
            Return Me._answerBankSolution
         End Get
         Set(ByVal Value As String)
            Me._answerBankSolution = Value
         End Set
      End Property
      Public Property QuestionElements() As TCollection(Of InequalityElement)
         Get
            Return Me._questionElements
         End Get
         Set(ByVal Value As TCollection(Of InequalityElement))
            Me._questionElements = Value
         End Set
      End Property
      Public Property AnswerElements() As TCollection(Of InequalityElement)
         Get
            Return Me._answerElements
         End Get

         Set(ByVal Value As TCollection(Of InequalityElement))
            Me._answerElements = Value
         End Set
      End Property

      ''' <summary>
      ''' Rebuilds QuestionElements from left to right. Example: VariableSide 0, order
      ''' VariableOperationValue, Addition, letter x, LeftSideValue 3, symbol "&lt;" and
      ''' RightSideValue 7 give x, +, 3, &lt;, 7. With VariableSide 1 and a reversed symbol "&gt;",
      ''' the same values give 7, &gt;, x, +, 3.
      ''' </summary>
      Sub CreateQuestionElements()
         Me.QuestionElements.Clear()
         Dim newElement As InequalityElement
         ' Stays empty for multiplication and division, whose layouts have no operator element.
         Dim operationSign As String = String.Empty

         Select Case Me.Operation
            Case EquationOperation.Addition
               operationSign = "+"
            Case EquationOperation.Subtraction
               operationSign = "-"
         End Select

         If Me.VariableSide = 1 Then
            ' The Integer passes through GetNewElement's String parameter and arrives as its
            ' decimal text, so -3 becomes "-3".
            newElement = GetNewElement(Me.RightSideValue, "value")
            Me.QuestionElements.Add(newElement)
            newElement = GetNewElement(Me.ReversedInequalitySymbol, "inequality")
            Me.QuestionElements.Add(newElement)
         End If

         Select Case Me.ElementOrder
            Case LinearInequalityElementOrder.VariableOperationValue
               newElement = GetNewElement(Me.VariableLetter, "variable")
               Me.QuestionElements.Add(newElement)

               newElement = GetNewElement(operationSign, "operation")
               Me.QuestionElements.Add(newElement)

               newElement = GetNewElement(Me.LeftSideValue, "value")
               Me.QuestionElements.Add(newElement)

            Case LinearInequalityElementOrder.ValueOperationVariable
               newElement = GetNewElement(Me.LeftSideValue, "value")
               Me.QuestionElements.Add(newElement)

               newElement = GetNewElement(operationSign, "operation")
               Me.QuestionElements.Add(newElement)

               newElement = GetNewElement(Me.VariableLetter, "variable")
               Me.QuestionElements.Add(newElement)

            ' Multiplication and division layouts put the value and the variable side by side with
            ' no operator. Division tags the value as a denominator and the variable as a
            ' numerator, so the question reads as a fraction.
            Case LinearInequalityElementOrder.ValueVariableValue
               If Me.Operation = NumericOperation.Division Then
                  newElement = GetNewElement(Me.LeftSideValue, "valueDenominator")
               Else
                  newElement = GetNewElement(Me.LeftSideValue, "value")
               End If

               If Me.Operation = NumericOperation.Multiplication Then
                  ' Only a multiplier's value element is flagged; the division and other elements
                  ' keep the default False.
                  newElement.RequiresExactWidth = True
               End If

               Me.QuestionElements.Add(newElement)

               If Me.Operation = NumericOperation.Division Then
                  newElement = GetNewElement(Me.VariableLetter, "variableNumerator")
               Else
                  newElement = GetNewElement(Me.VariableLetter, "variable")
               End If
               Me.QuestionElements.Add(newElement)
            ' The same pieces as ValueVariableValue, with the variable placed first.
            Case LinearInequalityElementOrder.VariableValueOperation
               If Me.Operation = NumericOperation.Division Then
                  newElement = GetNewElement(Me.VariableLetter, "variableNumerator")
               Else
                  newElement = GetNewElement(Me.VariableLetter, "variable")
               End If
               Me.QuestionElements.Add(newElement)

               If Me.Operation = NumericOperation.Division Then
                  newElement = GetNewElement(Me.LeftSideValue, "valueDenominator")
               Else
                  newElement = GetNewElement(Me.LeftSideValue, "value")
               End If

               If Me.Operation = NumericOperation.Multiplication Then
                  newElement.RequiresExactWidth = True
               End If

               Me.QuestionElements.Add(newElement)
         End Select

         If Me.VariableSide = 0 Then
            newElement = GetNewElement(Me.InequalitySymbol, "inequality")
            Me.QuestionElements.Add(newElement)
            newElement = GetNewElement(Me.RightSideValue, "value")
            Me.QuestionElements.Add(newElement)
         End If
      End Sub
      ''' <summary>
      ''' Decides the sign of a multiplication or division answer from the two given values. When
      ''' exactly one of LeftSideValue and RightSideValue is negative, FinalValue is forced negative
      ''' (left alone if it already is) and the fraction flag is set. Example: -4 and 12 set the
      ''' flag. With -4 and -12 the flag is cleared and FinalValue is not touched, so its sign stays
      ''' whatever was assigned before.
      ''' </summary>
      Private Sub SolutionIsNegative()
         Dim isNegativeSolution As Boolean

         If MyMath.Utilities.IsNegative(Me.LeftSideValue) _
            AndAlso MyMath.Utilities.IsNegative(Me.RightSideValue) = False Then
            isNegativeSolution = True
         End If

         If MyMath.Utilities.IsNegative(Me.LeftSideValue) = False _
            AndAlso MyMath.Utilities.IsNegative(Me.RightSideValue) Then
            isNegativeSolution = True
         End If

         If isNegativeSolution Then
            If Not MyMath.Utilities.IsNegative(Me.FinalValue) Then
               Me.FinalValue = MyMath.Utilities.ChangePositiveToNegative(Me.FinalValue)
            End If

            Me.FinalValueFractionIsNegative = True
         Else
            Me.FinalValueFractionIsNegative = False
         End If
      End Sub
      Sub CreateAnswerElements()
         ' Must run before the fraction branch below, which reads FinalValueFractionIsNegative.
         If Me.Operation = NumericOperation.Multiplication _
            OrElse Me.Operation = NumericOperation.Division Then
            SolutionIsNegative()
         End If

         ' Both outputs are reset so that repeated calls do not append to an earlier answer.
         AnswerElements.Clear()
         Me.AnswerBankSolution = String.Empty
         Dim newElement As InequalityElement
         Dim operationText As String = String.Empty

         newElement = GetNewElement(Me.VariableLetter, "variable")
         Me.AnswerElements.Add(newElement)
         Me.AnswerBankSolution &= VariableLetter & " "

         ' Computed only when blank. A symbol set by a caller or by an earlier call is kept, so it
         ' must be cleared before a changed operation or changed values can take effect.
         If Me.AnswerInequalitySymbol.Trim = String.Empty Then
            Me.AnswerInequalitySymbol = Me.InequalitySymbol
            ' Not saved: # - x, a negative factor or a negative divisor reverses it.
            If (Me.Operation = NumericOperation.Subtraction AndAlso Me.ElementOrder = LinearInequalityElementOrder.ValueOperationVariable) _
               OrElse (Me.Operation >= NumericOperation.Multiplication AndAlso MyMath.Utilities.IsNegative(Me.LeftSideValue)) Then
               ' Example: 10 - x with InequalitySymbol "<" and reversed symbol ">" gives the
               ' answer symbol ">". A LeftSideValue of -2 under multiplication or division flips
               ' it the same way. The test treats any Operation value at or above Multiplication's
               ' as a scaling step.
               Me.AnswerInequalitySymbol = Me.ReversedInequalitySymbol
            End If
         End If

         newElement = GetNewElement(Me.AnswerInequalitySymbol, "inequality")
         Me.AnswerElements.Add(newElement)
         Me.AnswerBankSolution &= Me.AnswerInequalitySymbol & " "

         ' Only multiplication can produce a fractional answer here; every other operation emits
         ' FinalValue alone.
         If Me.Operation = NumericOperation.Multiplication Then
            ' A zero numerator means the answer is the whole number in FinalValue. This branch
            ' leaves a trailing space in the text, for example "x < 5 ", which the other branches
            ' do not add.
            If Me.FinalValueNumerator = 0 Then
               newElement = GetNewElement(Me.FinalValue, "value")
               Me.AnswerElements.Add(newElement)
               Me.AnswerBankSolution &= Me.FinalValue & " "
            Else
               ' The sign is its own element, apart from the numerator and denominator. For
               ' example, x < -3/4 gives the elements x, <, -, 3, 4 and the text "x < -3/4".
               If Me.FinalValueFractionIsNegative Then
                  newElement = GetNewElement("-", "negativeSign")
                  Me.AnswerElements.Add(newElement)
                  Me.AnswerBankSolution &= "-"
               End If

               newElement = GetNewElement(Me.FinalValueNumerator, "valueNumerator")
               Me.AnswerElements.Add(newElement)
               Me.AnswerBankSolution &= Me.FinalValueNumerator & "/"

               newElement = GetNewElement(Me.FinalValueDenominator, "valueDenominator")
               Me.AnswerElements.Add(newElement)
               Me.AnswerBankSolution &= Me.FinalValueDenominator
            End If
         Else
            newElement = GetNewElement(Me.FinalValue, "value")
            Me.AnswerElements.Add(newElement)
            Me.AnswerBankSolution &= Me.FinalValue
         End If
      End Sub
      ''' <summary>
      ''' Callers pass Integer and Long values here as well, and these arrive as their decimal text
      ''' through implicit conversion.
      ''' </summary>
      Private Function GetNewElement(ByVal elementValue As String, ByVal elementType As String) As InequalityElement
         Dim newElement As New InequalityElement

         newElement.StringValue = elementValue
         newElement.ElementType = elementType

         Return newElement
      End Function

      ''' <summary>
      ''' Writes every scalar property except AnswerInequalitySymbol and
      ''' FinalValueFractionIsNegative as an attribute, with numbers as decimal text; the element
      ''' lists are not written. Returns the same writer for chaining, and a Nothing writer writes
      ''' nothing and returns Nothing.
      ''' </summary>
      Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
         If Not writer Is Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("variableSide", Me.VariableSide)
            writer.WriteAttributeString("inequalitySymbol", Me.InequalitySymbol)
            writer.WriteAttributeString("reversedInequalitySymbol", Me.ReversedInequalitySymbol)
            writer.WriteAttributeString("variableLetter", Me.VariableLetter)
            writer.WriteAttributeString("operationSymbol", Me.OperationSymbol)
            writer.WriteAttributeString("variable", Me.Variable)
            writer.WriteAttributeString("operation", Me.Operation)
            writer.WriteAttributeString("leftSideValue", Me.LeftSideValue)
            writer.WriteAttributeString("rightSideValue", Me.RightSideValue)
            writer.WriteAttributeString("finalValue", Me.FinalValue)
            writer.WriteAttributeString("finalValueNumerator", Me.FinalValueNumerator)
            writer.WriteAttributeString("finalValueDenominator", Me.FinalValueDenominator)
            writer.WriteAttributeString("elementOrder", Me.ElementOrder)
            ' The attribute name is spelled as shown here, and ApplyPropertyValue accepts both
            ' this spelling and the property's own.
            writer.WriteAttributeString("answserBankSolution", Me.AnswerBankSolution)
            writer.WriteEndElement() 'valueSet
         End If
         Return writer
      End Function

      ''' <summary>
      ''' Expects the iterator's Current node to be the valueSet element. It passes each attribute
      ''' to ApplyPropertyValue, then moves back to the element so the caller's position is
      ''' restored. Any attribute that is absent leaves its property unchanged.
      ''' </summary>
      Public Sub ReadXml(ByVal myIterator As XPathNodeIterator)
         If Not myIterator Is Nothing Then
            ' If the element has no attributes this move does nothing, so the element's own name
            ' is passed on; it matches no case and is ignored.
            myIterator.Current.MoveToFirstAttribute()
            ApplyPropertyValue(myIterator.Current.Name.ToLowerInvariant, myIterator.Current.Value)
            While myIterator.Current.MoveToNextAttribute()
               ApplyPropertyValue(myIterator.Current.Name.ToLowerInvariant, myIterator.Current.Value)
            End While
            myIterator.Current.MoveToParent()
         End If
      End Sub

      ''' <summary>
      ''' Names arrive lowercased and each Case is lowercased as well, so matching ignores case, and
      ''' unknown names are ignored. Numeric properties are converted from text implicitly, so
      ''' non-numeric text throws InvalidCastException.
      ''' </summary>
      Private Sub ApplyPropertyValue(ByVal propertyName As String, ByVal propertyValue As String)
         Select Case propertyName
            Case "variableSide".ToLowerInvariant
               VariableSide = propertyValue
            Case "inequalitySymbol".ToLowerInvariant
               InequalitySymbol = propertyValue
            Case "reversedInequalitySymbol".ToLowerInvariant
               ReversedInequalitySymbol = propertyValue
            Case "variableLetter".ToLowerInvariant
               VariableLetter = propertyValue
            Case "operationSymbol".ToLowerInvariant
               OperationSymbol = propertyValue
            Case "variable".ToLowerInvariant
               Variable = propertyValue
            Case "operation".ToLowerInvariant
               Operation = propertyValue
            Case "leftSideValue".ToLowerInvariant
               LeftSideValue = propertyValue
            Case "rightSideValue".ToLowerInvariant
               RightSideValue = propertyValue
            Case "finalValue".ToLowerInvariant
               ' CInt limits these Long properties to the Integer range, and text beyond that
               ' range throws OverflowException.
               FinalValue = CInt(propertyValue)
            Case "finalValueNumerator".ToLowerInvariant
               FinalValueNumerator = CInt(propertyValue)
            Case "finalValueDenominator".ToLowerInvariant
               FinalValueDenominator = CInt(propertyValue)
            Case "elementOrder".ToLowerInvariant
               ElementOrder = propertyValue
            Case "answerBankSolution".ToLowerInvariant, "answserBankSolution".ToLowerInvariant
               AnswerBankSolution = propertyValue
         End Select
      End Sub
      ''' <summary>
      ''' MemberwiseClone copies the two collection references, so the copy would share them with
      ''' this instance; each is replaced with the result of that collection's own Clone.
      ''' </summary>
      Public Function Clone() As Object Implements System.ICloneable.Clone
         Dim myClone As InequalitiesValueSet = DirectCast(MyBase.MemberwiseClone(), InequalitiesValueSet)

         myClone.AnswerElements = DirectCast(Me.AnswerElements.Clone, TCollection(Of InequalityElement))
         myClone.QuestionElements = DirectCast(Me.QuestionElements.Clone, TCollection(Of InequalityElement))

         Return myClone
      End Function
   End Class
   ''' <summary>
   ''' One display token of a question or answer: its text, a type tag such as "value", "operation"
   ''' or "valueDenominator" assigned by InequalitiesValueSet, and a flag for exact width.
   ''' </summary>
   Public Class InequalityElement
      Implements ICloneable
      Private _stringValue As String = String.Empty
      Private _elementType As String = String.Empty
      Private _requiresExactWidth As Boolean

      Public Property StringValue() As String
         Get
            Return Me._stringValue
         End Get
         Set(ByVal Value As String)
            Me._stringValue = Value
         End Set
      End Property
      Public Property ElementType() As String
         Get
            Return Me._elementType
         End Get
         Set(ByVal Value As String)
            Me._elementType = Value
         End Set
      End Property
      Public Property RequiresExactWidth() As Boolean
         Get
            Return Me._requiresExactWidth
         End Get
         Set(ByVal Value As Boolean)
            Me._requiresExactWidth = Value
         End Set
      End Property
      ''' <summary>
      ''' MemberwiseClone is enough here, since the two strings are immutable and the flag is a
      ''' value.
      ''' </summary>
      Public Function Clone() As Object Implements System.ICloneable.Clone
         Dim myClone As InequalityElement = DirectCast(MyBase.MemberwiseClone(), InequalityElement)
         Return myClone
      End Function
   End Class

End Namespace
