' Builds and stores the data for a decimal number-line exercise: a grid of evenly spaced points
' from a start value, with a tick at every whole number, some ticks labelled, and a random set of
' answer points kept apart by a minimum gap. CreatePoints generates a fresh layout and fills
' Points, SetPoints and the two placement strings. WriteXml saves the settings and SetPoints, and
' ReadXml loads them back. After ReadXml, CreatePointsAfterOpen rebuilds the same grid and copies
' the saved flags onto it by Position, so the settings must be read before it is called.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.MyCollections

Namespace NumberLines

    Public Class NumberLinesDecimalsValueSet
        Implements ICloneable

        Private _numberOfDisplayedPoints As Integer
        Private _numberOfPlacementPoints As Integer
        Private _startPoint As Long
        Private _displayedPointValues As DisplayedValuesEnumeration
        ''' <summary>
        ''' Full grid built by the last CreatePoints or CreatePointsAfterOpen call; WriteXml does
        ''' not save it.
        ''' </summary>
        Private _points As New TCollection(Of NumberLinePoint)
        ''' <summary>
        ''' Only the points that carry an answer, tick or label flag; this is what WriteXml saves
        ''' and CreatePointsAfterOpen reads back.
        ''' </summary>
        Private _setPoints As New TCollection(Of NumberLinePoint)
        ''' <summary>
        ''' Answer values in random order, joined by five spaces, and saved as an attribute.
        ''' </summary>
        Private _placementPoints As String = String.Empty
        ''' <summary>
        ''' Answer values in grid order, each followed by one space; neither WriteXml nor ReadXml
        ''' touches it.
        ''' </summary>
        Private _orderedPlacementPoints As String = String.Empty
        ''' <summary>
        ''' Only 1, 2 and 3 give a tick spacing in CreatePoints; any other value leaves the spacing
        ''' at zero, so the grid collapses to the single start point.
        ''' </summary>
        Private _decimalPlace As Integer

        Property NumberOfDisplayedPoints As Integer
            Get
                Return _numberOfDisplayedPoints
            End Get
            Set(value As Integer)
                _numberOfDisplayedPoints = value
            End Set
        End Property

        Property NumberOfPlacementPoints As Integer
            Get
                Return _numberOfPlacementPoints
            End Get
            Set(value As Integer)
                _numberOfPlacementPoints = value
            End Set
        End Property

        Property StartPoint As Long
            Get
                Return _startPoint
            End Get
            Set(value As Long)
                _startPoint = value
            End Set
        End Property

        Property DisplayedPointValues As DisplayedValuesEnumeration
            Get
                Return _displayedPointValues
            End Get
            Set(value As DisplayedValuesEnumeration)
                _displayedPointValues = value
            End Set
        End Property

        Property Points As TCollection(Of NumberLinePoint)
            Get
                Return _points
            End Get
            Set(value As TCollection(Of NumberLinePoint))
                _points = value
            End Set
        End Property

        Property SetPoints As TCollection(Of NumberLinePoint)
            Get
                Return _setPoints
            End Get
            Set(value As TCollection(Of NumberLinePoint))
                _setPoints = value
            End Set
        End Property

        Property PlacementPoints As String
            Get
                Return _placementPoints
            End Get
            Set(value As String)
                _placementPoints = value
            End Set
        End Property

        Property OrderedPlacementPoints As String
            Get
                Return _orderedPlacementPoints
            End Get
            Set(value As String)
                _orderedPlacementPoints = value
            End Set
        End Property

        Property DecimalPlace As Integer
            Get
                Return _decimalPlace
            End Get
            Set(value As Integer)
                _decimalPlace = value
            End Set
        End Property

        Public Sub CreatePoints()
            ' Step between neighbouring points, e.g. DecimalPlace 2 gives 0.01; Math.Pow returns a
            ' Double, which is converted to Decimal here.
            Dim incrementRate As Decimal = Math.Pow(0.1, Me.DecimalPlace)

            Dim displayedPointIncrement As Integer
            Select Case DecimalPlace
                Case 1
                    displayedPointIncrement = 10
                Case 2
                    displayedPointIncrement = 100
                Case 3
                    displayedPointIncrement = 1000
            End Select

            ' With DecimalPlace 1, three displayed points and StartPoint 2, this is 20, so the
            ' inclusive loop below makes 21 points, 2.0 to 4.0, at positions 0 to 20.
            Dim numberOfPoints As Integer = (NumberOfDisplayedPoints - 1) * displayedPointIncrement
            Dim newPoints As New TCollection(Of NumberLinePoint)
            Dim point As NumberLinePoint = Nothing
            Dim x As New Decimal(StartPoint)
            Dim i As Integer
            Dim count As Decimal

            For i = 0 To numberOfPoints
                point = New NumberLinePoint()
                point.Value = x
                point.Position = i
                newPoints.Add(point)
                x = x + incrementRate
            Next

            ' Marks every displayedPointIncrement-th point as a tick; in the example above,
            ' positions 0, 10 and 20, which hold the values 2, 3 and 4.
            For i = 0 To newPoints.Count - 1
                If i = count Then
                    newPoints(i).IsDisplayedPoint = True
                    count += displayedPointIncrement
                End If
            Next

            ' Labels are chosen among the ticks, because GetDisplayedValuesArray returns grid
            ' positions that are multiples of the tick spacing.
            Dim displayedPoints = GetDisplayedValuesArray(DisplayedPointValues, NumberOfDisplayedPoints, displayedPointIncrement)

            Dim index As Integer

            For i = 0 To displayedPoints.Count - 1
                index = displayedPoints(i)
                newPoints(index).IsDisplayedPointLabel = True
            Next

            'set up array list with available items we can choose from

            Dim allIndices As New ArrayList()

            ' Only unlabelled points can become answers, so a tick without a label can still be
            ' picked.
            For i = 0 To newPoints.Count - 1
                If Not newPoints(i).IsDisplayedPointLabel Then
                    allIndices.Add(i)
                End If
            Next

            ' Each entry is used as an index into allIndices, giving a random visiting order over
            ' the candidates rather than grid positions directly.
            Dim randomNonVisibleIndices = MyMath.Utilities.GetRandomIndexArray(allIndices.Count, allIndices.Count)
            Dim candidateIndex As Integer
            Dim answerCount As Integer
            ' The minimum gap between answers grows with the line length: three displayed points
            ' give 0.15.
            Dim increment As Decimal = New Decimal(NumberOfDisplayedPoints * 0.05)
            Dim tooClose As Boolean
            Dim acceptedAnswers As New TCollection(Of NumberLinePoint)

            For i = 0 To randomNonVisibleIndices.Count - 1
                candidateIndex = randomNonVisibleIndices(i)
                index = allIndices(candidateIndex)
                point = newPoints(index)
                tooClose = False
                'look backwards to see if any points exist

                For k = 0 To acceptedAnswers.Count - 1
                    ' Both comparisons are strict. With a gap of 0.15 and an accepted 2.2, a
                    ' candidate of 2.1 or 2.3 is rejected but 2.4 is accepted, and a value exactly
                    ' one gap away passes.
                    If point.Value > acceptedAnswers(k).Value - increment AndAlso point.Value < acceptedAnswers(k).Value + increment Then
                        tooClose = True
                        Exit For
                    End If
                Next

                If Not tooClose Then
                    point.IsAnswerPoint = True
                    answerCount += 1
                    acceptedAnswers.Add(point.Clone())
                    ' The check comes after the increment, so a target of zero never ends the loop
                    ' early. If too few candidates pass the gap test, fewer answers than
                    ' NumberOfPlacementPoints are marked.
                    If answerCount = NumberOfPlacementPoints Then
                        Exit For
                    End If
                End If
            Next

            'create setPoints array for persistence in use (not in auth)
            SetPoints.Clear()

            ' Clones are stored, so later changes to the grid points do not alter the saved flags.
            For i = 0 To newPoints.Count - 1
                If newPoints(i).IsAnswerPoint OrElse newPoints(i).IsDisplayedPoint OrElse newPoints(i).IsDisplayedPointLabel Then
                    SetPoints.Add(newPoints(i).Clone())
                End If
            Next

            Dim placementPointsColl As New ArrayList()
            Dim newPlacementPoints As String = String.Empty
            Dim placementPoint As String = String.Empty
            Dim newOrderedPlacementPoints As String = String.Empty

            For i = 0 To newPoints.Count - 1
                If newPoints(i).IsAnswerPoint Then
                    ' G29 drops trailing zeros, so 2.50 is written as 2.5, using the current
                    ' culture's decimal separator.
                    placementPoint = newPoints(i).Value.ToString("G29", System.Globalization.CultureInfo.CurrentCulture)
                    newOrderedPlacementPoints = newOrderedPlacementPoints & placementPoint & " "
                    placementPointsColl.Add(placementPoint)

                End If
            Next

            ' Shuffles the answers so that PlacementPoints does not show their order on the line;
            ' the separator goes only between entries, with none at the end.
            Dim newIndex = MyMath.Utilities.GetRandomIndexArray(placementPointsColl.Count, placementPointsColl.Count)

            For i = 0 To newIndex.Count - 1
                newPlacementPoints = newPlacementPoints & placementPointsColl(newIndex(i))
                If i < newIndex.Count - 1 Then
                    newPlacementPoints = newPlacementPoints & "     "
                End If
            Next

            ' Points and both strings are replaced only here, after everything is built; SetPoints
            ' was already refilled above.
            Me.Points = newPoints
            Me.PlacementPoints = newPlacementPoints
            Me.OrderedPlacementPoints = newOrderedPlacementPoints

        End Sub

        ''' <summary>
        ''' Rebuilds the grid with the same arithmetic as CreatePoints, but restores flags from
        ''' SetPoints instead of choosing new ones, and leaves both placement strings unchanged.
        ''' NumberOfDisplayedPoints, DecimalPlace and StartPoint must match the values used when
        ''' SetPoints was made, or the saved positions map to other values.
        ''' </summary>
        Public Sub CreatePointsAfterOpen()
            Dim incrementRate As Decimal = Math.Pow(0.1, Me.DecimalPlace)

            Dim displayedPointIncrement As Integer
            Select Case DecimalPlace
                Case 1
                    displayedPointIncrement = 10
                Case 2
                    displayedPointIncrement = 100
                Case 3
                    displayedPointIncrement = 1000
            End Select

            Dim numberOfPoints As Integer = (NumberOfDisplayedPoints - 1) * displayedPointIncrement
            Dim newPoints As New TCollection(Of NumberLinePoint)
            Dim point As NumberLinePoint = Nothing
            Dim x As New Decimal(StartPoint)
            Dim i As Integer

            For i = 0 To numberOfPoints
                point = New NumberLinePoint()
                point.Value = x
                point.Position = i
                newPoints.Add(point)
                x = x + incrementRate
            Next

            ' Matching is by Position, not by value, and a saved position outside the new grid
            ' finds no match and is skipped. Each saved point scans the grid, so the cost is the
            ' saved count times the grid size.
            For i = 0 To SetPoints.Count - 1
                For j = 0 To newPoints.Count - 1
                    If newPoints(j).Position = SetPoints(i).Position Then
                        newPoints(j).IsAnswerPoint = SetPoints(i).IsAnswerPoint
                        newPoints(j).IsDisplayedPoint = SetPoints(i).IsDisplayedPoint
                        newPoints(j).IsDisplayedPointLabel = SetPoints(i).IsDisplayedPointLabel
                        Exit For
                    End If
                Next
            Next

            Me.Points = newPoints

        End Sub

        ''' <summary>
        ''' Returns grid positions for labelled ticks, each one a displayed-point index times the
        ''' tick spacing. FirstLast gives the two ends, e.g. 0 and 20 for three displayed points at
        ''' a spacing of 10.
        ''' </summary>
        Private Function GetDisplayedValuesArray(ByVal displayedValues As DisplayedValuesEnumeration, ByVal displayedPointCount As Integer,
                                                 ByVal displayedPointIncrement As Decimal) As ArrayList
            Dim displayedPoints As New ArrayList()
            Dim random As New Random()
            ' The random modes take the first two, three or four entries of this index list; the
            ' third and fourth are added only when that many displayed points exist.
            Dim randomIndices = MyMath.Utilities.GetRandomIndexArray(displayedPointCount, displayedPointCount)

            Select Case displayedValues
                Case DisplayedValuesEnumeration.FirstLast
                    displayedPoints.Add(0)
                    displayedPoints.Add((displayedPointCount - 1) * displayedPointIncrement)
                Case DisplayedValuesEnumeration.Random2
                    displayedPoints.Add(CInt(randomIndices(0)) * displayedPointIncrement)
                    displayedPoints.Add(CInt(randomIndices(1)) * displayedPointIncrement)
                Case DisplayedValuesEnumeration.Random3
                    displayedPoints.Add(CInt(randomIndices(0)) * displayedPointIncrement)
                    displayedPoints.Add(CInt(randomIndices(1)) * displayedPointIncrement)
                    If displayedPointCount > 2 Then
                        displayedPoints.Add(CInt(randomIndices(2)) * displayedPointIncrement)
                    End If
                Case DisplayedValuesEnumeration.Random4
                    displayedPoints.Add(CInt(randomIndices(0)) * displayedPointIncrement)
                    displayedPoints.Add(CInt(randomIndices(1)) * displayedPointIncrement)
                    If displayedPointCount > 2 Then
                        displayedPoints.Add(CInt(randomIndices(2)) * displayedPointIncrement)
                    End If
                    If displayedPointCount > 3 Then
                        displayedPoints.Add(CInt(randomIndices(3)) * displayedPointIncrement)
                    End If
            End Select

            Return displayedPoints

        End Function

        ''' <summary>
        ''' ReadXml method for this instance
        ''' </summary>
        Public Sub ReadXml(myIterator As XPathNodeIterator)
            ' Reads the attributes of the current element, matching names without regard to case
            ' and ignoring unknown ones, then loads SetPoints. Values are converted implicitly
            ' from their attribute text. Points is not rebuilt here; CreatePointsAfterOpen does
            ' that afterwards.
            If myIterator IsNot Nothing Then
                myIterator.Current.MoveToFirstAttribute()
                Select Case myIterator.Current.Name.ToLowerInvariant()
                    Case "numberOfDisplayedPoints".ToLowerInvariant()
                        NumberOfDisplayedPoints = myIterator.Current.Value
                    Case "numberOfPlacementPoints".ToLowerInvariant()
                        NumberOfPlacementPoints = myIterator.Current.Value
                    Case "startPoint".ToLowerInvariant()
                        StartPoint = CInt(myIterator.Current.Value)
                    Case "displayedPointValues".ToLowerInvariant()
                        DisplayedPointValues = myIterator.Current.Value
                    Case "placementPoints".ToLowerInvariant()
                        PlacementPoints = myIterator.Current.Value
                    Case "decimalPlace".ToLowerInvariant()
                        DecimalPlace = myIterator.Current.Value
                End Select

                ' The first attribute was handled above and this loop covers the rest, so
                ' attribute order does not matter.
                While (myIterator.Current.MoveToNextAttribute)
                    Select Case myIterator.Current.Name.ToLowerInvariant()
                        Case "numberOfDisplayedPoints".ToLowerInvariant()
                            NumberOfDisplayedPoints = myIterator.Current.Value
                        Case "numberOfPlacementPoints".ToLowerInvariant()
                            NumberOfPlacementPoints = myIterator.Current.Value
                        Case "startPoint".ToLowerInvariant()
                            StartPoint = CInt(myIterator.Current.Value)
                        Case "displayedPointValues".ToLowerInvariant()
                            DisplayedPointValues = myIterator.Current.Value
                        Case "placementPoints".ToLowerInvariant()
                            PlacementPoints = myIterator.Current.Value
                        Case "decimalPlace".ToLowerInvariant()
                            DecimalPlace = myIterator.Current.Value
                    End Select

                End While

                ' Moves from the attributes back to the element, so that the SetPoints reader
                ' starts from the element.
                myIterator.Current.MoveToParent()

                Me.SetPoints.ReadXml(myIterator, "SetPoints", "NumberLines.NumberLinePoint")

            End If
        End Sub

        ''' <summary>
        ''' WriteXml method for this instance
        ''' </summary>
        Public Function WriteXml(writer As System.Xml.XmlWriter) As XmlWriter
            ' Writes one valueSet element with the six settings as attributes and SetPoints nested
            ' inside; Points and OrderedPlacementPoints are not saved. The same writer is returned
            ' for chaining, or Nothing when Nothing is passed in.
            If writer IsNot Nothing Then
                writer.WriteStartElement("valueSet")
                writer.WriteAttributeString("numberOfDisplayedPoints", NumberOfDisplayedPoints)
                writer.WriteAttributeString("numberOfPlacementPoints", NumberOfPlacementPoints)
                writer.WriteAttributeString("startPoint", StartPoint)
                ' The enum is converted implicitly, which writes its numeric value, and ReadXml
                ' converts the text back the same way.
                writer.WriteAttributeString("displayedPointValues", DisplayedPointValues)
                writer.WriteAttributeString("placementPoints", PlacementPoints)
                writer.WriteAttributeString("decimalPlace", Me.DecimalPlace)

                Me.SetPoints.WriteXml(writer, "SetPoints")

                writer.WriteEndElement()
            End If
            Return writer
        End Function

#Region "ICloneable Implementation"

        ''' <summary>
        ''' Because the clone shares Points, a later CreatePoints on either instance assigns a new
        ''' collection to that instance only and leaves the other with the old grid.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            ' MemberwiseClone is shallow, so the clone shares the Points collection with this
            ' instance; SetPoints is given its own copy of each point.
            Dim cloneCopy As NumberLinesDecimalsValueSet = CType(Me.MemberwiseClone(), NumberLinesDecimalsValueSet)
            cloneCopy.SetPoints = New TCollection(Of NumberLinePoint)
            For i As Integer = 0 To Me.SetPoints.Count - 1
                cloneCopy.SetPoints.Add(Me.SetPoints(i).Clone())
            Next
            Return cloneCopy
        End Function

#End Region

    End Class

End Namespace
