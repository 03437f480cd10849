' Builds, lays out and draws one row of a matching exercise: an index letter, a first value, an
' operator, a second value, an equals sign and an answer letter, with an answer line and a small
' filled dot at the row's right-hand connection point. OperationValues holds the question's
' numbers, operation, solution and match data, and writes them to XML and reads them back. The
' calls must come in order: CreateStructure builds the keyed labels, RefreshStructureFormat sets
' their text and measures them, CalculateDimensions sums those sizes, and SetLocationLeft and
' SetLocationTop place labels, line and dot. After that, the Adjust methods shift everything and
' Draw renders it.
Option Strict On
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Properties.Common
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Xml
Imports System.Xml.XPath
Namespace BasicNumberOperations
    Public Class MatchQuestion
        ''' <summary>
        ''' Labels are looked up by key string, such as Labels("answer"), so any lookup needs
        ''' CreateStructure to have run first.
        ''' </summary>
        Public Labels As New XLabelCollection
        ''' <summary>
        ''' The answer line runs from just after the equals sign to the right alignment edge, along
        ''' the bottom of the answer label.
        ''' </summary>
        Private m_answerLine As New XLine
        Private m_operationValues As New OperationValues

        Private m_left As Integer
        Private m_right As Integer
        ''' <summary>
        ''' This colour fills the connection dot. Only RefreshStructureFormat sets it;
        ''' ApplyFontColorChange leaves it as it was.
        ''' </summary>
        Private m_color As Color = Color.Black
        Private _width As Integer
        Private _height As Integer
        Private _top As Integer
        ''' <summary>
        ''' Centre of the dot drawn by DrawCircle: 3 units right of the right alignment edge, at
        ''' half the row height.
        ''' </summary>
        Private _connectionPoint As Point
        Private _matchingOptions As MatchingEnumeration
        Public Property Width() As Integer
            Get
                Return _width
            End Get
            Set(ByVal Value As Integer)
                _width = Value
            End Set
        End Property
        Public Property Height() As Integer
            Get
                Return _height
            End Get
            Set(ByVal Value As Integer)
                _height = Value
            End Set
        End Property
        Public Property Top() As Integer
            Get
                Return _top
            End Get
            Set(ByVal Value As Integer)
                _top = Value
            End Set
        End Property
        Public Property ConnectionPoint() As Point
            Get
                Return _connectionPoint
            End Get
            Set(ByVal Value As Point)
                _connectionPoint = Value
            End Set
        End Property
        Public Property MatchingOptions() As MatchingEnumeration
            Get
                Return _matchingOptions
            End Get
            Set(ByVal Value As MatchingEnumeration)
                _matchingOptions = Value
            End Set
        End Property
        ''' <summary>
        ''' Keeps the passed OperationValues reference in place of the default instance; no labels
        ''' exist until CreateStructure is called.
        ''' </summary>
        Public Sub New(ByVal operationValues As OperationValues)
            m_operationValues = operationValues
        End Sub
        ''' <summary>
        ''' Clears the collection and adds six labels in a fixed key order, which is the order
        ''' RefreshStructureFormat and Draw walk. SetLocationLeft places labels by key, so the
        ''' operand can sit between the two values even though it is added after them.
        ''' </summary>
        Public Sub CreateStructure()
            Labels.Clear()
            Dim item As New XLabel
            item.Alignment = StringAlignment.Near
            Labels.Add(item, "index")

            item = New XLabel
            item.Alignment = StringAlignment.Far
            Labels.Add(item, "value1")

            item = New XLabel
            item.Alignment = StringAlignment.Near
            Labels.Add(item, "value2")

            item = New XLabel
            item.Alignment = StringAlignment.Center
            Labels.Add(item, "operand")

            item = New XLabel
            item.Alignment = StringAlignment.Near
            Labels.Add(item, "equals")

            item = New XLabel
            item.Alignment = StringAlignment.Near
            Labels.Add(item, "answer")
        End Sub
        ''' <summary>
        ''' Fills each label's text by key, applies the font and colour, then measures it. This
        ''' gives CalculateDimensions and SetLocationLeft the widths and heights they read.
        ''' </summary>
        Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
            m_color = color
            For Each label As XLabel In Labels
                Select Case label.Key
                    Case "index"
                        ' The index number becomes a letter, lowercased in the current culture and
                        ' followed by a period.
                        label.Text = Utilities.GetLetterForNumber(m_operationValues.Index).ToLower(System.Globalization.CultureInfo.CurrentCulture) & "."
                    Case "value1"
                        label.Text = Utilities.NumberToCurrentCultureFormat(m_operationValues.Value1)
                    Case "value2"
                        label.Text = Utilities.NumberToCurrentCultureFormat(m_operationValues.Value2)
                    Case "operand"
                        label.Text = GetOperand()
                    Case "equals"
                        label.Text = My.Resources.SymbolEquivalent
                    Case "answer"
                        ' The answer label shows the match letter, not the computed Solution.
                        label.Text = m_operationValues.MatchLetter
                End Select
                label.Font = font
                label.Color = color
                label.CalculateDimensions()
            Next
            ' Runs after the loop so the key colour replaces the ordinary colour the loop gave the
            ' answer label.
            Labels("answer").Color = keyColor
            m_answerLine.Color = color
        End Sub
        ''' <summary>
        ''' Maps the operation to its symbol. Any operation not listed falls through to an empty
        ''' string.
        ''' </summary>
        Private Function GetOperand() As String
            Select Case m_operationValues.Operation
                Case OperationEnumeration.Addition
                    Return My.Resources.SymbolAddition
                Case OperationEnumeration.Subtraction
                    Return My.Resources.SymbolSubtraction
                Case OperationEnumeration.Multiplication
                    Return My.Resources.SymbolMultiplication
                Case OperationEnumeration.Division
                    Return Utilities.GetHorizontalDivisionFormat()
            End Select
            Return String.Empty
        End Function
        ''' <summary>
        ''' Both helpers read measured label sizes, so RefreshStructureFormat must run before this.
        ''' </summary>
        Public Sub CalculateDimensions()
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End Sub
        ''' <summary>
        ''' Each label adds its width plus the 2-unit gap used by SetLocationLeft, then 50 is added.
        ''' Six labels 10 wide give 6 × 12 + 50 = 122.
        ''' </summary>
        Private Sub CalculateInnerWidthHorizontal()
            Dim width As Integer
            For Each equationLabel As XLabel In Labels
                width += equationLabel.Width
                width += 2
            Next
            _width = width + 50
        End Sub
        ''' <summary>
        ''' Row height is taken from the first value's label alone.
        ''' </summary>
        Private Sub CalculateInnerHeightHorizontal()
            _height = Labels("value1").Height
        End Sub
        ''' <summary>
        ''' Places labels left to right with 2-unit gaps. With leftAlign 100 and widths index 8,
        ''' value1 12, operand 6, value2 12, equals 6: value1 sits at 110, operand at 124, value2 at
        ''' 132, equals at 146, and the answer line starts at 154.
        ''' </summary>
        Public Sub SetLocationLeft(ByVal leftAlign As Integer, ByVal rightAlign As Integer)
            m_left = leftAlign
            m_right = rightAlign
            Dim left As Integer = leftAlign
            Labels("index").Left = left
            left += Labels("index").Width + 2
            Labels("value1").Left = left
            left += Labels("value1").Width + 2
            Labels("operand").Left = left
            left += Labels("operand").Width + 2
            Labels("value2").Left = left
            left += Labels("value2").Width + 2
            Labels("equals").Left = left
            left += Labels("equals").Width + 2
            ' The answer label is right-aligned to rightAlign, so it sits over the end of the
            ' answer line and not after the equals sign.
            Labels("answer").Left = rightAlign - Labels("answer").Width
            m_answerLine.X1 = left
            m_answerLine.X2 = rightAlign
            ' DrawCircle subtracts 3 and draws 6 wide, so at zoom 1 the dot spans m_right to
            ' m_right + 6.
            _connectionPoint.X = m_right + 3
        End Sub
        ''' <summary>
        ''' Every label gets the same top. The answer line goes at the bottom of the answer label,
        ''' and the dot goes at half of _height, so CalculateDimensions must come first. With top 40
        ''' and height 15, integer division gives Y = 47.
        ''' </summary>
        Public Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
            For Each label As XLabel In Labels
                label.Top = top
            Next
            m_answerLine.Y1 = Labels("answer").Top + Labels("answer").Height
            m_answerLine.Y2 = m_answerLine.Y1
            _connectionPoint.Y = _top + _height \ 2
        End Sub
        ''' <summary>
        ''' Sets each label's KeyColor property; their ordinary Color is not changed.
        ''' </summary>
        Public Sub RefreshKeyColor(ByVal keyColor As Color)
            For Each label As XLabel In Labels
                label.KeyColor = keyColor
            Next
        End Sub
        ''' <summary>
        ''' Copies visibility, colour, dash style and width onto the answer line; Draw checks the
        ''' visibility.
        ''' </summary>
        Public Sub SetAnswerLineOptions(ByVal answerLineOptions As AnswerLineProperties)
            m_answerLine.Visible = answerLineOptions.MyAnswerLineVisibility
            m_answerLine.Color = answerLineOptions.MyAnswerLineColor
            m_answerLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
            m_answerLine.Width = answerLineOptions.MyAnswerLineWidth
        End Sub
        ''' <summary>
        ''' Recolours the labels and the line, but not the dot colour held in m_color, so the dot
        ''' keeps the colour from the last RefreshStructureFormat.
        ''' </summary>
        Public Sub ApplyFontColorChange(ByVal newColor As Color)
            For Each label As XLabel In Labels
                label.Color = newColor
            Next
            m_answerLine.Color = newColor
        End Sub
        ''' <summary>
        ''' Shifts every positioned part by the same amount and keeps the stored edges in step, so
        ''' nothing has to be re-measured.
        ''' </summary>
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            m_left += leftAdjustment
            m_right += leftAdjustment
            For Each label As XLabel In Labels
                label.Left += leftAdjustment
            Next
            m_answerLine.X1 += leftAdjustment
            m_answerLine.X2 += leftAdjustment
            _connectionPoint.X += leftAdjustment
        End Sub
        ''' <summary>
        ''' Updates _top directly so Top stays consistent with the shifted labels, line and dot.
        ''' </summary>
        Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            _top += topAdjustment
            For Each label As XLabel In Labels
                label.Top += topAdjustment
            Next
            m_answerLine.Y1 += topAdjustment
            m_answerLine.Y2 += topAdjustment
            _connectionPoint.Y += topAdjustment
        End Sub
        ''' <summary>
        ''' MemberwiseClone copies the value fields and the Point. The operation values, labels and
        ''' line are then replaced by their own Clone results, so those references are not left
        ''' pointing at the original's objects.
        ''' </summary>
        Public Function Clone() As Object
            Dim item As MatchQuestion = CType(MemberwiseClone(), MatchQuestion)
            item.m_operationValues = CType(Me.m_operationValues.Clone(), OperationValues)
            item.Labels = CType(Me.Labels.Clone(), XLabelCollection)
            item.m_answerLine = CType(Me.m_answerLine.Clone(), XLine)
            Return item
        End Function
        ''' <summary>
        ''' The answer letter is drawn only when drawKey is true and the matching mode is not Lines.
        ''' Every other label, the answer line when visible, and the connection dot are drawn in all
        ''' cases.
        ''' </summary>
        Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            For Each myLabel As XLabel In Labels
                If myLabel.Key = "answer" Then
                    If (drawKey And MatchingOptions <> MatchingEnumeration.Lines) Then
                        myLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                    End If
                Else
                    myLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Next

            If m_answerLine.Visible Then m_answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
            DrawCircle(graphics, zoom, offsetLeft, offsetTop)

        End Sub
        ''' <summary>
        ''' The dot's position is scaled by zoom before the offsets are subtracted, and its size is
        ''' scaled too. With connection point (203, 47), zoom 2 and offsets 10 and 20, x = 400 − 10
        ''' = 390, y = 88 − 20 = 68, and the dot is 12 by 12.
        ''' </summary>
        Public Sub DrawCircle(ByVal graphics As Graphics, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer)
            If graphics Is Nothing Then
                Throw New ArgumentNullException(NameOf(graphics))
            End If
            Dim myBrush As New SolidBrush(m_color)
            Dim myCircle As Rectangle
            Dim x As Integer = CInt((Me._connectionPoint.X - 3) * zoom) - offsetLeft
            Dim y As Integer = CInt((Me._connectionPoint.Y - 3) * zoom) - offsetTop
            Dim width As Integer = CInt(6.0F * zoom)
            Dim height As Integer = CInt(6.0F * zoom)
            myCircle = New Rectangle(x, y, width, height)
            graphics.FillEllipse(myBrush, myCircle)
            myBrush.Dispose()
        End Sub


    End Class
    ''' <summary>
    ''' Data behind one question. MatchQuestion reads Index, Value1, Value2, Operation and
    ''' MatchLetter from it when filling label text.
    ''' </summary>
    Public Class OperationValues
        Implements ICloneable
        Private _index As Integer
        Private _operation As OperationEnumeration
        Private _value1 As Integer
        Private _value2 As Integer
        Private _solution As Integer
        Private _matchLetter As String
        Private _matchIndex As Integer

        Public Property Index() As Integer
            Get
                Return _index
            End Get
            Set(ByVal Value As Integer)
                _index = Value
            End Set
        End Property
        Public Property Operation() As OperationEnumeration
            Get
                Return _operation
            End Get
            Set(ByVal Value As OperationEnumeration)
                _operation = Value
            End Set
        End Property
        Public Property Value1() As Integer
            Get
                Return _value1
            End Get
            Set(ByVal Value As Integer)
                _value1 = Value
            End Set
        End Property
        Public Property Value2() As Integer
            Get
                Return _value2
            End Get
            Set(ByVal Value As Integer)
                _value2 = Value
            End Set
        End Property
        Public Property Solution() As Integer
            Get
                Return _solution
            End Get
            Set(ByVal Value As Integer)
                _solution = Value
            End Set
        End Property
        Public Property MatchLetter() As String
            Get
                Return _matchLetter
            End Get
            Set(ByVal Value As String)
                _matchLetter = Value
            End Set
        End Property
        Public Property MatchIndex() As Integer
            Get
                Return _matchIndex
            End Get
            Set(ByVal Value As Integer)
                _matchIndex = Value
            End Set
        End Property
        ''' <summary>
        ''' Uses integer arithmetic. An operation not listed leaves Solution unchanged.
        ''' </summary>
        Public Sub CalculateSolution()
            Select Case Operation
                Case OperationEnumeration.Addition
                    Solution = Value1 + Value2
                Case OperationEnumeration.Subtraction
                    Solution = Value1 - Value2
                Case OperationEnumeration.Multiplication
                    Solution = Value1 * Value2
                Case OperationEnumeration.Division
                    ' A zero in either operand gives 0, which keeps the integer division below
                    ' from ever dividing by zero.
                    If Value1 = 0 Or Value2 = 0 Then
                        Solution = 0
                    Else
                        ' Integer division truncates toward zero, so 7 \ 2 = 3 and −7 \ 2 = −3.
                        Solution = Value1 \ Value2
                    End If
            End Select
        End Sub
        ''' <summary>
        ''' A shallow copy is enough because every field is a value type or a String.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Return MemberwiseClone()
        End Function
        ''' <summary>
        ''' Writes one element with seven attributes in a fixed order, using the invariant culture
        ''' for numbers. A null writer is returned with nothing written.
        ''' </summary>
        Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
            If writer IsNot Nothing Then
                writer.WriteStartElement("operationValues")
                writer.WriteAttributeString("index", _index.ToString(System.Globalization.CultureInfo.InvariantCulture))
                writer.WriteAttributeString("matchIndex", _matchIndex.ToString(System.Globalization.CultureInfo.InvariantCulture))
                writer.WriteAttributeString("matchLetter", _matchLetter)
                ' CStr on the enum writes its numeric value, which ReadXml converts back.
                writer.WriteAttributeString("operation", CStr(_operation))
                writer.WriteAttributeString("solution", _solution.ToString(System.Globalization.CultureInfo.InvariantCulture))
                writer.WriteAttributeString("value1", _value1.ToString(System.Globalization.CultureInfo.InvariantCulture))
                writer.WriteAttributeString("value2", _value2.ToString(System.Globalization.CultureInfo.InvariantCulture))
                writer.WriteEndElement()
            End If
            Return writer
        End Function
        ''' <summary>
        ''' Reads attributes by position, not by name, so the element must list them in exactly the
        ''' order WriteXml writes them. Reading moves the iterator's current navigator onto the last
        ''' attribute. A null iterator leaves every field unchanged.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
            If iterator IsNot Nothing Then
                iterator.Current.MoveToFirstAttribute() 'index
                _index = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute() ' matchIndex
                _matchIndex = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute() ' matchLetter
                _matchLetter = iterator.Current.Value
                iterator.Current.MoveToNextAttribute() 'operation
                ' Converts the numeric text written by WriteXml back into the enum.
                _operation = CType(iterator.Current.Value, OperationEnumeration)
                iterator.Current.MoveToNextAttribute() 'solution
                _solution = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute() 'value1
                _value1 = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute() 'value2
                _value2 = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            End If
        End Sub
    End Class
End Namespace
