Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports System.Xml.XPath

Namespace MySystem
''' <summary>
''' Holds one Hint per printed problem, in problem order. Active marks the problems that show their
''' answer.
''' </summary>
Public Class Hints : Implements ICloneable

    Private _items As New TCollection(Of Hint)

    Public ReadOnly Property Items() As TCollection(Of Hint)
        Get
            Return _items
        End Get
    End Property

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Rebuilds the list with itemCount inactive hints, then activates a random set of distinct
    ''' problems. Integer division rounds the count down: with 25 items, Ten gives 2 and ThirtyThree
    ''' gives 8. None sets the count to itemCount but skips activation, so every hint stays off.
    ''' </summary>
    Public Sub GetRandomHints(ByVal itemCount As Integer, ByVal hints As Enumerations.HintsEnumeration)

        'Hints are shown to help getting some answer options started. 10% Hints would randomly select 
        '10% of the printed problems and show the correct answer option below those problems. 50% Hints would
        'randomly select 50% of the printed problems and show the correct answer below those problems. Stratified
        ' hints pick certain groups of problems and avoid other groups of problems. I think this is too complex
        ' to do. Better to forget it or do something much simpler.

        'I have tested this code repetitively, and it seems to work correctly. - I think we're done with this.

        Dim noOfHints As Integer

        Select Case hints

            Case Enumerations.HintsEnumeration.None
                noOfHints = itemCount

            Case Enumerations.HintsEnumeration.Ten
                noOfHints = itemCount \ 10

            Case Enumerations.HintsEnumeration.Twenty
                noOfHints = itemCount \ 5

            Case Enumerations.HintsEnumeration.TwentyFive
                noOfHints = itemCount \ 4

            Case Enumerations.HintsEnumeration.ThirtyThree
                noOfHints = itemCount \ 3

            Case Enumerations.HintsEnumeration.Fifty
                noOfHints = itemCount \ 2

            Case Enumerations.HintsEnumeration.Hundred
                noOfHints = itemCount

        End Select

        Me.Items.Clear()

        Dim sortedList As TCollection(Of Integer)

        Dim hintItem As Hint

        For index = 0 To itemCount - 1

            hintItem = New Hint

            Me.Items.Add(hintItem)

        Next

        If hints <> Enumerations.HintsEnumeration.None Then

            'sortedList is a list of ranom sorted integers without repeats from 0 to itemCount - 1

            sortedList = Utilities.GetScrambledIntegers(itemCount)

            'The first noOfHints number of the sorted list give just enough unique integers to assign hints 
            'to a random list of integers which matches the item count.

            For index = 0 To noOfHints - 1
                ' The indices are distinct, so exactly noOfHints items end up active.
                Me.Items(sortedList.Item(index)).Active = True
            Next

        End If

    End Sub

    ''' <summary>
    ''' Activates exactly 2, 3 or 4 hints, either as one run of neighbouring problems or at random
    ''' positions. itemCount must be at least hintCount, or indexing goes past the list. A value not
    ''' listed leaves hintCount at 0, and no hint is activated.
    ''' </summary>
    Public Sub GetRandomCountingHints(ByVal itemCount As Integer, ByVal hints As Enumerations.CountingHintsEnumeration)

        Dim hintCount As Integer

        Select Case hints

            Case Enumerations.CountingHintsEnumeration.Consecutive2
                hintCount = 2

            Case Enumerations.CountingHintsEnumeration.Consecutive3
                hintCount = 3

            Case Enumerations.CountingHintsEnumeration.Consecutive4
                hintCount = 4

            Case Enumerations.CountingHintsEnumeration.Random2
                hintCount = 2

            Case Enumerations.CountingHintsEnumeration.Random3
                hintCount = 3

            Case Enumerations.CountingHintsEnumeration.Random4
                hintCount = 4

        End Select

        Me.Items.Clear()

        Dim hintItem As Hint

        For index = 0 To itemCount - 1

            hintItem = New Hint

            Me.Items.Add(hintItem)

        Next

        If hints = Enumerations.CountingHintsEnumeration.Consecutive2 Or _
        hints = Enumerations.CountingHintsEnumeration.Consecutive3 Or _
        hints = Enumerations.CountingHintsEnumeration.Consecutive4 Then

            'I could have used the standard method for assigning hints too, but consecutive hints are about twice as
            'fast, although there aren't now enough to affect the application speed.

            Dim beginningHint As Integer = _
                MyMath.Utilities.GetRandomInteger(0, itemCount - hintCount)

            ' The run starts at beginningHint, so the start must leave room for hintCount items
            ' before itemCount.
            For index = beginningHint To beginningHint + hintCount - 1
                Me.Items(index).Active = True
            Next

        Else

            Dim sortedList As TCollection(Of Integer)
            sortedList = Utilities.GetScrambledIntegers(itemCount)

            For index = 0 To hintCount - 1
                Me.Items(sortedList.Item(index)).Active = True
            Next

        End If

    End Sub

    Public Function WriteDataToXml( _
        ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter

        Try
            If Not (writer Is Nothing) Then
                writer.WriteStartElement("Hints")

                'Each potential hint is written even though it may not be active, so we
                'can keep track of which items are supposed to have hints assigned to them.
                For Each hintItem In Me.Items
                    ' With no initializer, VB keeps this local's value between loop passes, so it
                    ' counts 0, 1, 2 and so on. Adding "= 0" would write 0 for every hint.
                    Dim index As Integer
                    writer.WriteStartElement("hint")
                    writer.WriteAttributeString("index", index)

                    'This boolean attribute is actually unnecessary - 
                    'Its presence is indicated by its write and its absence by delete.
                    writer.WriteAttributeString("value", hintItem.Active)
                    writer.WriteEndElement()
                    index = index + 1
                Next

                writer.WriteEndElement()
            End If
            Return writer
        Catch exp As InvalidOperationException
            Exceptions.Handle(exp)
            Return writer
        Catch exp As ArgumentException
            Exceptions.Handle(exp)
            Return writer
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Appends to Items without clearing them first, so call it on an empty Hints. The index
    ''' attribute is skipped and document order sets each position. The value must stay the second
    ''' attribute, after index.
    ''' </summary>
    Public Sub ReadDataFromXml( _
       ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If Not (iterator Is Nothing) Then
            If iterator.Count > 0 Then
                Do While iterator.MoveNext()
                    With iterator.Current.SelectChildren(XPathNodeType.Element)
                        .Current.MoveToFirstAttribute()
                        .Current.MoveToNextAttribute()
                        Dim hintItem As New Hint
                        ' Text that is not a Boolean form makes CType throw InvalidCastException.
                        hintItem.Active = CType(.Current.Value, Boolean)
                        Me.Items.Add(hintItem)
                    End With
                Loop
            End If
        End If

    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim newHints As Hints = CType(MemberwiseClone(), Hints)
        ' Gives the copy its own collection, so adding or removing items on one does not change
        ' the other.
        newHints._items = CType(_items.Clone, TCollection(Of Hint))
        Return newHints
    End Function

End Class

Public Class Hint : Implements ICloneable

    Private _active As Boolean
    Public Property Active() As Boolean
        Get
            Return _active
        End Get
        Set(ByVal Value As Boolean)
            _active = Value
        End Set
    End Property

    Public Sub New()

    End Sub

    ''' <summary>
    ''' The only field is a Boolean, so a memberwise copy is complete.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return MemberwiseClone()
    End Function

End Class
End Namespace
