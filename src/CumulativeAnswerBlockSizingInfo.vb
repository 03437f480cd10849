''' <summary>
''' used to determine how to layout answer blocks on the answer banks
''' </summary>
''' <remarks>
''' Originally this was created for Calculated worksheets. But notice that the properties are not restricted
''' to that usage. It is hoped they have broader applicability.
''' </remarks>
Public Class CumulativeAnswerBlockSizingInfo

#Region "Private Variables"

	''' <summary>
	''' A plain value holder. No method here reads or combines these fields, so what they mean is up
	''' to the callers.
	''' </summary>
	Private _originalWidth As Integer
	Private _originalHeight As Integer
	Private _isDefaultReducedWidth As Boolean
	Private _reducedWidth As Integer
	Private _isOriginalImage As Boolean

#End Region


#Region "Public Properties"

	Public Property OriginalWidth() As Integer
		Get
			Return _originalWidth
		End Get
		Set(value As Integer)
			_originalWidth = value
		End Set
	End Property

	Public Property OriginalHeight() As Integer
		Get
			Return _originalHeight
		End Get
		Set(value As Integer)
			_originalHeight = value
		End Set
	End Property

	Public Property IsDefaultReducedWidth() As Boolean
		Get
			Return _isDefaultReducedWidth
		End Get
		Set(value As Boolean)
			_isDefaultReducedWidth = value
		End Set
	End Property

	Public Property ReducedWidth() As Integer
		Get
			Return _reducedWidth
		End Get
		Set(value As Integer)
			_reducedWidth = value
		End Set
	End Property

	Public Property IsOriginalImage() As Boolean
		Get
			Return _isOriginalImage
		End Get
		Set(value As Boolean)
			_isOriginalImage = value
		End Set
	End Property

#End Region


#Region "Constructors"

	''' <summary>
	''' Stores all five values exactly as given. Nothing checks that sizes are positive or that the
	''' reduced width is below the original. originalImage is False when left out.
	''' </summary>
	Public Sub New(ByVal myWidth As Integer, ByVal myHeight As Integer, ByVal isDefault As Boolean, ByVal myReducedWidth As Integer, Optional ByVal originalImage As Boolean = False)
		OriginalWidth = myWidth
		OriginalHeight = myHeight
		IsDefaultReducedWidth = isDefault
		ReducedWidth = myReducedWidth
		IsOriginalImage = originalImage
	End Sub

#End Region


End Class
