' Builds and saves the tick marks for a fraction number line. CreatePoints lays ticks from
' StartPoint in steps of 1/Denominator across NumberOfDisplayedPoints - 1 whole units. It flags
' every whole-number tick, labels some of them, and picks answer ticks at random. It also fills
' SetPoints with copies of the flagged ticks and writes the answer tick indexes, shuffled and
' joined with "|", into PlacementPointIndexes. WriteXml saves the settings and SetPoints only.
' After ReadXml restores them, CreatePointsAfterOpen must be called to rebuild Points and put the
' saved flags back onto it by Position.
Option Explicit On
Option Strict On

Imports System.Xml
Imports ZallaLor.MathResourceStudio7.MyCollections

Namespace NumberLines

    ''' ----------------------------------------------------------------------------
    ''' Class	: NumberLinesFractionsValueSet
    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Represents the values used in a number lines fractions problem set
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Class NumberLinesFractionsValueSet
        Implements ICloneable
        ''' <summary>
        ''' Ticks per whole unit. The step between ticks is 1/Denominator, and it is also the index
        ''' distance between two whole-number ticks.
        ''' </summary>
        Private _denominator As Integer
        ''' <summary>
        ''' Number of whole-number ticks, so the line spans this value minus one whole units.
        ''' </summary>
        Private _numberOfDisplayedPoints As Integer
        ''' <summary>
        ''' How many ticks CreatePoints tries to mark as answers.
        ''' </summary>
        Private _numberOfPlacementPoints As Integer
        ''' <summary>
        ''' Value of the first tick, at index 0. Every other tick value is reached by adding the
        ''' increment to it.
        ''' </summary>
        Private _startPoint As Integer
        ''' <summary>
        ''' Chooses which whole-number ticks get a label, through GetDisplayedValuesArray.
        ''' </summary>
        Private _displayedPointValues As DisplayedValuesEnumeration
        ''' <summary>
        ''' Every tick of the line. CreatePoints and CreatePointsAfterOpen each replace it whole; it
        ''' is not written to XML.
        ''' </summary>
        Private _points As New TCollection(Of NumberLinePoint)()
        ''' <summary>
        ''' Only the ticks that carry a flag. This is the list that is saved and read back, and it
        ''' is used to restore the flags after reading.
        ''' </summary>
        Private _setPoints As New TCollection(Of NumberLinePoint)()
        ''' <summary>
        ''' Indexes of the answer ticks in Points, in shuffled order and separated by "|". It stays
        ''' empty until CreatePoints runs or a saved value is read.
        ''' </summary>
        Private _placementPointIndexes As String = String.Empty

#Region " Public Properties "

        Public Property Denominator() As Integer
            Get
                Return _denominator
            End Get
            Set(ByVal Value As Integer)
                _denominator = Value
            End Set
        End Property

        Public Property NumberOfDisplayedPoints() As Integer
            Get
                Return _numberOfDisplayedPoints
            End Get
            Set(ByVal Value As Integer)
                _numberOfDisplayedPoints = Value
            End Set
        End Property

        Public Property NumberOfPlacementPoints() As Integer
            Get
                Return _numberOfPlacementPoints
            End Get
            Set(ByVal Value As Integer)
                _numberOfPlacementPoints = Value
            End Set
        End Property

        Public Property StartPoint() As Integer
            Get
                Return _startPoint
            End Get
            Set(ByVal Value As Integer)
                _startPoint = Value
            End Set
        End Property

        Public Property DisplayedPointValues() As DisplayedValuesEnumeration
            Get
                Return _displayedPointValues
            End Get
            Set(ByVal Value As DisplayedValuesEnumeration)
                _displayedPointValues = Value
            End Set
        End Property

        ''' <summary>
        ''' The setter swaps the whole collection reference, so callers that hold the old collection
        ''' keep the old ticks.
        ''' </summary>
        Public Property Points() As TCollection(Of NumberLinePoint)
            Get
                Return _points
            End Get
            Set(ByVal Value As TCollection(Of NumberLinePoint))
                _points = Value
            End Set
        End Property

        Public Property SetPoints() As TCollection(Of NumberLinePoint)
            Get
                Return _setPoints
            End Get
            Set(ByVal Value As TCollection(Of NumberLinePoint))
                _setPoints = Value
            End Set
        End Property

        Public Property PlacementPointIndexes() As String
            Get
                Return _placementPointIndexes
            End Get
            Set(ByVal Value As String)
                _placementPointIndexes = Value
            End Set
        End Property

#End Region

#Region " Public Methods "

        ''' --------------------------------------------------------------------------------
        ''' <summary>
        '''   Create the points
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' --------------------------------------------------------------------------------
        Public Sub CreatePoints()
            Dim increment As Decimal
            ' determine the increment between points
            If Me.Denominator = 3 Then
                ' For a Denominator of 3, 1/3 rounds to 0.333333333. Three steps sum to
                ' 0.999999999, which the later rounding to 3 places turns into 1.000.
                increment = Decimal.Round(CDec(1 / Me.Denominator), 9)
            Else
                ' 1 / Denominator is Double division, so a zero denominator gives infinity and
                ' CDec throws an OverflowException. Other denominators also keep 9 places, so
                ' the running sum stays close enough that rounding to 3 places gives the true value.
                increment = Decimal.Round(CDec(1 / Me.Denominator), 9)
            End If

            ' Decimal copy of the denominator. It is used as the index stride between whole-number
            ' ticks and passed as the label stride to GetDisplayedValuesArray.
            Dim dDenominator As Decimal = New Decimal(Me.Denominator)

            ' determine lesser and greater limits for the outer loop                        
            Dim minimumCounterLimit As Integer = 0
            ' The loop is inclusive, so it yields (NumberOfDisplayedPoints - 1) * Denominator + 1
            ' ticks. For example, 3 displayed points with a denominator of 4 gives a limit of 8
            ' and 9 ticks: start, start+0.25, and so on up to start+2.
            Dim maximumCounterLimit As Integer = (Me.NumberOfDisplayedPoints - 1) * Me.Denominator

            Dim pointCollection As New TCollection(Of NumberLinePoint)
            Dim numberLinePoint As NumberLinePoint
            Dim counter As Integer
            ' The running total is never rounded. Only the stored copy is rounded, so the error
            ' per tick stays within what the 9-place increment adds up to.
            Dim dCounter As New Decimal(Me.StartPoint)
            Dim position As Integer

            ' loop through the array that holds the points for the requested increment range
            For counter = minimumCounterLimit To maximumCounterLimit
                numberLinePoint = New NumberLinePoint
                With numberLinePoint
                    numberLinePoint.Value = dCounter
                    ' Stored values keep 3 places, so the second tick for a denominator of 3 holds
                    ' 0.333.
                    numberLinePoint.Value = Decimal.Round(numberLinePoint.Value, 3)
                    ' Position always equals the tick's index in the collection.
                    ' CreatePointsAfterOpen matches saved ticks on this value.
                    numberLinePoint.Position = position
                End With
                pointCollection.Add(numberLinePoint)
                position += 1
                dCounter = Decimal.Add(dCounter, increment)
            Next

            ' Determine the points that are displayed with thier values
            Dim displayedValueIndex As Integer
            Dim displayedValueIterator As Decimal
            ' The iterator starts at 0 and grows by the denominator, so only indexes 0, D, 2D and
            ' so on are flagged. With D = 4 and 9 ticks, that is 0, 4 and 8.
            For counter = 0 To pointCollection.Count - 1
                If counter = displayedValueIterator Then
                    pointCollection(counter).IsDisplayedPoint = True
                    ' This rounds whole-number ticks to 0 places, which clears any drift from the
                    ' rounded increment (1.000 becomes 1).
                    pointCollection(counter).Value = Decimal.Round(pointCollection(counter).Value, 0)
                    displayedValueIterator = Decimal.Add(displayedValueIterator, dDenominator)
                End If
            Next

            ' determine the points that are displaying the value
            Dim displayedPointValueLabels As ArrayList = Me.GetDisplayedValuesArray(Me.DisplayedPointValues, Me.NumberOfDisplayedPoints, dDenominator)
            For counter = 0 To displayedPointValueLabels.Count - 1
                ' Entries arrive boxed as Integer or Decimal, and CInt turns either into an index.
                displayedValueIndex = CInt(displayedPointValueLabels(counter))
                pointCollection(displayedValueIndex).IsDisplayedPointLabel = True
            Next

            ' get a random array of indexes that are not label dipslay points
            Dim placementPointCandidateIndexes As New ArrayList
            ' Only labelled ticks are left out here, so an unlabelled whole-number tick can still
            ' become an answer.
            For counter = 0 To pointCollection.Count - 1
                If Not pointCollection(counter).IsDisplayedPointLabel Then
                    placementPointCandidateIndexes.Add(counter)
                End If
            Next

            ' set the requested number of placementPoints -
            ' randomize the answers
            placementPointCandidateIndexes = ZallaLor.MathResourceStudio7.MyMath.Utilities.RandomizeIntegerArray(placementPointCandidateIndexes, Me.NumberOfPlacementPoints)
            Dim placementPointCounter As Integer
            Dim placementPointIterator As Integer
            Dim placementPointIndex As Integer
            ' Entries are marked in the order RandomizeIntegerArray returns them, and the loop
            ' stops once NumberOfPlacementPoints have been marked. The counter is incremented
            ' before the test, so a value of zero never matches and every returned entry is
            ' marked.
            For placementPointIterator = 0 To placementPointCandidateIndexes.Count - 1
                placementPointIndex = CInt(placementPointCandidateIndexes(placementPointIterator))
                numberLinePoint = pointCollection(placementPointIndex)
                numberLinePoint.IsAnswerPoint = True
                placementPointCounter += 1
                If placementPointCounter = Me.NumberOfPlacementPoints Then
                    Exit For
                End If
            Next

            ' blank out the current set of non answer, or displayed points
            ' and make sure that no blank points are displayed
            Me.SetPoints.Clear()
            For counter = 0 To pointCollection.Count - 1
                If pointCollection(counter).IsAnswerPoint OrElse pointCollection(counter).IsDisplayedPoint OrElse pointCollection(counter).IsDisplayedPointLabel Then
                    Me.SetPoints.Add(CType(pointCollection(counter).Clone(), NumberLinePoint))
                End If
            Next

            ' determine the placement point indexes
            Dim answerIndexes As New ArrayList
            Dim answerPointsXml As String = String.Empty
            ' Answer indexes are collected in ascending tick order and shuffled below.
            For counter = 0 To pointCollection.Count - 1
                If pointCollection(counter).IsAnswerPoint Then
                    answerIndexes.Add(counter)
                End If
            Next

            Dim noShuffleAnswerIndexes As String = String.Empty
            ' The random array gives positions into answerIndexes. For example, answers at ticks
            ' 2, 5 and 7 with a random order of 1, 2, 0 produce "5|7|2".
            Dim randomAnswerIndexesArray As ArrayList = MyMath.Utilities.GetRandomIndexArray(answerIndexes.Count, answerIndexes.Count)

            For counter = 0 To randomAnswerIndexesArray.Count - 1
                answerPointsXml &= CStr(answerIndexes(CInt(randomAnswerIndexesArray(counter))))
                ' The separator goes only between entries, so a single answer gives "5" and no
                ' answers leave the string empty.
                If (counter < (randomAnswerIndexesArray.Count - 1)) Then
                    answerPointsXml &= "|"
                End If
            Next

            ' assign the values to the parent object
            Me.Points = pointCollection
            Me.PlacementPointIndexes = answerPointsXml
        End Sub

        ''' --------------------------------------------------------------------------------
        ''' <summary>
        '''   Create the points after they have been read from xml
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' --------------------------------------------------------------------------------
        Public Sub CreatePointsAfterOpen()
            ' Uses the same increment and tick-count formula as CreatePoints, so the rebuilt
            ' values match. Denominator, NumberOfDisplayedPoints and StartPoint must already have
            ' been set by ReadXml.
            Dim increment As Decimal
            ' determine the increment between points
            If Me.Denominator = 3 Then
                increment = Decimal.Round(CDec(1 / Me.Denominator), 9)
            Else
                increment = Decimal.Round(CDec(1 / Me.Denominator), 9)
            End If

            Dim dDenominator As Decimal = New Decimal(Me.Denominator)

            ' determine lesser and greater limits for the outer loop                        
            Dim minimumCounterLimit As Integer = 0
            Dim maximumCounterLimit As Integer = (Me.NumberOfDisplayedPoints - 1) * Me.Denominator

            Dim pointCollection As New TCollection(Of NumberLinePoint)
            Dim numberLinePoint As NumberLinePoint
            Dim counter As Integer
            Dim dCounter As New Decimal(Me.StartPoint)
            Dim position As Integer

            ' loop through the array that holds the points for the requested increment range
            For counter = minimumCounterLimit To maximumCounterLimit
                numberLinePoint = New NumberLinePoint
                With numberLinePoint
                    numberLinePoint.Value = dCounter
                    numberLinePoint.Value = Decimal.Round(numberLinePoint.Value, 3)
                    numberLinePoint.Position = position
                End With
                pointCollection.Add(numberLinePoint)
                position += 1
                dCounter = Decimal.Add(dCounter, increment)
            Next

            ' Only the three flags are copied from the saved points. Value comes from the rebuilt
            ' line, and whole-number ticks are rounded to 0 places. Saved points whose
            ' Position has no matching tick are ignored. PlacementPointIndexes is kept as read and
            ' is not regenerated.
            Dim pointIndex As Integer
            ' Each saved tick is found by a linear scan on Position, and the scan stops at the
            ' first match. Rebuilt ticks that have no saved match keep all flags False.
            For counter = 0 To Me.SetPoints.Count - 1
                For pointIndex = 0 To pointCollection.Count - 1
                    If pointCollection(pointIndex).Position = Me.SetPoints(counter).Position Then
                        pointCollection(pointIndex).IsAnswerPoint = Me.SetPoints(counter).IsAnswerPoint
                        pointCollection(pointIndex).IsDisplayedPoint = Me.SetPoints(counter).IsDisplayedPoint
                        pointCollection(pointIndex).IsDisplayedPointLabel = Me.SetPoints(counter).IsDisplayedPointLabel
                        If pointCollection(pointIndex).IsDisplayedPoint Then
                            pointCollection(pointIndex).Value = Decimal.Round(pointCollection(pointIndex).Value, 0)
                        End If
                        Exit For
                    End If
                Next
            Next

            ' assign the values to the parent object
            Me.Points = pointCollection
        End Sub

        ''' <summary>
        ''' Returns the tick indexes to label, each a whole-unit number multiplied by
        ''' displayedPointIncrement. FirstLast gives the first and last whole-number ticks. The
        ''' Random cases take the leading entries of the random index array, and the third and
        ''' fourth entries are added only when enough whole-number ticks exist. Any other enum value
        ''' returns an empty list, so no tick is labelled.
        ''' </summary>
        Private Function GetDisplayedValuesArray(ByVal displayedValues As DisplayedValuesEnumeration,
                                                  ByVal numberOfDisplayedPoints As Integer,
                                                  ByVal displayedPointIncrement As Decimal) _
                                                  As ArrayList
            Dim displayedPointValues As New ArrayList
            Dim random As New Random()
            ' The result is treated as a list of whole-unit numbers below numberOfDisplayedPoints,
            ' each of which is scaled by the stride.
            Dim randomIndexes As ArrayList = MyMath.Utilities.GetRandomIndexArray(numberOfDisplayedPoints, numberOfDisplayedPoints)

            Select Case displayedValues
                Case DisplayedValuesEnumeration.FirstLast
                    ' This entry is a boxed Integer while the others are boxed Decimals; the
                    ' caller's CInt handles both.
                    displayedPointValues.Add(0)
                    ' The last whole-number tick sits at index (numberOfDisplayedPoints - 1) times
                    ' the stride, which is also the final tick of the line.
                    displayedPointValues.Add(Decimal.Multiply(New Decimal(numberOfDisplayedPoints - 1), displayedPointIncrement))

                Case DisplayedValuesEnumeration.Random2
                    displayedPointValues.Add(Decimal.Multiply(New Decimal(CInt(randomIndexes(0))), displayedPointIncrement))
                    displayedPointValues.Add(Decimal.Multiply(New Decimal(CInt(randomIndexes(1))), displayedPointIncrement))

                Case DisplayedValuesEnumeration.Random3
                    displayedPointValues.Add(Decimal.Multiply(New Decimal(CInt(randomIndexes(0))), displayedPointIncrement))
                    displayedPointValues.Add(Decimal.Multiply(New Decimal(CInt(randomIndexes(1))), displayedPointIncrement))
                    If numberOfDisplayedPoints > 2 Then
                        displayedPointValues.Add(Decimal.Multiply(New Decimal(CInt(randomIndexes(2))), displayedPointIncrement))
                    End If

                Case DisplayedValuesEnumeration.Random4
                    displayedPointValues.Add(Decimal.Multiply(New Decimal(CInt(randomIndexes(0))), displayedPointIncrement))
                    displayedPointValues.Add(Decimal.Multiply(New Decimal(CInt(randomIndexes(1))), displayedPointIncrement))
                    If numberOfDisplayedPoints > 2 Then
                        displayedPointValues.Add(Decimal.Multiply(New Decimal(CInt(randomIndexes(2))), displayedPointIncrement))
                    End If
                    If numberOfDisplayedPoints > 3 Then
                        displayedPointValues.Add(Decimal.Multiply(New Decimal(CInt(randomIndexes(3))), displayedPointIncrement))
                    End If
            End Select

            Return displayedPointValues
        End Function

#End Region

#Region " IWriteRead "

        ''' <summary>
        ''' Writes one valueSet element holding six attributes and then the SetPoints content. The
        ''' attributes come first because XmlWriter accepts no attributes after child content.
        ''' Points is not written, since CreatePointsAfterOpen rebuilds it. With a Nothing writer,
        ''' nothing is written and Nothing is returned.
        ''' </summary>
        Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
            If writer IsNot Nothing Then
                writer.WriteStartElement("valueSet")
                writer.WriteAttributeString("numberOfDisplayedPoints", CStr(Me.NumberOfDisplayedPoints))
                writer.WriteAttributeString("numberOfPlacementPoints", CStr(Me.NumberOfPlacementPoints))
                writer.WriteAttributeString("startPoint", CStr(Me.StartPoint))
                ' The enum is written through CStr, and ReadXml turns it back with CInt and then
                ' CType.
                writer.WriteAttributeString("displayedPointValues", CStr(Me.DisplayedPointValues))
                writer.WriteAttributeString("denominator", CStr(Me.Denominator))
                writer.WriteAttributeString("placementPointIndexes", Me.PlacementPointIndexes)
                Me.SetPoints.WriteXml(writer, "SetPoints")
                writer.WriteEndElement()
            End If
            Return writer
        End Function

        ''' <summary>
        ''' Expects the iterator's current node to be the valueSet element. Attribute names are
        ''' compared after lowering both sides, so case does not matter. Unknown attributes are
        ''' ignored, missing ones leave the current values in place, and non-numeric text in a
        ''' number attribute makes CInt throw.
        ''' </summary>
        Public Sub ReadXml(ByVal myIterator As XPath.XPathNodeIterator)
            If myIterator IsNot Nothing Then

                ' The first attribute is checked on its own because MoveToFirstAttribute already
                ' stands on it. The loop below then handles each following attribute.
                myIterator.Current.MoveToFirstAttribute()
                ' Once an attribute has matched one name, the later tests are skipped.
                Dim isDone As Boolean = False
                With myIterator.Current
                    Dim myName As String = myIterator.Current.Name.ToLowerInvariant()

                    If myName = "numberOfDisplayedPoints".ToLowerInvariant() Then
                        Me.NumberOfDisplayedPoints = CInt(myIterator.Current.Value)
                        isDone = True
                    End If

                    If Not isDone AndAlso (myName = "numberOfPlacementPoints".ToLowerInvariant()) Then
                        Me.NumberOfPlacementPoints = CInt(myIterator.Current.Value)
                        isDone = True
                    End If

                    If Not isDone AndAlso (myName = "startPoint".ToLowerInvariant()) Then
                        Me.StartPoint = CInt(myIterator.Current.Value)
                        isDone = True
                    End If

                    If Not isDone AndAlso (myName = "displayedPointValues".ToLowerInvariant()) Then
                        Me.DisplayedPointValues = CType(CInt(myIterator.Current.Value), DisplayedValuesEnumeration)
                        isDone = True
                    End If

                    If Not isDone AndAlso (myName = "denominator".ToLowerInvariant()) Then
                        Me.Denominator = CInt(myIterator.Current.Value)
                        isDone = True
                    End If

                    If Not isDone AndAlso (myName = "placementPointIndexes".ToLowerInvariant()) Then
                        Me.PlacementPointIndexes = myIterator.Current.Value
                        isDone = True
                    End If

                End With

                While myIterator.Current.MoveToNextAttribute()
                    Dim myName As String = myIterator.Current.Name.ToLowerInvariant()
                    ' Reset for each attribute, so every attribute can match one name.
                    isDone = False

                    If myName = "numberOfDisplayedPoints".ToLowerInvariant() Then
                        Me.NumberOfDisplayedPoints = CInt(myIterator.Current.Value)
                        isDone = True
                    End If

                    If Not isDone AndAlso (myName = "numberOfPlacementPoints".ToLowerInvariant()) Then
                        Me.NumberOfPlacementPoints = CInt(myIterator.Current.Value)
                        isDone = True
                    End If

                    If Not isDone AndAlso (myName = "startPoint".ToLowerInvariant()) Then
                        Me.StartPoint = CInt(myIterator.Current.Value)
                        isDone = True
                    End If

                    If Not isDone AndAlso (myName = "displayedPointValues".ToLowerInvariant()) Then
                        Me.DisplayedPointValues = CType(CInt(myIterator.Current.Value), DisplayedValuesEnumeration)
                        isDone = True
                    End If

                    If Not isDone AndAlso (myName = "denominator".ToLowerInvariant()) Then
                        Me.Denominator = CInt(myIterator.Current.Value)
                        isDone = True
                    End If

                    If Not isDone AndAlso (myName = "placementPointIndexes".ToLowerInvariant()) Then
                        Me.PlacementPointIndexes = myIterator.Current.Value
                        isDone = True
                    End If
                End While

                ' Moves back from the attributes to the element, so SetPoints.ReadXml starts from
                ' valueSet.
                myIterator.Current.MoveToParent()
                ' Only SetPoints is loaded here; Points keeps its old contents until
                ' CreatePointsAfterOpen is called.
                Me.SetPoints.ReadXml(myIterator, "SetPoints", "NumberLines.NumberLinePoint")
            End If
        End Sub

#End Region

#Region " ICloneable "

        ''' --------------------------------------------------------------------------------
        ''' <summary>
        '''   Load the clone up
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' --------------------------------------------------------------------------------
        Public Function Clone() As Object Implements ICloneable.Clone
            ' MemberwiseClone copies the numbers and shares the immutable string. Both collections
            ' are then swapped for their own clones, so adding or removing ticks in the copy
            ' leaves the original lists unchanged.
            Dim myClone As NumberLinesFractionsValueSet = CType(Me.MemberwiseClone(), NumberLinesFractionsValueSet)
            myClone.Points = CType(Me.Points.Clone(), TCollection(Of NumberLinePoint))
            myClone.SetPoints = CType(Me.SetPoints.Clone(), TCollection(Of NumberLinePoint))
            Return myClone
        End Function

#End Region

    End Class

    ''' <summary>
    ''' One tick on the line. It holds its index, its value and three flags that say whether it is a
    ''' whole-number tick, labelled or an answer.
    ''' </summary>
    Public Class NumberLinePoint
        Implements IWriteRead
        Implements ICloneable
        ''' <summary>
        ''' Index of the tick in the value set's Points, counting from 0. It is the key used to
        ''' match saved ticks after reading.
        ''' </summary>
        Private _position As Integer
        ''' <summary>
        ''' Kept to 3 decimal places, or 0 places for whole-number ticks.
        ''' </summary>
        Private _value As Decimal
        ''' <summary>
        ''' True for every tick whose index is a multiple of the denominator.
        ''' </summary>
        Private _isDisplayedPoint As Boolean
        ''' <summary>
        ''' True for the whole-number ticks chosen to show their value.
        ''' </summary>
        Private _isDisplayedPointLabel As Boolean
        ''' <summary>
        ''' True for the ticks chosen as answers, which are listed in PlacementPointIndexes.
        ''' </summary>
        Private _isAnswerPoint As Boolean

#Region " Public Properties "

        ''' <summary>
        ''' Browsable(True) lets these properties show in a property grid.
        ''' </summary>
        <System.ComponentModel.Browsable(True)>
        Public Property Position() As Integer
            Get
                Return _position
            End Get
            Set(ByVal Value As Integer)
                _position = Value
            End Set
        End Property

        <System.ComponentModel.Browsable(True)>
        Public Property Value() As Decimal
            Get
                Return _value
            End Get
            Set(ByVal Value As Decimal)
                _value = Value
            End Set
        End Property

        <System.ComponentModel.Browsable(True)>
        Public Property IsDisplayedPoint() As Boolean
            Get
                Return _isDisplayedPoint
            End Get
            Set(ByVal Value As Boolean)
                _isDisplayedPoint = Value
            End Set
        End Property

        <System.ComponentModel.Browsable(True)>
        Public Property IsDisplayedPointLabel() As Boolean
            Get
                Return _isDisplayedPointLabel
            End Get
            Set(ByVal Value As Boolean)
                _isDisplayedPointLabel = Value
            End Set
        End Property

        <System.ComponentModel.Browsable(True)>
        Public Property IsAnswerPoint() As Boolean
            Get
                Return _isAnswerPoint
            End Get
            Set(ByVal Value As Boolean)
                _isAnswerPoint = Value
            End Set
        End Property

#End Region

#Region " IWriteRead "

        ''' <summary>
        ''' Reading is handed to XmlUtilities.ReadProperties; a Nothing iterator leaves the tick
        ''' unchanged.
        ''' </summary>
        Public Sub ReadXml(ByVal myIterator As XPath.XPathNodeIterator) Implements IWriteRead.ReadXml
            If myIterator IsNot Nothing Then
                XmlUtilities.ReadProperties(myIterator, Me)
            End If
        End Sub

        Public Function WriteXml(ByVal myWriter As XmlWriter) As XmlWriter Implements IWriteRead.WriteXml
            If myWriter IsNot Nothing Then
                ' Writing is handed to XmlUtilities.WriteProperties with the element name
                ' NumberLinePoint, and the writer it returns is passed back.
                myWriter = XmlUtilities.WriteProperties(myWriter, Me, "NumberLinePoint")
            End If
            Return myWriter
        End Function

#End Region

#Region " ICloneable "

        ''' --------------------------------------------------------------------------------
        ''' <summary>
        '''   Load the clone up
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' --------------------------------------------------------------------------------
        Public Function Clone() As Object Implements ICloneable.Clone
            ' Every field is a value type, so the memberwise copy shares no state with the
            ' original.
            Return Me.MemberwiseClone()
        End Function

#End Region

    End Class

End Namespace 'ZallaLor.MathResourceStudio7.NumberLines
