''' <summary>
''' Holds one time-elapsed problem and derives its answer and question. It stores a starting time
''' (Current*), an elapsed amount (Next*) and a task that chooses adding or subtracting.
''' CalculateSolution picks the task, calls AddTime or SubtractTime to fill the Result* fields on a
''' 12-hour dial, then builds the question sentence from the elapsed amount. WriteXml and ReadXml
''' persist only the inputs, as attributes of one "valueSet" element, and Clone gives an independent
''' copy.
''' </summary>
Public Class TimePassagesValueSet
    Implements ICloneable

#Region " Fields "

    ''' <summary>
    ''' Chooses whether CalculateSolution adds or subtracts the elapsed time.
    ''' </summary>
    Private _task As TimePassagesTaskEnumeration
    ''' <summary>
    ''' Read by AddTime and SubtractTime. CalculateSolution takes its own parameter for the question
    ''' text, so the two settings can differ.
    ''' </summary>
    Private _showSeconds As Boolean

    Private _currentSeconds As Integer
    Private _currentMinutes As Integer
    Private _currentHours As Integer

    Private _nextSeconds As Integer
    Private _nextMinutes As Integer
    Private _nextHours As Integer

    ''' <summary>
    ''' Filled only by AddTime or SubtractTime. When seconds are off, ResultSeconds keeps whatever
    ''' value it had before.
    ''' </summary>
    Private _resultSeconds As Integer
    Private _resultMinutes As Integer
    Private _resultHours As Integer

    ''' <summary>
    ''' Passed to each clock's ClockFace property.
    ''' </summary>
    Private _clockFace As Integer

    ''' <summary>
    ''' Generated text, overwritten on every CalculateSolution call.
    ''' </summary>
    Private _question As String

#End Region

#Region " Properties "

    Public Property Task() As TimePassagesTaskEnumeration
        Get
            Return _task
        End Get
        Set(ByVal Value As TimePassagesTaskEnumeration)
            _task = Value
        End Set
    End Property

    Public Property ShowSeconds() As Boolean
        Get
            Return _showSeconds
        End Get
        Set(ByVal Value As Boolean)
            _showSeconds = Value
        End Set
    End Property

    Public Property CurrentSeconds() As Integer
        Get
            Return _currentSeconds
        End Get
        Set(ByVal Value As Integer)
            _currentSeconds = Value
        End Set
    End Property

    Public Property CurrentMinutes() As Integer
        Get
            Return _currentMinutes
        End Get
        Set(ByVal Value As Integer)
            _currentMinutes = Value
        End Set
    End Property

    Public Property CurrentHours() As Integer
        Get
            Return _currentHours
        End Get
        Set(ByVal Value As Integer)
            _currentHours = Value
        End Set
    End Property

    Public Property NextSeconds() As Integer
        Get
            Return _nextSeconds
        End Get
        Set(ByVal Value As Integer)
            _nextSeconds = Value
        End Set
    End Property

    Public Property NextMinutes() As Integer
        Get
            Return _nextMinutes
        End Get
        Set(ByVal Value As Integer)
            _nextMinutes = Value
        End Set
    End Property

    Public Property NextHours() As Integer
        Get
            Return _nextHours
        End Get
        Set(ByVal Value As Integer)
            _nextHours = Value
        End Set
    End Property

    Public Property ResultSeconds() As Integer
        Get
            Return _resultSeconds
        End Get
        Set(ByVal Value As Integer)
            _resultSeconds = Value
        End Set
    End Property

    Public Property ResultMinutes() As Integer
        Get
            Return _resultMinutes
        End Get
        Set(ByVal Value As Integer)
            _resultMinutes = Value
        End Set
    End Property

    Public Property ResultHours() As Integer
        Get
            Return _resultHours
        End Get
        Set(ByVal Value As Integer)
            _resultHours = Value
        End Set
    End Property

    Public Property ClockFace() As Integer
        Get
            Return _clockFace
        End Get
        Set(ByVal Value As Integer)
            _clockFace = Value
        End Set
    End Property

    Public Property Question() As String
        Get
            Return _question
        End Get
        Set(ByVal Value As String)
            _question = Value
        End Set
    End Property

#End Region

#Region " Calculate Solution "

    ''' <summary>
    ''' Computes the result time and rewrites Question. For example, the future task with 2 hours 15
    ''' minutes gives "What time will it be in 2 hours 15 minutes?", and the past task with 0 hours
    ''' 15 minutes gives "What time was it 15 minutes ago?".
    ''' </summary>
    Public Sub CalculateSolution(ByVal showSeconds As Boolean)

        Dim strHourSingularOrPlural As String = String.Empty
        Dim strMinuteSingularOrPlural As String = String.Empty
        Dim strSecondSingularOrPlural As String = String.Empty

        Dim strHourPart As String = String.Empty
        Dim strMinutePart As String = String.Empty
        Dim strSecondPart As String = String.Empty

        Dim strBeforeTime As String = String.Empty
        Dim strAfterTime As String = String.Empty

        'set singular vs. plural forms
        If Me.NextHours = 1 Then
            ' Singular is used only for exactly 1, so 0 reads as "0 hours".
            strHourSingularOrPlural = " hour"
        Else
            strHourSingularOrPlural = " hours"
        End If

        If Me.NextMinutes = 1 Then
            strMinuteSingularOrPlural = " minute"
        Else
            strMinuteSingularOrPlural = " minutes"
        End If

        If Me.NextSeconds = 1 Then
            strSecondSingularOrPlural = " second"
        Else
            strSecondSingularOrPlural = " seconds"
        End If

        'adjust depending on task type
        Select Case Me.Task
            ' With any other task value, no result is computed and the question has no leading or
            ' trailing phrase.
            Case TimePassagesTaskEnumeration.TimeFuture
                Me.AddTime()
                strBeforeTime = "What time will it be in "
                strAfterTime = "?"
            Case TimePassagesTaskEnumeration.TimePast
                Me.SubtractTime()
                strBeforeTime = "What time was it "
                strAfterTime = " ago?"
        End Select

        'set the seconds part
        If showSeconds = True Then
            ' Seconds appear in the question only when requested, and then even when they are 0.
            strSecondPart = " " & CStr(Me.NextSeconds) & strSecondSingularOrPlural
        Else
            strSecondPart = String.Empty
        End If

        'set the minutes part
        If showSeconds = True Then
            If Me.NextMinutes = 0 Then
                strMinutePart = String.Empty
            Else
                strMinutePart = " " & CStr(Me.NextMinutes) & strMinuteSingularOrPlural
            End If
        Else
            If Me.NextMinutes = 0 Then
                strMinutePart = String.Empty
            Else
                strMinutePart = " " & CStr(Me.NextMinutes) & strMinuteSingularOrPlural
            End If
        End If

        'set the hours part
        If Not (Me.NextHours = 0) Then
            ' Zero hours are left out of the question. The minutes part then loses its leading
            ' space, so the text still reads with a single space.
            strHourPart = CStr(Me.NextHours) & strHourSingularOrPlural
        Else
            strMinutePart = LTrim(strMinutePart)
        End If

        'set the question
        Me.Question = strBeforeTime & strHourPart & strMinutePart & strSecondPart & strAfterTime

    End Sub

    ''' <summary>
    ''' Adds the elapsed time with carries. For example, 10:50 plus 3 hours 20 minutes gives 70
    ''' minutes, which becomes 10 with a carry. Hours then become 10 + 3 + 1 = 14, which wraps to 2,
    ''' giving 2:10.
    ''' </summary>
    Public Sub AddTime()

        Dim hourToMinuteConversion As Integer = 0
        Dim minuteToSecondConversion As Integer = 0

        'convert extra seconds to minutes
        If Me.ShowSeconds = True Then
            ' Seconds are added and carried into minutes only when ShowSeconds is set.
            Me.ResultSeconds = Me.CurrentSeconds + Me.NextSeconds
            If Me.ResultSeconds > 59 Then
                minuteToSecondConversion = 1
                Me.ResultSeconds = Me.ResultSeconds - 60
            End If
        End If

        'convert extra minutes to hours
        Me.ResultMinutes = Me.CurrentMinutes + Me.NextMinutes + minuteToSecondConversion
        If Me.ResultMinutes > 59 Then
            hourToMinuteConversion = 1
            Me.ResultMinutes = Me.ResultMinutes - 60
        End If

        'just add the hours
        Me.ResultHours = Me.CurrentHours + Me.NextHours + hourToMinuteConversion
        ' One subtraction of 12 keeps results on a 1 to 12 dial, provided current plus elapsed
        ' hours plus the carry stays under 25.
        If Me.ResultHours > 12 Then
            Me.ResultHours = Me.ResultHours - 12
        End If


    End Sub

    ''' <summary>
    ''' Subtracts with borrows. For example, 3:10 minus 5 hours 20 minutes: 10 is below 20, so
    ''' minutes become 60 - 10 = 50 and an hour is borrowed. Hours become 12 - (5 - 3) - 1 = 9,
    ''' giving 9:50.
    ''' </summary>
    Public Sub SubtractTime()

        Dim minuteToSecondConversion As Integer = 0
        Dim hourToMinuteConversion As Integer = 0

        'convert extra minutes to seconds
        If Me.ShowSeconds = True Then
            ' A borrowed second counts against minutes through minuteToSecondConversion.
            If Me.CurrentSeconds >= Me.NextSeconds Then
                Me.ResultSeconds = Me.CurrentSeconds - Me.NextSeconds
            Else
                Me.ResultSeconds = 60 - (Me.NextSeconds - Me.CurrentSeconds)
                minuteToSecondConversion = 1
            End If
        End If

        'convert extra hours to minutes
        If Me.CurrentMinutes >= Me.NextMinutes + minuteToSecondConversion Then
            ' The borrow from seconds is part of the comparison, so 5 minutes minus 5 minutes with
            ' a borrowed second still borrows an hour.
            Me.ResultMinutes = Me.CurrentMinutes - Me.NextMinutes - minuteToSecondConversion
        Else
            Me.ResultMinutes = 60 - (Me.NextMinutes - Me.CurrentMinutes) - minuteToSecondConversion
            hourToMinuteConversion = 1
        End If

        'just subtract the hours
        If Me.CurrentHours >= Me.NextHours + hourToMinuteConversion Then
            Me.ResultHours = Me.CurrentHours - Me.NextHours - hourToMinuteConversion
        Else
            ' Hours wrap around the 12-hour dial instead of going negative.
            Me.ResultHours = 12 - (Me.NextHours - Me.CurrentHours) - hourToMinuteConversion
        End If

        'if you had to subtract all the way to zero, use 12 instead
        'so for 6:00 - 6 hours, your answer would be 12:00 instead of 
        'just using 0:00.
        If Me.ResultHours = 0 Then
            Me.ResultHours = 12
        End If

    End Sub

#End Region

#Region " ReadWriteXML Methods "

    ''' <summary>
    ''' With no writer, nothing is written and Nothing is returned. Numbers use the invariant
    ''' culture so saved files read the same in any locale.
    ''' </summary>
    Public Function WriteXml(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter

        If writer IsNot Nothing Then

            writer.WriteStartElement("valueSet")
            ' Only the inputs are written. Results and the question are left out, since
            ' CalculateSolution derives them.
            writer.WriteAttributeString("currentHours", Me.CurrentHours.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("currentMinutes", Me.CurrentMinutes.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("currentSeconds", Me.CurrentSeconds.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("nextHours", Me.NextHours.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("nextMinutes", Me.NextMinutes.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("nextSeconds", Me.NextSeconds.ToString(Globalization.CultureInfo.InvariantCulture))
            ' CStr on the enum writes its underlying number, which ApplyPropertyValue converts
            ' back into the enum.
            writer.WriteAttributeString("task", CStr(Me.Task))
            writer.WriteAttributeString("clockFace", Me.ClockFace.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("showSeconds", Me.ShowSeconds.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteEndElement()

        End If

        Return writer

    End Function

    ''' <summary>
    ''' Expects the iterator's current node to be the valueSet element. It walks the element's
    ''' attributes and then returns to the element.
    ''' </summary>
    Public Sub ReadXml(ByVal myIterator As System.Xml.XPath.XPathNodeIterator)

        If myIterator IsNot Nothing Then

            'first node is an attribute
            myIterator.Current.MoveToFirstAttribute()
            ' The first attribute is read before the loop because MoveToNextAttribute only
            ' advances from an attribute.
            Me.ApplyPropertyValue(myIterator.Current.Name, myIterator.Current.Value)

            'loop through other values
            Do Until myIterator.Current.MoveToNextAttribute = False
                Me.ApplyPropertyValue(myIterator.Current.Name, myIterator.Current.Value)
            Loop

            'finished reading properties move back to element
            myIterator.Current.MoveToParent()

        End If

    End Sub

    ''' <summary>
    ''' Attribute names are matched without regard to case, and unknown names are ignored. Values
    ''' are strings converted implicitly to the property types, so "True" and "False" become
    ''' Boolean.
    ''' </summary>
    Private Sub ApplyPropertyValue(ByVal propertyName As String, ByVal propertyValue As String)

        Dim strPropertyName As String = propertyName.ToLowerInvariant

        Select Case strPropertyName

            Case "currenthours"
                Me.CurrentHours = propertyValue

            Case "currentminutes"
                Me.CurrentMinutes = propertyValue

            Case "currentseconds"
                Me.CurrentSeconds = propertyValue

            Case "nexthours"
                Me.NextHours = propertyValue

            Case "nextminutes"
                Me.NextMinutes = propertyValue

            Case "nextseconds"
                Me.NextSeconds = propertyValue

            Case "task"
                Me.Task = propertyValue

            Case "clockface"
                Me.ClockFace = propertyValue

            Case "showseconds"
                Me.ShowSeconds = propertyValue

        End Select

    End Sub

#End Region

#Region " Clone "

    ''' <summary>
    ''' A shallow copy is enough here, because every field is a value type or an immutable String.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone

        Dim copy As TimePassagesValueSet = DirectCast(Me.MemberwiseClone, TimePassagesValueSet)

        Return copy

    End Function

#End Region

End Class
