' Holds one piece of a parsed algebra expression: its component type, the types of its neighbours,
' its raw, pattern and display text, group and level numbers, and a nested collection of child
' components, so a parse can be kept as a tree. The class only holds data. Values are set through
' the properties or the two-argument constructor, and cloning copies every field in one step.
Namespace Algebra
	
	
	Public Class ParseComponent
		Implements System.ICloneable

#Region "Data Members"

        Private _parseType As AlgebraComponentTypeEnumeration
        Private _leadingComponent As AlgebraComponentTypeEnumeration
        Private _followingComponent As AlgebraComponentTypeEnumeration
		Private _symbol As Boolean
		''' <summary>
		''' The text fields start as empty strings rather than Nothing, so a component built with
		''' the parameterless constructor can be read without null checks. The two-argument
		''' constructor overwrites only Value.
		''' </summary>
		Private _value As String = String.Empty
        Private _patternValue As String = String.Empty
        Private _displayValue As String = String.Empty
		Private _group As Integer
        Private _level As Integer
        ''' <summary>
        ''' Each instance gets its own empty child collection when it is constructed. The setter
        ''' lets callers swap in a different collection, and after that the old one is no longer
        ''' referenced here.
        ''' </summary>
        Private _parseComponents As New MyCollections.TCollection(Of ParseComponent)

#End Region

#Region "Properties"

        Public Property ParseType As AlgebraComponentTypeEnumeration
            Get
                Return Me._parseType
            End Get
            Set(ByVal Value As AlgebraComponentTypeEnumeration)
                Me._parseType = Value
            End Set
        End Property
        Public Property LeadingComponent As AlgebraComponentTypeEnumeration
			Get
				Return Me._leadingComponent
			End Get
            Set(value As AlgebraComponentTypeEnumeration)
                Me._leadingComponent = value
            End Set
        End Property
        Public Property FollowingComponent As AlgebraComponentTypeEnumeration
            Get
                Return Me._followingComponent
            End Get
            Set(value As AlgebraComponentTypeEnumeration)
                Me._followingComponent = value
            End Set
        End Property
        Public Property Symbol() As Boolean
			Get
				Return Me._symbol
			End Get
			Set(ByVal Value As Boolean)
				Me._symbol = Value
			End Set
		End Property
        Public Property Value() As String
			Get
				Return Me._value
			End Get
			Set(ByVal Value As String)
				Me._value = Value
			End Set
		End Property
        Public Property PatternValue() As String
            Get
                Return Me._patternValue
            End Get
            Set(ByVal value As String)
                Me._patternValue = value
            End Set
        End Property
        Public Property DisplayValue() As String
            Get
                Return Me._displayValue
            End Get
            Set(ByVal value As String)
                Me._displayValue = value
            End Set
        End Property
        Public Property Group As Integer
			Get
				Return Me._group
			End Get
			Set(ByVal Value As Integer)
				Me._group = Value
			End Set
		End Property
        Public Property Level As Integer
            Get
                Return Me._level
            End Get
            Set(value As Integer)
                Me._level = value
            End Set
        End Property
        Public Property ParseComponents As MyCollections.TCollection(Of ParseComponent)
            Get
                Return Me._parseComponents
            End Get
            Set(value As MyCollections.TCollection(Of ParseComponent))
                Me._parseComponents = value
            End Set
        End Property

#End Region

#Region "Constructors"

        Public Sub New()
        End Sub
        ''' <summary>
        ''' Sets only the type and the raw text. Every other field keeps its default: neighbour
        ''' types at the enumeration's zero value, group and level at 0, and empty strings.
        ''' </summary>
        Public Sub New(ByVal type As AlgebraComponentTypeEnumeration, ByVal value As String)
            Me.ParseType = type
            Me.Value = value
        End Sub

#End Region

#Region "ICloneable"

        ''' <summary>
        ''' MemberwiseClone makes a shallow copy. The clone's ParseComponents points to the same
        ''' collection object as the original, so children added to one also appear in the other.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return MemberwiseClone()
        End Function

#End Region

	End Class

End Namespace
