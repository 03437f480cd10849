Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports System.Globalization

Namespace Numeration
    ''' <summary>
    ''' One counting pattern: start, step, length, direction, hints and the computed values.
    ''' </summary>
    Public Class CountingPatternsValueSet : Implements ICloneable

        ''' <summary>
        ''' Number of terms CalculateSolution produces, and the count SetHints passes to
        ''' GetRandomHints.
        ''' </summary>
        Private _numberOfCounts As Integer

        Public Property NumberOfCounts() As Integer
            Get
                Return _numberOfCounts
            End Get
            Set(ByVal value As Integer)
                _numberOfCounts = value
            End Set
        End Property

        ''' <summary>
        ''' Step between consecutive terms; Direction decides whether it is added or subtracted.
        ''' </summary>
        Private _countBy As Integer

        Public Property CountBy() As Integer
            Get
                Return _countBy
            End Get
            Set(ByVal value As Integer)
                _countBy = value
            End Set
        End Property

        Private _countFrom As Integer

        Public Property CountFrom() As Integer
            Get
                Return _countFrom
            End Get
            Set(ByVal value As Integer)
                _countFrom = value
            End Set
        End Property

        ''' <summary>
        ''' Holds the last computed term only after CalculateSolution; it is neither written nor
        ''' read by the XML methods.
        ''' </summary>
        Private _countTo As Integer

        Public Property CountTo() As Integer
            Get
                Return _countTo
            End Get
            Set(ByVal value As Integer)
                _countTo = value
            End Set
        End Property

        ''' <summary>
        ''' Filled only by CalculateSolution, and not serialized, so after ReadXml it keeps whatever
        ''' it held before until the solution is recalculated.
        ''' </summary>
        Private _values As New TCollection(Of Integer)

        Friend Property Values() As TCollection(Of Integer)
            Get
                Return _values
            End Get
            Set(ByVal value As TCollection(Of Integer))
                _values = value
            End Set
        End Property

        Private _direction As CountingPatternsDirectionEnumeration

        Public Property Direction() As CountingPatternsDirectionEnumeration
            Get
                Return _direction
            End Get
            Set(ByVal value As CountingPatternsDirectionEnumeration)
                _direction = value
            End Set
        End Property

        ''' <summary>
        ''' ReadXml clears this collection and refills it, and Clone replaces it with a copy, so
        ''' callers holding the old reference do not see those changes.
        ''' </summary>
        Private _hints As New ZallaLor.MathResourceStudio7.MySystem.Hints

        Public Property Hints() As ZallaLor.MathResourceStudio7.MySystem.Hints
            Get
                Return _hints
            End Get
            Set(ByVal value As ZallaLor.MathResourceStudio7.MySystem.Hints)
                _hints = value
            End Set
        End Property

        ''' <summary>
        ''' Set by SetPatternInstructions or ReadXml; it starts empty, so WriteXml writes an empty
        ''' instructions attribute if neither has run.
        ''' </summary>
        Private _instructions As String = String.Empty

        Public Property Instructions() As String
            Get
                Return _instructions
            End Get
            Set(ByVal value As String)
                _instructions = value
            End Set
        End Property

        ''' <summary>
        ''' NumberOfCounts and Direction must be set first. CountFrom 5, CountBy 3 and 4 counts give
        ''' 5, 8, 11, 14 ascending and 5, 2, -1, -4 descending. CountTo is the last value. A
        ''' negative CountBy reverses the count and 0 repeats the start. With 0 counts, Values is
        ''' empty and CountTo is 0. Within the grid limits the largest magnitude is 9,999 + 19 × 999
        ''' = 28,980.
        ''' </summary>
        Public Sub CalculateSolution()
            ' A fresh local starting at 0 on each call, so when Direction matches neither case the
            ' loop never runs, Values stays empty and CountTo becomes 0.
            Dim value As Integer

            ' Cleared first so that repeated calls replace earlier terms instead of appending to
            ' them.
            Values.Clear()
            Select Case Direction
                Case CountingPatternsDirectionEnumeration.Ascend
                    For i = 0 To NumberOfCounts - 1
                        If i = 0 Then
                            value = CountFrom
                        Else
                            ' Each term after the first builds on the previous one, so the i = 0
                            ' branch seeds the running value with CountFrom.
                            value += CountBy
                        End If
                        Values.Add(value)
                    Next
                Case CountingPatternsDirectionEnumeration.Descend
                    For i = 0 To NumberOfCounts - 1
                        If i = 0 Then
                            value = CountFrom
                        Else
                            ' Mirrors the ascending branch with subtraction; a CountBy of 3 from 5
                            ' gives 2 at i = 1.
                            value -= CountBy
                        End If
                        Values.Add(value)
                    Next
            End Select
            ' Whatever the loop left last becomes CountTo.
            CountTo = value
        End Sub

        Public Sub SetPatternInstructions()
            ' Reads CountTo, so CalculateSolution must run first; with CountFrom 5, CountBy 3 and
            ' 4 descending counts this gives "Count by 3 from 5 to -4", since the text ignores
            ' Direction.
            _instructions = "Count by " & CountBy & " from " & CountFrom & " to " & CountTo
        End Sub

        Public Sub SetHints(ByVal hints As Enumerations.HintsEnumeration)
            ' This uses Me.NumberOfCounts, so that must be set before the call.
            Me.Hints.GetRandomHints(Me.NumberOfCounts, hints)
        End Sub

        Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
            ' With no writer nothing is written and Nothing is returned; otherwise the same writer
            ' is returned so calls can be chained.
            If writer IsNot Nothing Then
                writer.WriteStartElement("valueSet")

                'Attributes.
                writer.WriteAttributeString("countBy", Me.CountBy.ToString(CultureInfo.InvariantCulture))
                ' CountFrom is stored under the name startAt; CountTo and Values are not stored
                ' because CalculateSolution can rebuild them.
                writer.WriteAttributeString("startAt", Me.CountFrom.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("numberOfCounts", Me.NumberOfCounts.ToString(CultureInfo.InvariantCulture))
                ' The attribute order here must match the order ReadXml steps through, since the
                ' reader moves by position rather than by name.
                writer.WriteAttributeString("instructions", Me.Instructions)

                'Hints.
                writer.WriteStartElement("hints")
                For Each hint As MySystem.Hint In Me.Hints.Items
                    ' Each hint becomes a bare element whose text is "True" or "False"; only
                    ' Active is kept, and the element order is the hint order.
                    writer.WriteElementString("hint", CStr(hint.Active))
                Next
                writer.WriteEndElement()

                writer.WriteEndElement()
            End If

            Return writer
        End Function

        Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
            ' A missing iterator leaves every property as it was.
            If iterator Is Nothing Then
                Return
            End If

            'ValueSet.
            iterator.Current.MoveToFirstAttribute() ' "countBy"
            ' The navigator is taken to be on the valueSet element, so its first attribute is
            ' countBy as written by WriteXml.
            Me.CountBy = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute() ' "startAt"
            Me.CountFrom = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute() ' "numberOfCounts"
            ' Only the count is restored here; the pattern itself is not recalculated.
            Me.NumberOfCounts = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute() ' "instructions"
            Me.Instructions = iterator.Current.Value

            'Back to hints.
            iterator.Current.MoveToParent()
            ' This steps to the first child element, hints, whose children are read as hints in
            ' order.
            iterator.MoveNext()
            ' Loaded hints replace the existing ones rather than being added to them.
            Me.Hints.Items.Clear()
            Dim iterator2 As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
            ' An empty hints element leaves Hints empty after the Clear above.
            If iterator2.Count > 0 Then
                Dim hint As MySystem.Hint

                Do While iterator2.MoveNext
                    hint = New MySystem.Hint()
                    ' CBool parses the text written by WriteXml; text that cannot be converted
                    ' throws InvalidCastException and stops the load partway.
                    hint.Active = CBool(iterator2.Current.Value)
                    Me.Hints.Items.Add(hint)
                Loop
            End If
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            ' MemberwiseClone shares Values and Hints, so fresh copies stop the clone's changes
            ' from reaching the original.
            Dim local As CountingPatternsValueSet = DirectCast(MemberwiseClone(), CountingPatternsValueSet)

            ' The integer fields and the immutable Instructions string are already independent
            ' after MemberwiseClone, so only these two references need replacing.
            local.Values = DirectCast(Values.Clone, TCollection(Of Integer))
            local.Hints = DirectCast(Hints.Clone, MySystem.Hints)

            Return local
        End Function
    End Class
End Namespace
