Imports System.Globalization
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Properties.Common

Namespace ConsumerMath
  ''' <summary>
  ''' A worksheet exercise that pairs a money amount with its written words, where either one can be
  ''' the answer.
  ''' </summary>
  Public Class MoneyInWordsExercise
      Inherits Exercise

#Region "Members"

      Private m_labels As New XLabelCollection
      Private m_lines As New XLineCollection
      Private m_expandedLines As New XLineCollection

      ''' <summary>
      ''' The value set supplies the texts and the SolutionIsNumber flag that decide which label is
      ''' the answer.
      ''' </summary>
      Private _valueSet As New MoneyInWordsValueSet

#End Region

#Region "Properties"

      ''' <summary>
      ''' ValueSet for the exercise
      ''' </summary>
      ''' <value></value>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Friend Property ValueSet() As MoneyInWordsValueSet
          Get
              Return _valueSet
          End Get
          Set(value As MoneyInWordsValueSet)
              _valueSet = value
          End Set
      End Property

      ''' <summary>
      ''' The actual width occupied by the number label
      ''' </summary>
      ''' <value></value>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Private _numberLabelWidth As Integer
      Public Property NumberLabelWidth() As Integer
          Get
              Return _numberLabelWidth
          End Get
          Set(value As Integer)
              _numberLabelWidth = value
          End Set
      End Property

#End Region

#Region "Methods"

      ''' <summary>
      ''' Initializes the exercise and assigns a ValueSet
      ''' </summary>
      ''' <param name="valueSet">The ValueSet of the exercise</param>
      ''' <remarks></remarks>
      Public Sub New(valueSet As MoneyInWordsValueSet)
          ''''''''''''''''''''''''''''''''''''''''''''
          'A ValueSet must be assigned to an exercise
          ''''''''''''''''''''''''''''''''''''''''''''
          Me.ValueSet = valueSet
      End Sub

      ''' <summary>
      ''' Set the structure of the exercise
      ''' </summary>
      ''' <remarks></remarks>
      Public Overrides Sub CreateStructure()

          ''''''''''''''''''''''''''''''''''
          'Clear the XLabel and XLine lists
          ''''''''''''''''''''''''''''''''''
          m_labels.Clear()
          ' m_expandedLines is not cleared here; it is rebuilt only by CreateExpandedLines.
          m_lines.Clear()

          ''''''''''''''''''''''''''''''''''''''''''''''''
          'Create a label that will hold the number value
          ''''''''''''''''''''''''''''''''''''''''''''''''
          Dim label = New XLabel With {
                .Alignment = StringAlignment.Near
          }

          ' The "number" and "expanded" keys are also used by Draw to pick the answer label, so
          ' they must match exactly.
          m_labels.Add(label, "number")

          ''''''''''''''''''''''''''''''''''''''''''''''
          'Create a label that will hold the word value
          ''''''''''''''''''''''''''''''''''''''''''''''
          label = New XLabel With {
                .Alignment = StringAlignment.Near
          }

          m_labels.Add(label, "expanded")

          ''''''''''''''''''''''''''''''''''''''''''''''''''''''
          'Create a line that will provide a solution workspace
          ''''''''''''''''''''''''''''''''''''''''''''''''''''''
          Dim line As XLine = New XLine
          m_lines.Add(line, "numberLine")

      End Sub

      ''' <summary>
      ''' Reassigns component property values (e.g., font and color) to reflect
      ''' those property values that were last selected by the user
      ''' </summary>
      ''' <param name="font">Font type last selected by the user</param>
      ''' <param name="color">Color last selected by the user</param>
      ''' <param name="keyColor"></param>
      ''' <remarks></remarks>
      Public Overloads Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color)

          ' A missing font falls back to a 12 point sans serif font.
          if font Is Nothing then font= FontUtilities.GetFullStyleSansSerifFont(12.0f)
          MyBase.Color = color

          'Assign the standard value and word value to their respective labels
          m_labels("number").Text = ValueSet.Standard
          m_labels("expanded").Text = ValueSet.Words

          'Assign the font to all labels
          For Each label In m_labels
              label.Font = font
              label.CalculateDimensions()
              label.Color = color
          Next

          ' The key colour is applied after the loop so it overrides the common colour on the
          ' answer label only.
          If ValueSet.SolutionIsNumber Then
              'Make the key number label the same color as the key
              m_labels("number").Color = keyColor
              'Make the answer line (line from number to word) visible for the answer key
              m_lines("numberLine").Active = True
          Else
              'Make the key word label the same color as the key
              m_labels("expanded").Color = keyColor
              'Make the answer line (line from number to word) hidden for the answer key
              m_lines("numberLine").Active = False
          End If

          For Each line In m_lines
              'Assign the color to all lines
              line.Color = color
          Next

      End Sub

      ''' <summary>
      ''' Calculates the dimensions of the exercise based on the size and spacing
      ''' of the labels and lines within the exercise
      ''' </summary>
      ''' <remarks></remarks>
      Public Overrides Sub CalculateDimensions()

          'Calculate the nominal width and height of the problem
          CalculateInnerWidthHorizontal()
          CalculateInnerHeightHorizontal()

      End Sub

      ''' <summary>
      ''' Fixing the words label to the column width minus the numbering area makes it wrap, and its
      ''' height is then recalculated from that width.
      ''' </summary>
      Public Overrides Sub ReCalculateDimensions(columnWidth As Integer)
          ' set the width of the label based on the maximum space that
          ' the exercise will take vertically
          m_labels("expanded").Width = columnWidth - MyBase.ExerciseNumberingAreaWidth

          ' set the value string and font size for the expanded label
          m_labels("expanded").CalculateHeight()

          'Calculate the nominal width and height of the problem
          CalculateInnerWidthHorizontal()
          CalculateInnerHeightHorizontal()
      End Sub

      Public Sub CreateExpandedLines()
          ' Should be called:
          '  - When a solution line is needed for one of the exercises

          ' clean up any existing lines
          Me.m_expandedLines.Clear()

          'Establish the number of lines based upon solution type and the size of the labels
          If Not ValueSet.SolutionIsNumber Then
              ' get the height of the number label plus one
              Dim labelHeight As Integer = (m_labels("number").Height) + 1

              ' determine how many additional lines should be displayed
              Dim maxNumberOfLinesLabelHeight As Integer = m_labels("expanded").Height \ labelHeight

              ' create lines and add
              Dim myxline As XLine
              ' The loop runs from 0 to the maximum inclusive, so the example above creates 4
              ' lines.
              For i As Integer = 0 To maxNumberOfLinesLabelHeight
                  myxline = New XLine
                  myxline.Color = MyBase.Color
                  m_expandedLines.Add(myxline)
              Next
          End If
      End Sub

      ''' <summary>
      ''' The width of an exercise is determined by the widest horizontal label or
      ''' line (i.e., workspace) associated with the exercise
      ''' </summary>
      ''' <remarks></remarks>
      Private Sub CalculateInnerWidthHorizontal()
          'The width of the label is the sum of the width of the component labels, including spaces
          Dim width As Integer
          For Each label In m_labels
              ' Each label adds 2 pixels of spacing; for example, widths of 80 and 200 give an
              ' inner width of 284.
              width += label.Width
              width += 2
          Next

          MyBase.InnerWidth = width
          MyBase.OuterWidth = width + MyBase.ExerciseNumberingAreaWidth
      End Sub

      ''' <summary>
      ''' The height of an exercise is determined by the highest horizontal label or
      ''' line (i.e., workspace) associated with the exercise
      ''' </summary>
      ''' <remarks></remarks>
      Private Sub CalculateInnerHeightHorizontal()
          ' The words label is the tallest item, so its height alone sets the exercise height.
          MyBase.InnerHeight = m_labels("expanded").Height
      End Sub

      ''' <summary>
      ''' Calculates the width of the answer area, which may be considerably
      ''' different from overall exercise area
      ''' </summary>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Public Overrides Function AcquireAnswerLabelWidth() As Integer
          ' return the width of the label that the answer will be put into
          If ValueSet.SolutionIsNumber Then
              ' The answer width follows the same label choice as Draw and ApplyKeyColorChange.
              Return m_labels("number").Width
          Else
              Return m_labels("expanded").Width
          End If
      End Function

      Public Function AcquireNumberLabelWidth() As Integer
          ' return the width of the number label
          Return m_labels("number").Width
      End Function

      ''' <summary>
      ''' Sets the location of the exercise from the left
      ''' </summary>
      ''' <param name="left">The new left location for the exercise</param>
      ''' <remarks></remarks>
      Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
          ' The base class positions the exercise number before the labels are placed after its
          ' area.
          MyBase.SetLocationLeft(left, columnWidth)

          Dim nextLeft As Integer = left + MyBase.ExerciseNumberingAreaWidth

          m_labels("number").Left = nextLeft
          ' The shared NumberLabelWidth is used instead of this label's own width so that the
          ' words labels line up across exercises, with a 4 pixel gap after the numbers.
          nextLeft += NumberLabelWidth + 4


          m_labels("expanded").Left = nextLeft


          m_lines("numberLine").X1 = m_labels("number").Left
          ' The answer line spans the shared number width under the number label.
          m_lines("numberLine").X2 = m_labels("number").Left + NumberLabelWidth

          For Each line As XLine In m_expandedLines
              line.X1 = m_labels("expanded").Left
              ' The writing lines run from the words label to the right edge of the column.
              line.X2 = left + columnWidth
          Next
      End Sub

      ''' <summary>
      ''' Sets the location of the exercise from the top
      ''' </summary>
      ''' <param name="top">The new top location for the exercise</param>
      ''' <remarks></remarks>
      Public Overrides Sub SetLocationTop(top As Integer)

          MyBase.SetLocationTop(top)

          ' All labels share the exercise top, so they align along their upper edges.
          For Each myXLabel As XLabel In m_labels
              myXLabel.Top = Me.Top
          Next

          ' put the top of the answer line beneath the number label
          m_lines("numberLine").Y1 = m_labels("number").Top + m_labels("number").Height
          m_lines("numberLine").Y2 = m_labels("number").Top + m_labels("number").Height

          ' now, put the additional lines beneath the answer line
          Dim difference As Integer = CInt(m_labels("number").Height * 0.95)
          Dim currentTop As Integer = top + difference
          For Each myXline As XLine In m_expandedLines
              myXline.Y1 = currentTop
              myXline.Y2 = currentTop
              currentTop += difference
          Next
      End Sub

      ''' <summary>
      ''' Changes the color of the answer in preparation to draw it for the key
      ''' </summary>
      ''' <param name="keyColor"></param>
      ''' <remarks></remarks>
      Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
          ' This mirrors the label choice in RefreshStructureFormat, so only the answer label
          ' takes the key colour.
          If ValueSet.SolutionIsNumber Then
              m_labels("number").Color = keyColor
          Else
              m_labels("expanded").Color = keyColor
          End If
      End Sub

      ''' <summary>
      ''' Edits the exercise
      ''' </summary>
      ''' <remarks></remarks>
      Public Overrides Function Edit() As Boolean

          ' The editor shows the exercise number and the current amount.
          Using myDialog As New MoneyInWordsEditor
          myDialog.GroupBox1.Text = ExerciseNumber.Text
          myDialog.TextBox1.Text = CStr(ValueSet.Number)

          Dim result As DialogResult = myDialog.ShowDialog()

          If result = DialogResult.OK Then
              ' An empty box leaves the amount unchanged and reports no edit.
              If myDialog.TextBox1.Text <> String.Empty Then
                  ' CDec parses the text with the current culture before the solution is
                  ' recomputed.
                  ValueSet.Number = CDec(myDialog.TextBox1.Text)
                  ' Only the value set texts are updated here; the labels show the new texts after
                  ' RefreshStructureFormat.
                  ValueSet.CalculateSolution()
                  Return True
              End If
          End If

          End Using

          'No change was made to the exercise
          Return False

      End Function

      ''' <summary>
      ''' Acquire the string solution 
      ''' </summary>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Public Overrides Function AcquireStringSolution() As String

          ' The solution text follows SolutionIsNumber, just as the answer label does.
          If ValueSet.SolutionIsNumber Then
              Return ValueSet.Standard
          Else
              Return ValueSet.Words
          End If

      End Function

      ''' <summary>
      ''' Set the visibility and attributes of all answer lines
      ''' </summary>
      ''' <param name="answerLineOptions"></param>
      ''' <remarks></remarks>
      Public Overrides Sub SetAnswerLineOptions(answerLineOptions As AnswerLineProperties)

          ' This overrides the line colours set in RefreshStructureFormat for both the answer line
          ' and the writing lines.
          For Each line In m_lines
              line.Visible = answerLineOptions.MyAnswerLineVisibility
              line.Color = answerLineOptions.MyAnswerLineColor
              line.DashStyle = answerLineOptions.MyAnswerLineDashStyle
              line.Width = answerLineOptions.MyAnswerLineWidth
          Next

          For Each line In m_expandedLines
              line.Visible = answerLineOptions.MyAnswerLineVisibility
              line.Color = answerLineOptions.MyAnswerLineColor
              line.DashStyle = answerLineOptions.MyAnswerLineDashStyle
              line.Width = answerLineOptions.MyAnswerLineWidth
          Next

      End Sub

      ''' <summary>
      ''' Adjusts the position of all exercise items on the left
      ''' </summary>
      ''' <param name="leftAdjustment">The value by which all items within the exercise are to be adjusted from the left</param>
      ''' <remarks></remarks>
      Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)

          ' Labels, the answer line and the writing lines all shift by the same amount, so their
          ' relative layout is kept.
          MyBase.AdjustLocationLeft(leftAdjustment)

          For Each myXLabel As XLabel In m_labels
              myXLabel.Left = myXLabel.Left + leftAdjustment
          Next

          For Each myXLine As XLine In m_lines
              myXLine.X1 = myXLine.X1 + leftAdjustment
              myXLine.X2 = myXLine.X2 + leftAdjustment
          Next

          For Each myXLine As XLine In m_expandedLines
              myXLine.X1 = myXLine.X1 + leftAdjustment
              myXLine.X2 = myXLine.X2 + leftAdjustment
          Next

      End Sub

      ''' <summary>
      ''' Adjusts the position of all exercise items on the top
      ''' </summary>
      ''' <param name="topAdjustment">The value by which all items within the exercise are to be adjusted from the top</param>
      ''' <remarks></remarks>
      Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)

          ' Every item shifts by the same vertical amount as the base exercise.
          MyBase.AdjustLocationTop(topAdjustment)

          For Each myXLabel As XLabel In m_labels
              myXLabel.Top = myXLabel.Top + topAdjustment
          Next

          For Each myXLine As XLine In m_lines
              myXLine.Y1 = myXLine.Y1 + topAdjustment
              myXLine.Y2 = myXLine.Y2 + topAdjustment
          Next

          For Each myXLine As XLine In m_expandedLines
              myXLine.Y1 = myXLine.Y1 + topAdjustment
              myXLine.Y2 = myXLine.Y2 + topAdjustment
          Next

      End Sub

      ''' <summary>
      ''' Creates a copy of the exercise
      ''' </summary>
      ''' <returns>Copy of the exercise</returns>
      ''' <remarks></remarks>
      Public Overrides Function Clone() As Object
          'Create an exact copy of the exercise
          Dim myExercise As MoneyInWordsExercise = DirectCast(MemberwiseClone(), MoneyInWordsExercise)

          'Create an exact, but deep, copy of the object elements of the exercise (if any)
          myExercise.ValueSet = DirectCast(ValueSet.Clone, MoneyInWordsValueSet)
          ' The collections are copied so that moving or restyling the clone leaves the original
          ' unchanged.
          myExercise.m_labels = DirectCast(m_labels.Clone, XLabelCollection)
          myExercise.m_lines = DirectCast(m_lines.Clone, XLineCollection)
          myExercise.m_expandedLines = DirectCast(m_expandedLines.Clone, XLineCollection)

          '******************************************************************
          'Special Notes:
          '
          'If the exercise contains a Note object, then the Note
          'object needs to be properly imported into the list of
          'Notes in the TopicDescriptive object Note collection.  Ultimately 
          'this task is accomplished via the ExerciseCollection AddRange method,
          'but additional attention is not required here.
          '
          'Exercise DO NOT contain Note objects
          '******************************************************************

          'Ensure that the exercise number is correctly copied as a new instance, so that
          'when the clone is eventually added to the ExerciseCollection AddRange 
          'method, the exercise number is correctly handled
          myExercise.ExerciseNumber = (CType(ExerciseNumber.Clone, XLabel))

          Return myExercise

      End Function

      ''' <summary>
      ''' Draws all the items within the exercise
      ''' </summary>
      ''' <param name="graphics">The graphics object associated with the drawing</param>
      ''' <param name="offsetLeft">The value by which all items within the panel are drawn horizontally from the left of the panel</param>
      ''' <param name="offsetTop">The value by which all items within the panel are drawn vertically from the top of the panel</param>
      ''' <param name="zoom">The zoom factor used to draw all items in the panel</param>
      ''' <param name="myStringFormat">The string format of the text</param>
      ''' <param name="drawKey">Determines if the key is to be drawn</param>
      ''' <param name="toPrinter">True if output is destined for a printer, false if output is destined for a view</param>
      ''' <remarks></remarks>
      Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)

          ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

          Dim solutionSelection As String = String.Empty

          If ValueSet.SolutionIsNumber Then
              solutionSelection = ("number")
          Else
              solutionSelection = ("expanded")
          End If

          'Draw everything but the key string, as appropriate
          For Each myXLabel In m_labels
              ' The answer label is only drawn for the key, while the other label is always drawn
              ' as the prompt.
              If myXLabel.Key = solutionSelection Then
                  If drawKey Then
                      myXLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                  End If
              Else
                  myXLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
              End If
          Next

          ' only draw the answer line if we are supposed to
          For Each myXLine As XLine In m_lines
              ' The answer line must be both visible and active, and it is active only when the
              ' number is the answer.
              If myXLine.Visible = True And myXLine.Active = True Then
                  myXLine.Draw(graphics, offsetLeft, offsetTop, zoom)
              End If
          Next

          ' draw the expanded lines
          For Each myXline As XLine In m_expandedLines
              ' Writing lines depend only on visibility, since they exist only for word answers.
              If myXline.Visible Then
                  myXline.Draw(graphics, offsetLeft, offsetTop, zoom)
              End If
          Next

      End Sub

      Public Overrides Function WriteXml(writer As Xml.XmlWriter) As Xml.XmlWriter
          Return Nothing
      End Function

#End Region
  End Class

  ''' <summary>
  ''' Holds the amount and task, along with the formatted Standard and Words texts derived from them
  ''' by CalculateSolution.
  ''' </summary>
  Public Class MoneyInWordsValueSet
      Implements ICloneable

#Region "Properties"

      ''' <summary>
      ''' The type of task to be performed (0,1)
      ''' </summary>
      ''' <value></value>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Private _task As Integer
      Public Property Task() As Integer
          Get
              Return _task
          End Get
          Set(value As Integer)
              _task = value
          End Set
      End Property

      ''' <summary>
      ''' The number from which all other values are determined, delivered as
      ''' input/output from/to the user
      ''' </summary>
      ''' <value></value>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Private _number As Decimal
      Public Property Number() As Decimal
          Get
              Return _number
          End Get
          Set(value As Decimal)
              _number = value
          End Set
      End Property

      ''' <summary>
      ''' The standard value of the problem
      ''' </summary>
      ''' <value></value>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Private _standard As String
      Public Property Standard() As String
          Get
              Return _standard
          End Get
          Set(value As String)
              _standard = value
          End Set
      End Property

      ''' <summary>
      ''' The word value of the problem
      ''' </summary>
      ''' <value></value>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Private _words As String
      Public Property Words() As String
          Get
              Return _words
          End Get
          Set(value As String)
              _words = value
          End Set
      End Property

      ''' <summary>
      ''' Determines if the solution is to use a conjunction when for the hundreds place
      ''' </summary>
      ''' <value></value>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Private _conjunctionHundreds As Boolean
      Public Property ConjunctionHundreds() As Boolean
          Get
              Return _conjunctionHundreds
          End Get
          Set(value As Boolean)
              _conjunctionHundreds = value
          End Set
      End Property

      ''' <summary>
      ''' Determines if the solution is to use a conjunction before the decimal (only relevant when currency used)
      ''' </summary>
      ''' <value></value>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Private _conjunctionDecimals As Boolean
      Public Property ConjunctionDecimals() As Boolean
          Get
              Return _conjunctionDecimals
          End Get
          Set(value As Boolean)
              _conjunctionDecimals = value
          End Set
      End Property

      ''' <summary>
      ''' Indicates if the solution is a number (true) or an expanded number (false)
      ''' </summary>
      ''' <value></value>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Private _solutionIsNumber As Boolean
      Public Property SolutionIsNumber() As Boolean
          Get
              Return _solutionIsNumber
          End Get
          Set(value As Boolean)
              _solutionIsNumber = value
          End Set
      End Property

      ''' <summary>
      ''' Determines the type of currency used when generating the string value of a number (dollar, euro, pound, or system default)
      ''' </summary>
      ''' <value></value>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Private _currency As MoneyInWordsCurrencyEnumeration
      Public Property Currency() As MoneyInWordsCurrencyEnumeration
          Get
              Return _currency
          End Get
          Set(value As MoneyInWordsCurrencyEnumeration)
              _currency = value
          End Set
      End Property

#End Region

#Region "Methods"

      ''' <summary>
      ''' Calculates the solution given an input of integer parts and decimal parts
      ''' </summary>
      ''' <remarks></remarks>
      Public Sub CalculateSolution()

          'Process the standard value
          Dim currencyString As String = String.Empty
          ' If Currency is none of the listed values, Standard keeps its previous text.
          Select Case Currency
              Case MoneyInWordsCurrencyEnumeration.Dollar
                  currencyString = My.Resources.SymbolCurrencyDollar
                  Standard = currencyString & Utilities.NumberToCurrencyFormat(Number)
              Case MoneyInWordsCurrencyEnumeration.EuroPreceding
                  currencyString = My.Resources.SymbolCurrencyEuro
                  Standard = currencyString & " " & Utilities.NumberToCurrencyFormat(Number)
              Case MoneyInWordsCurrencyEnumeration.EuroTrailing
                  currencyString = My.Resources.SymbolCurrencyEuro
                  Standard = Utilities.NumberToCurrencyFormat(Number) & " " & currencyString
              Case MoneyInWordsCurrencyEnumeration.Pound
                  currencyString = My.Resources.SymbolCurrencyPound
                  Standard = currencyString & Utilities.NumberToCurrencyFormat(Number)
              Case MoneyInWordsCurrencyEnumeration.SystemDefault
                  Standard = Utilities.NumberToSystemCurrencyFormat(Number)
          End Select

          'Process the word value
          Words = NumberToWords(Number)

          'Set which value is the solution
          Select Case Task
              ' Only Task values 0 and 1 are mapped; any other value leaves SolutionIsNumber
              ' unchanged.
              Case 0
                  SolutionIsNumber = False
              Case 1
                  SolutionIsNumber = True
          End Select

      End Sub

      ''' <summary>
      ''' Calculates the value of the word label from the number associated with the exercise
      ''' </summary>
      ''' <param name="number">The number of the value set</param>
      ''' <returns>String equivalent to the number provided</returns>
      ''' <remarks></remarks>
      Private Function NumberToWords(number As Decimal) As String

          Dim returnValue As String = String.Empty

          Dim intNumber As Int64 = CLng(Fix(number))

          Dim dollars As String
          ' Zero needs its own wording because IntegerValueToWords returns an empty string for 0.
          If intNumber = 0 Then
              dollars = "zero " & GetDollarsWord(False)
          ElseIf intNumber = 1 Then
              dollars = IntegerValueToWords(intNumber) & GetDollarsWord(True)
          Else
              dollars = IntegerValueToWords(intNumber) & GetDollarsWord(False)
          End If

          Dim decimalNumber As Decimal
          If intNumber > 0 Then
              ' For a positive whole part, number Mod intNumber leaves only the fraction; for
              ' example 12.34 Mod 12 gives 0.34, which becomes 34 cents.
              decimalNumber = number Mod intNumber
          Else
              ' With no whole part, the number itself is the fraction, so 0.45 gives 45 cents.
              decimalNumber = number
          End If

          ' CInt rounds to the nearest whole cent, with halves going to the even neighbour; for
          ' example 0.345 gives 34 and 0.355 gives 36.
          Dim cents As Int32 = CInt(decimalNumber * 100D)

          Dim centsWord As String
          If cents = 0 Then
              centsWord = "zero " & GetCentsWord(False)
          ElseIf cents = 1 Then
              centsWord = IntegerValueToWords(cents) & GetCentsWord(True)
          Else
              centsWord = IntegerValueToWords(cents) & GetCentsWord(False)
          End If

          ' With the conjunction, 5.07 in dollars reads "five dollars and seven cents"; without
          ' it, the same words are joined by a single space.
          If ConjunctionDecimals Then
              returnValue = dollars & " and " & centsWord
          Else
              returnValue = dollars & " " & centsWord
          End If

          Return returnValue

      End Function

      ''' <summary>
      ''' Determine the dollars word based on the currency type
      ''' </summary>
      ''' <param name="singular"></param>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Private Function GetDollarsWord(singular As Boolean) As String
          Dim returnValue As String = String.Empty
          Select Case Currency
              Case MoneyInWordsCurrencyEnumeration.Dollar
                  If singular Then
                      returnValue = "dollar"
                  Else
                      returnValue = "dollars"
                  End If
              Case MoneyInWordsCurrencyEnumeration.EuroPreceding, _
                   MoneyInWordsCurrencyEnumeration.EuroTrailing
                  If singular Then
                      returnValue = "euro"
                  Else
                      returnValue = "euros"
                  End If
              Case MoneyInWordsCurrencyEnumeration.Pound
                  If singular Then
                      returnValue = "pound"
                  Else
                      returnValue = "pounds"
                  End If
              Case MoneyInWordsCurrencyEnumeration.SystemDefault
                  Dim currencyString As String = CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol
                  ' The system default is matched against the dollar, pound and euro resource
                  ' symbols, and any other culture symbol falls back to dollar words.
                  If currencyString = My.Resources.SymbolCurrencyDollar Then
                      If singular Then
                          returnValue = ("dollar")
                      Else
                          returnValue = ("dollars")
                      End If
                  ElseIf currencyString = My.Resources.SymbolCurrencyPound Then
                      If singular Then
                          returnValue = ("pound")
                      Else
                          returnValue = ("pounds")
                      End If
                  ElseIf currencyString = My.Resources.SymbolCurrencyEuro Then
                      If singular Then
                          returnValue = ("euro")
                      Else
                          returnValue = ("euros")
                      End If
                  Else
                      If singular Then
                          returnValue = ("dollar")
                      Else
                          returnValue = ("dollars")
                      End If
                  End If
          End Select

          Return returnValue

      End Function

      ''' <summary>
      ''' Determine the cents word based on the currency type
      ''' </summary>
      ''' <param name="singular"></param>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Private Function GetCentsWord(singular As Boolean) As String
          Dim returnValue As String = String.Empty
          Select Case Currency
              Case MoneyInWordsCurrencyEnumeration.Dollar
                  If singular Then
                      returnValue = "cent"
                  Else
                      returnValue = "cents"
                  End If
              Case MoneyInWordsCurrencyEnumeration.EuroPreceding, _
                   MoneyInWordsCurrencyEnumeration.EuroTrailing

                  If singular Then
                      returnValue = "cent"
                  Else
                      returnValue = "cents"
                  End If
              Case MoneyInWordsCurrencyEnumeration.Pound
                  If singular Then
                      ' Pounds use penny and pence, while dollars and euros both use cent and
                      ' cents.
                      returnValue = "penny"
                  Else
                      returnValue = "pence"
                  End If
              Case MoneyInWordsCurrencyEnumeration.SystemDefault
                  Dim currencyString As String = CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol
                  ' This uses the same symbol matching as GetDollarsWord, so the main word and the
                  ' fraction word always come from the same currency.
                  If currencyString = My.Resources.SymbolCurrencyDollar Then
                      If singular Then
                          returnValue = ("cent")
                      Else
                          returnValue = ("cents")
                      End If
                  ElseIf currencyString = My.Resources.SymbolCurrencyPound Then
                      If singular Then
                          returnValue = ("penny")
                      Else
                          returnValue = ("pence")
                      End If
                  ElseIf currencyString = My.Resources.SymbolCurrencyEuro Then
                      If singular Then
                          returnValue = ("cent")
                      Else
                          returnValue = ("cents")
                      End If
                  Else
                      If singular Then
                          returnValue = ("cent")
                      Else
                          returnValue = ("cents")
                      End If
                  End If
          End Select

          Return returnValue

      End Function

      ''' <summary>
      ''' Calculates the value of integer part of the number
      ''' </summary>
      ''' <param name="number"></param>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Private Function IntegerValueToWords(number As Long) As String

          ' Every non-empty result ends in a trailing space, which lets callers append the next
          ' word without adding a separator.
          Select Case number
              Case 0
                  Return String.Empty
              Case 1 To 19
                  Dim arr As String() = {"one", "two", "three", "four", "five", "six", "seven", "eight", "nine", "ten", "eleven", "twelve", "thirteen", "fourteen", "fifteen", "sixteen", "seventeen", "eighteen", "nineteen"}
                  Return arr(CInt(number - 1)) & " "
              Case 20 To 99
                  Dim arr2 As String() = {"twenty", "thirty", "forty", "fifty", "sixty", "seventy", "eighty", "ninety"}

                  Dim index As Integer = CInt(Fix(number / 10)) - 2

                  Dim numString As String = CStr(number)

                  Dim links = String.Empty
                  ' The second digit decides the joiner, which assumes a two-digit value here; 45
                  ' gives "forty-five " and 40 gives "forty " followed by the empty result for 0.
                  If numString.Substring(1, 1) <> "0" Then
                      links = "-"
                  Else
                      links = " "
                  End If

                  Return arr2(index) & links & IntegerValueToWords(number Mod 10)
              Case 100 To 999
                  ' The "and" is only inserted when a remainder follows, so 105 gives "one hundred
                  ' and five " while 100 stays "one hundred ".
                  If ConjunctionHundreds AndAlso number Mod 100 <> 0 Then
                      Return IntegerValueToWords(number \ 100) & "hundred and " & IntegerValueToWords(number Mod 100)
                  Else
                      Return IntegerValueToWords(number \ 100) & "hundred " & IntegerValueToWords(number Mod 100)
                  End If
              Case 1000 To 999999
                  Return IntegerValueToWords(number \ 1000) & "thousand " & IntegerValueToWords(number Mod 1000)
              Case 1000000 To 999999999
                  Return IntegerValueToWords(number \ 1000000) & "million " & IntegerValueToWords(number Mod 1000000)
              Case 1000000000 To 999999999999
                  Return IntegerValueToWords(number \ 1000000000) & "billion " & IntegerValueToWords(number Mod 1000000000)
              Case 1000000000000 To 999999999999999
                  Return IntegerValueToWords(number \ 1000000000000) & "trillion " & IntegerValueToWords(number Mod 1000000000000)
          End Select

          ' Values of one quadrillion or more fall outside every case and come back as plain
          ' digits.
          Return CStr(number)

      End Function

      ''' <summary>
      ''' Writes the xml of the valueSet
      ''' </summary>
      ''' <param name="writer">The instance of the XmlWriter object used to write to the file</param>
      ''' <remarks></remarks>
      Public Function WriteXml(writer As Xml.XmlWriter) As Xml.XmlWriter
          If writer IsNot Nothing Then
              writer.WriteStartElement("valueSet")
              ' ReadXml reads these attributes by position, number first and task second, so their
              ' order here must not change.
              writer.WriteAttributeString("number", Number.ToString(CultureInfo.InvariantCulture))
              writer.WriteAttributeString("task", Task.ToString(CultureInfo.InvariantCulture))
              ' Currency and the two conjunction flags are not written, so a value set read back
              ' keeps whatever those properties already held.
              writer.WriteEndElement()
          End If
          Return writer
      End Function

      ''' <summary>
      ''' Reads the xml containing the value set information
      ''' </summary>
      ''' <param name="iterator">Iterator to the valueSet node</param>
      ''' <remarks></remarks>
      Public Sub ReadXml(iterator As XPathNodeIterator)
          If iterator IsNot Nothing Then
              ' The attributes are taken in written order without checking their names.
              iterator.Current.MoveToFirstAttribute()
              Number = Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
              iterator.Current.MoveToNextAttribute()
              ' Only Number and Task are restored here; Standard and Words stay unset until
              ' CalculateSolution runs.
              Task = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
          End If

      End Sub

      ''' <summary>
      ''' Creates a copy of the ValueSet object
      ''' </summary>
      ''' <returns>Copy of the ValueSet object</returns>
      ''' <remarks></remarks>
      Public Function Clone() As Object Implements ICloneable.Clone
          'Create an exact copy of the ValueSet object
          Dim myValueSet As MoneyInWordsValueSet = DirectCast(MemberwiseClone(), MoneyInWordsValueSet)

          'Create an exact, but deep, copy of the object elements (if any) of the ValueSet object
          '(None in this case)

          Return myValueSet

      End Function

#End Region

  End Class

End Namespace
