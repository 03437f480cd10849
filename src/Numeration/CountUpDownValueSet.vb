' Holds one counting sequence's settings (start, step, number of counts and direction) and builds
' the sequence into Values, recording the last value in CountTo. CalculateSolution must run after
' those settings are in place. WriteXml stores only the settings and each hint's Active value,
' never Values or CountTo. ReadXml restores the settings by attribute position, so Values and
' CountTo keep their old contents until CalculateSolution runs again. Clone gives the copy its own
' Values collection and a cloned Hints object.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MySystem
Imports VisualHint.SmartPropertyGrid

Namespace Numeration


    Public Class CountUpDownValueSet
        Implements ICloneable

        Private _numberOfCounts As Integer
        Private _countBy As Integer
        Private _countFrom As Integer
        Private _countTo As Integer
        ''' <summary>
        ''' Filled only by CalculateSolution, which clears it first; the read-only Values property
        ''' returns this same collection rather than a copy.
        ''' </summary>
        Private _values As TCollection(Of Integer) = New TCollection(Of Integer)
        ''' <summary>
        ''' Compared against CountDirectionEnumeration.Up and Down; any other number makes
        ''' CalculateSolution add no values.
        ''' </summary>
        Private _direction As Integer
        Private _hints As Hints = New Hints

        Public Property NumberOfCounts() As Integer
            Get
                Return _numberOfCounts
            End Get
            Set(ByVal value As Integer)
                _numberOfCounts = value
            End Set
        End Property

        Public Property CountBy() As Integer
            Get
                Return _countBy
            End Get
            Set(ByVal value As Integer)
                _countBy = value
            End Set
        End Property

        Public Property CountFrom() As Integer
            Get
                Return _countFrom
            End Get
            Set(ByVal value As Integer)
                _countFrom = value
            End Set
        End Property

        Public Property CountTo() As Integer
            Get
                Return _countTo
            End Get
            Set(ByVal value As Integer)
                _countTo = value
            End Set
        End Property

        Public ReadOnly Property Values() As TCollection(Of Integer)
            Get
                Return _values
            End Get
        End Property

        Public Property Direction() As Integer
            Get
                Return _direction
            End Get
            Set(ByVal value As Integer)
                _direction = value
            End Set
        End Property

        Public Property Hints() As Hints
            Get
                Return _hints
            End Get
            Set(ByVal value As Hints)
                _hints = value
            End Set
        End Property

        ''' <summary>
        ''' Example: with CountFrom 5, CountBy 3 and NumberOfCounts 4, Up gives 5, 8, 11, 14 and
        ''' CountTo 14, while Down gives 5, 2, -1, -4 and CountTo -4. If NumberOfCounts is zero or
        ''' less, or Direction matches neither case, Values stays empty and CountTo becomes 0, the
        ''' untouched starting value of value.
        ''' </summary>
        Public Sub CalculateSolution()
            Values.Clear()
            Dim value As Integer
            Select Case Direction
                Case CountDirectionEnumeration.Up
                    For i As Integer = 0 To NumberOfCounts - 1
                        If i = 0 Then
                            value = CountFrom
                        Else
                            ' value carries over from the previous pass, so each count builds on
                            ' the one before it.
                            value += CountBy
                        End If
                        Values.Add(value)
                    Next
                Case CountDirectionEnumeration.Down
                    For i As Integer = 0 To NumberOfCounts - 1
                        If i = 0 Then
                            value = CountFrom
                        Else
                            value -= CountBy
                        End If
                        Values.Add(value)
                    Next
            End Select

            'The value of the last Count is the CountTo value
            CountTo = value
        End Sub

        ''' <summary>
        ''' NumberOfCounts is passed on, so set it before calling this.
        ''' </summary>
        Public Sub SetHints(ByVal countingHints As CountingHintsEnumeration)
            Me.Hints.GetRandomCountingHints(NumberOfCounts, countingHints)
        End Sub

        ''' <summary>
        ''' The attribute order countBy, startAt, numberOfCounts, direction matters because ReadXml
        ''' reads attributes by position, not by name. A null writer writes nothing and is returned
        ''' unchanged.
        ''' </summary>
        Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
            If writer IsNot Nothing Then
                writer.WriteStartElement("valueSet")
                writer.WriteAttributeString("countBy", CountBy)
                writer.WriteAttributeString("startAt", CountFrom)
                writer.WriteAttributeString("numberOfCounts", NumberOfCounts)
                writer.WriteAttributeString("direction", Direction)

                writer.WriteStartElement("hints")
                For Each currentHint As Hint In Hints.Items
                    writer.WriteElementString("hint", currentHint.Active)
                Next
                writer.WriteEndElement() 'hints

                writer.WriteEndElement() 'valueSet
            End If

            Return writer
        End Function

        Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
            If iterator IsNot Nothing Then
                ' Assumes iterator.Current is the valueSet element. Reordering the attributes in
                ' WriteXml would put values into the wrong properties, and CInt throws on text
                ' that is not a number.
                iterator.Current.MoveToFirstAttribute()
                CountBy = CInt(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                CountFrom = CInt(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                NumberOfCounts = CInt(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                Direction = CInt(iterator.Current.Value)
                ' Returns the navigator to the valueSet element; the iterator's MoveNext then
                ' steps to the next node, which is read as the hints element.
                iterator.Current.MoveToParent()

                'Now iterate through the hints
                iterator.MoveNext()

                ' Hints are replaced entirely; with no child elements the list is left empty.
                Hints.Items.Clear()

                Dim hintIterator As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)

                If hintIterator.Count > 0 Then
                    Dim newHint As Hint
                    While hintIterator.MoveNext
                        newHint = New Hint
                        newHint.Active = hintIterator.Current.Value
                        Hints.Items.Add(newHint)
                    End While
                End If
            End If
        End Sub

        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' Hints and Values are replaced after the shallow copy. The clone and the original each
            ' have their own Values collection.
            Dim valueSet As CountUpDownValueSet = MemberwiseClone()

            ' CalculateSolution clears Values, so a shared collection would let recalculating one
            ' copy wipe the other's values.
            valueSet._values = New TCollection(Of Integer)
            For Each currentValue As Integer In Values
                valueSet._values.Add(currentValue)
            Next

            valueSet.Hints = CType(Hints.Clone, Hints)

            Return valueSet
        End Function
    End Class

End Namespace
