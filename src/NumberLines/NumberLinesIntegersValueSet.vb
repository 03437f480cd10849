' Generates and stores the data for one integer number line: a run of consecutive points, which of
' them are ticks, labelled ticks or answer points, and the text listing the answer values.
' CreatePoints makes a fresh random layout and keeps only the flagged points in SetPoints.
' WriteXml and ReadXml persist the settings plus SetPoints, and CreatePointsAfterOpen later
' rebuilds the full run from the settings and copies the saved flags back by Position. Both
' builders use the same increment table, so the rebuilt run lines up with the saved positions only
' if the settings are unchanged.
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyFunctions
Imports ZallaLor.MathResourceStudio7.MyMath
Imports System.Drawing.Drawing2D
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath

Namespace NumberLines
Public Class NumberLinesIntegersValueSet
    Implements ICloneable

#Region "Declarations"
    Private _numberOfDisplayedPoints As Integer
    Private _numberOfPlacementPoints As Integer
    ''' <summary>
    ''' Long, unlike the counts, so point values derived from it are accumulated as Long.
    ''' </summary>
    Private _startPoint As Long
    Private _displayedPointIncrement As Integer
    Private _displayedPointValues As DisplayedValuesEnumeration
    ''' <summary>
    ''' Every point on the line, one per position, in order.
    ''' </summary>
    Private _points As New TCollection(Of NumberLinePoint)
    ''' <summary>
    ''' Only the flagged points. This subset, not Points, is what gets saved and later reapplied.
    ''' </summary>
    Private _setPoints As New TCollection(Of NumberLinePoint)
    ''' <summary>
    ''' Display text of the answer values, separated by a comma and two spaces.
    ''' </summary>
    Private _placementPoints As String = String.Empty
#End Region

#Region "Properties"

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

    Public Property StartPoint() As Long
        Get
            Return _startPoint
        End Get
        Set(ByVal Value As Long)
            _startPoint = Value
        End Set
    End Property

    Public Property DisplayedPointIncrement() As Integer
        Get
            Return _displayedPointIncrement
        End Get
        Set(ByVal Value As Integer)
            _displayedPointIncrement = Value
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

    Public Property PlacementPoints() As String
        Get
            Return _placementPoints
        End Get
        Set(ByVal value As String)
            _placementPoints = value
        End Set
    End Property
#End Region

#Region "New Points"
    Public Sub CreatePoints()
        Dim pointIncrement As Integer = 1
        Dim displayedIncrement As Integer = DisplayedPointIncrement
        Dim lastPointLimit As Integer
        ' The table maps the chosen increment to three things: the last position index, the value
        ' step between neighbouring points, and the position step between ticks.
        Select Case DisplayedPointIncrement
            ' For 1 to 10, values rise by 1 and ticks fall every increment positions. For example,
            ' increment 5 with 3 displayed points gives 11 points at positions 0 to 10, with ticks
            ' at 0, 5 and 10.
            Case Is = 1
                lastPointLimit = (NumberOfDisplayedPoints - 1)
            Case Is = 2
                lastPointLimit = (NumberOfDisplayedPoints - 1) * 2
            Case Is = 3
                lastPointLimit = (NumberOfDisplayedPoints - 1) * 3
            Case Is = 4
                lastPointLimit = (NumberOfDisplayedPoints - 1) * 4
            Case Is = 5
                lastPointLimit = (NumberOfDisplayedPoints - 1) * 5
            Case Is = 10
                lastPointLimit = (NumberOfDisplayedPoints - 1) * 10
            Case Is = 12
                lastPointLimit = (NumberOfDisplayedPoints - 1) * 12
                pointIncrement = 1
                displayedIncrement = 12
            ' For 20, 50 and 100 there are ten positions between ticks and the value step grows
            ' instead. For example, 20 with 3 displayed points gives positions 0 to 20, values
            ' rising by 2, and ticks at StartPoint, +20 and +40.
            Case Is = 20
                lastPointLimit = (NumberOfDisplayedPoints - 1) * 10
                pointIncrement = 2
                displayedIncrement = 10
            Case Is = 50
                lastPointLimit = (NumberOfDisplayedPoints - 1) * 10
                pointIncrement = 5
                displayedIncrement = 10
            Case Is = 100
                lastPointLimit = (NumberOfDisplayedPoints - 1) * 10
                pointIncrement = 10
                displayedIncrement = 10
        End Select
        Dim tempPoints As New TCollection(Of NumberLinePoint)
        Dim np As NumberLinePoint = Nothing
        Dim pointValue As Long = StartPoint
        Dim pointPosition As Integer
        Dim displayedPointPosition As Integer
        Dim displayedPointPositions As ArrayList
        Dim displayedPointsPositionIndex As Integer
        Dim answerPointsArray As ArrayList
        Dim answerPointsArrayIndex As Integer
        Dim pointCounter As Integer

        ' Point i gets Position i and Value StartPoint + i × pointIncrement.
        For i As Integer = 0 To lastPointLimit
            np = New NumberLinePoint
            np.Value = pointValue
            np.Position = pointPosition
            tempPoints.Add(np)
            'add the next point value to the value
            pointValue = pointValue + pointIncrement
            pointPosition = pointPosition + 1
        Next
        'get all the displayed points indeces
        For ctr As Integer = 0 To tempPoints.Count - 1
            ' Positions 0, displayedIncrement, 2 × displayedIncrement and so on become ticks.
            If ctr = displayedPointPosition Then
                tempPoints(ctr).IsDisplayedPoint = True
                displayedPointPosition = displayedPointPosition + displayedIncrement
            End If
        Next
        'Set the displayed point labels (i.e., the labels for the displayed points--these can be the first and last and betw)
        displayedPointPositions = GetDisplayedValuesArray(DisplayedPointValues, NumberOfDisplayedPoints, displayedIncrement)
        For i As Integer = 0 To displayedPointPositions.Count - 1
            displayedPointsPositionIndex = CType(displayedPointPositions(i), Integer)
            tempPoints(displayedPointsPositionIndex).IsDisplayedPointLabel = True
        Next
        'Set randomly selected placement points
        'get all non displayed point label points into an index array so that we can randomly pick some
        answerPointsArray = New ArrayList
        ' Candidates are all positions without a label, ticks included, so an unlabelled tick can
        ' become an answer point.
        For i As Integer = 0 To tempPoints.Count - 1
            If Not tempPoints(i).IsDisplayedPointLabel Then answerPointsArray.Add(i)
        Next
        ' The index list from Utilities.GetRandomIndexArray is walked in order, each entry
        ' choosing a candidate, and marking stops once NumberOfPlacementPoints have been marked.
        Dim answerIndexArray As ArrayList = Utilities.GetRandomIndexArray(answerPointsArray.Count, answerPointsArray.Count)
        For i As Integer = 0 To answerIndexArray.Count - 1
            answerPointsArrayIndex = CType(answerIndexArray(i), Integer)
            displayedPointsPositionIndex = CType(answerPointsArray(answerPointsArrayIndex), Integer)
            np = tempPoints(displayedPointsPositionIndex)
            np.IsAnswerPoint = True
            pointCounter += 1
            If pointCounter = NumberOfPlacementPoints Then Exit For
        Next
        'add to set points
        SetPoints.Clear()
        For ctr As Integer = 0 To tempPoints.Count - 1
            ' Keeps a point if it is an answer point, a tick or a labelled point. Clones are
            ' stored, so later flag changes on Points do not reach the saved subset.
            If Not (tempPoints(ctr).IsAnswerPoint = False AndAlso tempPoints(ctr).IsDisplayedPoint = False) OrElse tempPoints(ctr).IsDisplayedPointLabel Then SetPoints.Add(CType(tempPoints(ctr).Clone, NumberLinePoint))
        Next
        'get the comma delimited list of integer answer points
        Dim answerPoints As New ArrayList
        Dim pointValueString As String = String.Empty
        Dim placementPointsText As String = String.Empty
        ' Answer values are gathered in position order, then reordered by a second random index
        ' list before joining.
        For i As Integer = 0 To tempPoints.Count - 1
            If tempPoints(i).IsAnswerPoint Then
                ' n0 uses the current culture at creation time, so 1250 becomes 1,250 under an
                ' English culture, and the saved text keeps that form.
                pointValueString = tempPoints(i).Value.ToString("n0", CultureInfo.CurrentCulture)
                answerPoints.Add(pointValueString)
            End If
        Next
        Dim randomOrderIndexes As ArrayList = Utilities.GetRandomIndexArray(answerPoints.Count, answerPoints.Count)
        For i As Integer = 0 To randomOrderIndexes.Count - 1
            placementPointsText = placementPointsText & CType(answerPoints(CType(randomOrderIndexes(i), Integer)), String)
            ' The separator goes only between entries. Three values give "a,  b,  c".
            If i < randomOrderIndexes.Count - 1 Then placementPointsText = placementPointsText & ",  "
        Next
        ' Points and PlacementPoints are replaced only at the end, after every flag is set.
        Points = tempPoints
        PlacementPoints = placementPointsText
    End Sub

    ''' <summary>
    ''' Rebuilds Points after loading, when only the settings and SetPoints came from XML. Nothing
    ''' random is drawn, and PlacementPoints keeps its loaded text.
    ''' </summary>
    Public Sub CreatePointsAfterOpen()
        Dim pointIncrement As Integer = 1
        Dim displayedIncrement As Integer = DisplayedPointIncrement
        Dim lastPointLimit As Integer
        ' This table must match the one in CreatePoints, or saved positions would map to different
        ' values.
        Select Case DisplayedPointIncrement
            Case Is = 1
                lastPointLimit = (NumberOfDisplayedPoints - 1)
            Case Is = 2
                lastPointLimit = (NumberOfDisplayedPoints - 1) * 2
            Case Is = 3
                lastPointLimit = (NumberOfDisplayedPoints - 1) * 3
            Case Is = 4
                lastPointLimit = (NumberOfDisplayedPoints - 1) * 4
            Case Is = 5
                lastPointLimit = (NumberOfDisplayedPoints - 1) * 5
            Case Is = 10
                lastPointLimit = (NumberOfDisplayedPoints - 1) * 10
            Case Is = 12
                lastPointLimit = (NumberOfDisplayedPoints - 1) * 12
                pointIncrement = 1
                displayedIncrement = 12
            Case Is = 20
                lastPointLimit = (NumberOfDisplayedPoints - 1) * 10
                pointIncrement = 2
                displayedIncrement = 10
            Case Is = 50
                lastPointLimit = (NumberOfDisplayedPoints - 1) * 10
                pointIncrement = 5
                displayedIncrement = 10
            Case Is = 100
                lastPointLimit = (NumberOfDisplayedPoints - 1) * 10
                pointIncrement = 10
                displayedIncrement = 10
        End Select
        'create points--this contains the set points and all other points
        Dim tempPoints As New TCollection(Of NumberLinePoint)
        Dim np As NumberLinePoint = Nothing
        Dim pointValue As Long = StartPoint
        Dim pointPosition As Integer
        For i As Integer = 0 To lastPointLimit
            np = New NumberLinePoint
            np.Value = pointValue
            np.Position = pointPosition
            tempPoints.Add(np)
            'add the next point value to the value
            pointValue = pointValue + pointIncrement
            pointPosition = pointPosition + 1
        Next
        'apply the saved flags of the set points
        For ctr As Integer = 0 To SetPoints.Count - 1
            ' Matching is by Position, not index, because SetPoints holds only the flagged subset.
            ' A saved position beyond lastPointLimit finds no match and its flags are dropped.
            For i As Integer = 0 To tempPoints.Count - 1
                If tempPoints(i).Position = SetPoints(ctr).Position Then
                    tempPoints(i).IsAnswerPoint = SetPoints(ctr).IsAnswerPoint
                    tempPoints(i).IsDisplayedPoint = SetPoints(ctr).IsDisplayedPoint
                    tempPoints(i).IsDisplayedPointLabel = SetPoints(ctr).IsDisplayedPointLabel
                    Exit For
                End If
            Next
        Next
        Points = tempPoints
    End Sub

    ''' <summary>
    ''' Chooses which ticks carry a number label and returns their positions in the full run.
    ''' FirstLast labels both ends: for example, 5 displayed points at step 10 give 0 and 40. The
    ''' Random options take the first two, three or four entries of a random index list and scale
    ''' each by pointIncrement. Enumeration values not listed return an empty list.
    ''' </summary>
    Private Function GetDisplayedValuesArray(displayedValues As DisplayedValuesEnumeration, pointCount As Integer, pointIncrement As Integer) As ArrayList
        Dim displayedPositionArray As New ArrayList
        Dim myRandom As New Random
        Dim randomDisplayedIndexes As ArrayList = Utilities.GetRandomIndexArray(pointCount, pointCount)
        Select Case displayedValues
            Case DisplayedValuesEnumeration.FirstLast
                displayedPositionArray.Add(0)
                displayedPositionArray.Add((pointCount - 1) * pointIncrement)
            Case DisplayedValuesEnumeration.Random2
                displayedPositionArray.Add(CType(randomDisplayedIndexes(0), Integer) * pointIncrement)
                displayedPositionArray.Add(CType(randomDisplayedIndexes(1), Integer) * pointIncrement)
            Case DisplayedValuesEnumeration.Random3
                displayedPositionArray.Add(CType(randomDisplayedIndexes(0), Integer) * pointIncrement)
                displayedPositionArray.Add(CType(randomDisplayedIndexes(1), Integer) * pointIncrement)
                ' Third and fourth labels are added only when there are that many displayed
                ' points.
                If pointCount > 2 Then displayedPositionArray.Add(CType(randomDisplayedIndexes(2), Integer) * pointIncrement)
            Case DisplayedValuesEnumeration.Random4
                displayedPositionArray.Add(CType(randomDisplayedIndexes(0), Integer) * pointIncrement)
                displayedPositionArray.Add(CType(randomDisplayedIndexes(1), Integer) * pointIncrement)
                If pointCount > 2 Then displayedPositionArray.Add(CType(randomDisplayedIndexes(2), Integer) * pointIncrement)
                If pointCount > 3 Then displayedPositionArray.Add(CType(randomDisplayedIndexes(3), Integer) * pointIncrement)
        End Select
        Return displayedPositionArray
    End Function

#End Region

#Region "Xml"

    ''' <summary>
    ''' Only the settings, the answer text and the flagged SetPoints are written. Points is rebuilt
    ''' on load by CreatePointsAfterOpen.
    ''' </summary>
    Public Function WriteXml(writer As XmlWriter) As XmlWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("numberOfDisplayedPoints", CStr(NumberOfDisplayedPoints))
            writer.WriteAttributeString("numberOfPlacementPoints", CStr(NumberOfPlacementPoints))
            writer.WriteAttributeString("startPoint", CStr(StartPoint))
            writer.WriteAttributeString("displayedPointIncrement", CStr(DisplayedPointIncrement))
            ' The enumeration is stored as its integer value, matching the integer cast in
            ' ReadXml.
            writer.WriteAttributeString("displayedPointValues", CStr(CType(DisplayedPointValues, Integer)))
            writer.WriteAttributeString("placementPoints", PlacementPoints)
            SetPoints.WriteXml(writer, "SetPoints")
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Sub ReadXml(myIterator As XPathNodeIterator)
        If myIterator IsNot Nothing Then
            ' The first attribute is handled before the loop because MoveToNextAttribute both
            ' moves and reports success. Names are matched ignoring case, so attribute order does
            ' not matter and unknown names are skipped.
            myIterator.Current.MoveToFirstAttribute()
            Select Case myIterator.Current.Name.ToLowerInvariant
                Case Is = "numberOfDisplayedPoints".ToLowerInvariant
                    ' CType from a string throws InvalidCastException when the text is not a
                    ' number.
                    NumberOfDisplayedPoints = CType(myIterator.Current.Value, Integer)
                Case Is = "numberOfPlacementPoints".ToLowerInvariant
                    NumberOfPlacementPoints = CType(myIterator.Current.Value, Integer)
                Case Is = "startPoint".ToLowerInvariant
                    StartPoint = CType(myIterator.Current.Value, Long)
                Case Is = "displayedPointIncrement".ToLowerInvariant
                    DisplayedPointIncrement = CType(myIterator.Current.Value, Integer)
                Case Is = "displayedPointValues".ToLowerInvariant
                    DisplayedPointValues = CType(CType(myIterator.Current.Value, Integer), DisplayedValuesEnumeration)
                Case Is = "placementPoints".ToLowerInvariant
                    PlacementPoints = myIterator.Current.Value
            End Select
            While myIterator.Current.MoveToNextAttribute()
                Select Case myIterator.Current.Name.ToLowerInvariant
                    Case Is = "numberOfDisplayedPoints".ToLowerInvariant
                        NumberOfDisplayedPoints = CType(myIterator.Current.Value, Integer)
                    Case Is = "numberOfPlacementPoints".ToLowerInvariant
                        NumberOfPlacementPoints = CType(myIterator.Current.Value, Integer)
                    Case Is = "startPoint".ToLowerInvariant
                        StartPoint = CType(myIterator.Current.Value, Long)
                    Case Is = "displayedPointIncrement".ToLowerInvariant
                        DisplayedPointIncrement = CType(myIterator.Current.Value, Integer)
                    Case Is = "displayedPointValues".ToLowerInvariant
                        DisplayedPointValues = CType(CType(myIterator.Current.Value, Integer), DisplayedValuesEnumeration)
                    Case Is = "placementPoints".ToLowerInvariant
                        PlacementPoints = myIterator.Current.Value
                End Select
            End While
            ' Returns from the last attribute to the valueSet element before SetPoints.ReadXml
            ' reads from the same iterator.
            myIterator.Current.MoveToParent()
            SetPoints.ReadXml(myIterator, "SetPoints", "NumberLines.NumberLinePoint")
        End If
    End Sub

#End Region

#Region "Cloneable"

    ''' <summary>
    ''' Shallow copy: the copy shares the Points collection, but gets its own SetPoints collection
    ''' of cloned points. Assigning Points replaces the collection in one object only, and
    ''' SetPoints.Clear and Add in CreatePoints act on the copy's own collection.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim copy As NumberLinesIntegersValueSet = CType(MemberwiseClone(), NumberLinesIntegersValueSet)
        copy.SetPoints = New TCollection(Of NumberLinePoint)
        For i As Integer = 0 To SetPoints.Count - 1
            copy.SetPoints.Add(CType(SetPoints(i).Clone, NumberLinePoint))
        Next
        Return copy
    End Function

#End Region

End Class
End Namespace
