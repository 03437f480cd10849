Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.Fractions

Namespace FractionWordProblems
''' <summary>
''' Class used to define word problem exercises that generate multiple problems.
''' </summary>
''' <remarks></remarks>
Public Class ProblemsDivisionExercise
	Inherits Items.Exercise

#Region "Variables and References"
	''' <summary>
	''' Holds the labels keyed "problem" and "solution". Every lookup below uses these keys, so
	''' CreateStructure must run first.
	''' </summary>
	Dim m_labels As New XRichLabelCollection
	Dim m_answerLine As New XLine

	' exercise value set
	Private m_valueSet As New ProblemsDivisionValueSet

#End Region


#Region "Construction "

	''' <summary>
	''' The value set is kept by reference, so changes the caller makes to it show here until this
	''' exercise is cloned.
	''' </summary>
	Public Sub New(ByVal valueSet As ProblemsDivisionValueSet)

		' exercise value set is referenced to exercise object
		Me.m_valueSet = valueSet

	End Sub

#End Region


#Region "Key Methode"

#Region "Override Methods"

	''' <summary>
	''' Creates components to hold the exercise structure
	''' </summary>
	''' <remarks>All structure member variables are instantiated through this subroutine 
	''' to ensure references are not lost. All structure components are added to 
	''' the component dictionary</remarks>
	Public Overrides Sub CreateStructure()

		' clear label collection to avoid exercise duplicate component problems
		Me.m_labels.Clear()

		' create problem component
		Dim problem As New XRichLabel
		problem.Alignment = Drawing.StringAlignment.Near
		Me.m_labels.Add(problem, "problem")

		' create solution component
		Dim solution As New XRichLabel
		solution.Alignment = Drawing.StringAlignment.Near
		Me.m_labels.Add(solution, "solution")

	End Sub

	''' <summary>
	''' Recreates the rtf from the plain text of exercise members and formats 
	''' based on options defined in the GenericSettings xmlDocument
	''' </summary>
	''' <remarks>Specific rtf to plain text sequencess, language and usage guidelines 
	''' as well as other restrictions determine the final construct of the rtf code and text. 
	''' Ultimately, this subroutine determines what is provided to class user.</remarks>
	Public Sub RefreshStructureFormat(ByVal myFont As Font, ByVal myColor As Color, ByVal myKeyColor As Color)
		' A missing font falls back to a 12-point sans-serif font.
		If myFont Is Nothing Then
			myFont = FontUtilities.GetFullStyleSansSerifFont(12)
		End If
		Me.Color = myColor

		' create problem text
		Me.m_labels.Item("problem").Text = Me.m_valueSet.ProblemText
		Me.m_labels.Item("problem").Rtf = RichTextUtilities.TextToRtf(Me.m_valueSet.ProblemText, myFont, myColor)
		Me.m_labels.Item("problem").Font = myFont
		Me.m_labels.Item("problem").Color = myColor
		' Initial dimensions are measured only after text, rtf, font and colour are all set, so
		' the measurement uses the final formatting.
		Me.m_labels.Item("problem").CalculateInitialDimensions()


		' create solution text
		Me.m_labels.Item("solution").Text = Me.m_valueSet.Solution
		' The solution uses the key colour, while the problem uses myColor.
		Me.m_labels.Item("solution").Rtf = RichTextUtilities.TextToRtf(Me.m_valueSet.Solution, myFont, myKeyColor)
		Me.m_labels.Item("solution").Font = myFont
		Me.m_labels.Item("solution").Color = myKeyColor
		Me.m_labels.Item("solution").CalculateInitialDimensions()

	End Sub


	''' <summary>
	''' Calculates dimensions of exercise and adjusts component structure of Exercise object
	''' </summary>
	''' <remarks>Dimension values depend on component structure. So the component structure 
	''' is assumed to be valid at this point</remarks>
	Public Overrides Sub CalculateDimensions()

		' calculate dimensions
		Me.CalculateInnerWidthHorizontal()
		Me.CalculateInnerHeightHorizontal()

	End Sub

	''' <summary>
	''' Resizes the width of the Exercise object, calculates all dimensions and adjusts the component structure
	''' </summary>
	''' <param name="newWidth">The integer value representing the new width of the Exercise object</param>
	''' <remarks>When columnation is used or certain methods that change column width, this logic 
	''' is called. This logic adjusts the Exercise's component structure and recalculates all 
	''' dimensional properties of the Exercise object</remarks>
	Public Overrides Sub ReCalculateDimensions(ByVal newWidth As Integer)

		' The numbering area is taken off the new width. For example, 400 - 30 = 370 for the
		' labels.
		Dim structureWidth As Integer

		' calculate structure width
		structureWidth = newWidth - Me.ExerciseNumberingAreaWidth

		' set width properties
		Me.m_labels.Item("problem").Width = structureWidth
		Me.m_labels.Item("solution").Width = structureWidth

		' create rich text lines
		Me.m_labels.Item("problem").CreateRichTextLines(structureWidth, False, False, True, 5)
		Me.m_labels.Item("solution").CreateRichTextLines(structureWidth, False, True, True, 5)


		' recalculate dimensions
		Me.CalculateInnerWidthHorizontal()
		' Dimensions are recalculated after the lines are rebuilt at the new width.
		Me.CalculateInnerHeightHorizontal()

	End Sub

	''' <summary>
	''' Calulates inner width values of exercise in horizontal orientation
	''' </summary>
	''' <remarks>Inner width value depends on component structure. So the component structure 
	''' is assumed to be valid at this point</remarks>
	Private Sub CalculateInnerWidthHorizontal()

		' declare local variable
		Dim structureWidth As Integer

		' create structure with dimension to force calculation
		structureWidth = Me.m_labels.Item("problem").Width

		' calculate inner width
		Me.InnerWidth = structureWidth
		' Adds back the numbering area that ReCalculateDimensions subtracted.
		Me.OuterWidth = structureWidth + Me.ExerciseNumberingAreaWidth

	End Sub

	''' <summary>
	''' Calculates inner height values of structure objet in horizontal orientation
	''' </summary>
	''' <remarks>Inner height value depends on component structure. So the </remarks>
	Private Sub CalculateInnerHeightHorizontal()

		' add problem height
		Me.InnerHeight = Me.m_labels.Item("problem").Height

		' add solution height
		Me.InnerHeight += 10
		' The solution height always counts, even though Draw shows the solution only on the key.
		' Because of this, the student sheet and the key have the same layout. The 10-unit gap
		' must match the offset in SetLocationTop.
		Me.InnerHeight += Me.m_labels.Item("solution").Height


		' add answer line height
		If Me.m_answerLine.Visible Then
			' Room for the answer line, which sits 1.2 times the solution height below the
			' solution top. For example, a line width of 2 and a solution height of 50 add 2 + 10
			' = 12.
			Me.InnerHeight += Me.m_answerLine.Width + CInt(Me.m_labels.Item("solution").Height * 0.2)
		End If

	End Sub

	''' <summary>
	''' Calculates width of solution in order to properly align the main text of each problem in columns
	''' </summary>
	''' <returns>The integer value representing the aggregate width of answer-related components</returns>
	''' <remarks>This logic calculates the width of the solution component for purposes of 
	'''them properly columnated vertically</remarks>
	Public Overrides Function AcquireAnswerLabelWidth() As Integer

		' the solution width
		Return Me.m_labels.Item("solution").Width

	End Function

	''' <summary>
	''' Sets the left position of Exercise object
	''' </summary>
	''' <param name="left">The integer value representing the left of the Exercise</param>
	''' <param name="columnWidth">The integer value representing the width of the column</param>
	''' <remarks>This logic calculates the width of the solution component for purposes of 
	''' them properly columnated vertically</remarks>
	Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

		' call base method
		MyBase.SetLocationLeft(left, columnWidth)

		' declare local variables
		Dim structureLeft As Integer

		' establish left of exercise number area
		structureLeft = left + Me.ExerciseNumberingAreaWidth


		' define properties for main elements
		Me.m_labels.Item("problem").SetLocationLeft(structureLeft)
		Me.m_labels.Item("solution").SetLocationLeft(structureLeft)

		' define properties for answer line
		Me.m_answerLine.X1 = Me.m_labels.Item("solution").Left
		' The line starts at the solution's left edge and spans the column less the numbering
		' area. For example, left 100, column 400 and numbering 30 give X2 = 470.
		Me.m_answerLine.X2 = Me.m_labels.Item("solution").Left + columnWidth - Me.ExerciseNumberingAreaWidth

	End Sub

	''' <summary>
	''' Sets the top position of Exercise object
	''' </summary>
	''' <param name="top">The integer value representing the top of the Exercise</param>
	''' <remarks>This logic calculates the top of key components for purposes of 
	'''them properly columnated horizontally and keyLines properly vertically</remarks>
	Public Overrides Sub SetLocationTop(ByVal top As Integer)

		' call base method
		MyBase.SetLocationTop(top)


		' define properties for main elements
		Me.m_labels.Item("problem").SetLocationTop(top)
		' Same 10-unit gap between problem and solution as used in CalculateInnerHeightHorizontal.
		Me.m_labels.Item("solution").SetLocationTop(top + Me.m_labels.Item("problem").Height + 10)

		' define properties for answer line
		Me.m_answerLine.Y1 = Me.m_labels.Item("solution").Top + CInt(Me.m_labels.Item("solution").Height * 1.2)
		' Y1 and Y2 are equal, so the line is horizontal. For example, solution top 200 and height
		' 50 give 260.
		Me.m_answerLine.Y2 = Me.m_labels.Item("solution").Top + CInt(Me.m_labels.Item("solution").Height * 1.2)

	End Sub

#End Region

#End Region


#Region "Key Utility Methods"
	''' <summary>
	''' Alters key-related properties prior to creating the key
	''' </summary>
	''' <param name="keyColor"></param>
	''' <remarks></remarks>
	Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)

		' Only the solution changes colour; the problem keeps its own colour.
		Me.m_labels.Item("solution").Color = keyColor

	End Sub
#End Region


#Region "Utility Methods"
	Public Overrides Function Edit() As Boolean

		Utilities.ShowNoEditorMessage()


		' False tells the caller nothing was edited.
		Return False

	End Function

	Public Overrides Function AcquireStringSolution() As String

		Return FractionUtilities.StripBracesAndSpacingMarker(m_valueSet.Solution)

	End Function

	Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)

		' CalculateInnerHeightHorizontal reads Visible and Width, so set these options before
		' calculating dimensions.
		Me.m_answerLine.Visible = answerLineOptions.MyAnswerLineVisibility
		Me.m_answerLine.Color = answerLineOptions.MyAnswerLineColor
		Me.m_answerLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
		Me.m_answerLine.Width = answerLineOptions.MyAnswerLineWidth

	End Sub

	Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

		' call base method
		MyBase.AdjustLocationLeft(leftAdjustment)

		' adjust component properties
		For Each label As XRichLabel In Me.m_labels
			' Labels and answer line move by the same amount, which keeps their relative layout.
			label.AdjustLocationLeft(leftAdjustment)
		Next

		' adjust line properties
		Me.m_answerLine.X1 += leftAdjustment
		Me.m_answerLine.X2 += leftAdjustment

	End Sub

	Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)

		' call base method
		MyBase.AdjustLocationTop(topAdjustment)

		' adjust component properties
		For Each label As XRichLabel In Me.m_labels
			' Vertical shifts also apply to both labels and the line together, so the gap and line
			' offset are kept.
			label.AdjustLocationTop(topAdjustment)
		Next

		' adjust line properties
		Me.m_answerLine.Y1 += topAdjustment
		Me.m_answerLine.Y2 += topAdjustment

	End Sub

	''' <summary>
	''' Public methode for cloning ProblemsDivisionExercise
	''' </summary>
	''' <returns>ProblemsDivisionExercise</returns>
	Public Overrides Function Clone() As Object

		' create new ProblemsDivisionExercise object as a copy of use object
		Dim result As ProblemsDivisionExercise = MyBase.MemberwiseClone

		' clone value set member
		result.m_valueSet = Me.m_valueSet.Clone

		' clone components
		result.m_labels = Me.m_labels.Clone
		result.m_answerLine = Me.m_answerLine.Clone
		' MemberwiseClone shares references, so each reference member is replaced with its own
		' copy. This keeps the clone independent of the original.
		result.ExerciseNumber = Me.ExerciseNumber.Clone

		' return cloned object
		Return result

	End Function

	''' <summary>
	''' Draws the object to a graphics object at a designated offset
	''' </summary>
	''' <param name="graphics"></param>
	''' <param name="offsetLeft"></param>
	''' <param name="offsetTop"></param>
	''' <remarks></remarks>
	Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

		' set numbering
		Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

		' draw main part
		For Each label As XRichLabel In Me.m_labels
			' The solution is drawn only for the key. Other labels are always drawn.
			If label.Key = "solution" Then
				If drawKey Then
					label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
				End If
			Else
				label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
			End If
		Next

		' draw answer line
		If Me.m_answerLine.Visible Then
			' The answer line is drawn on both the student sheet and the key.
			Me.m_answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
		End If

	End Sub

	Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter

		' do not write anything for now
		Return Nothing

	End Function

#End Region


End Class
End Namespace
