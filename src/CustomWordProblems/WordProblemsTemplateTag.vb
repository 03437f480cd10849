' Holds one tag parsed from a word-problem template: its text as written, the key used to look it
' up, its TagTypeEnumeration kind and the values that replace it in the generated text.
Namespace CustomWordProblems
    Public Class WordProblemsTemplateTag
        Private _key As String = String.Empty
        ''' <summary>
        ''' Usually equals Tag. For Number tags parsed from the question it is shortened to the
        ''' five-character "&lt;numX" form plus "&gt;", which formula tags are matched against.
        ''' </summary>
        Public Property Key() As String
            Get
                Return _key
            End Get
            Set(ByVal value As String)
                _key = value
            End Set
        End Property

        Private _tag As String = String.Empty
        ''' <summary>
        ''' The full bracketed text. ProcessQuestion and ProcessAnswer search the templates for
        ''' exactly this text.
        ''' </summary>
        Public Property Tag() As String
            Get
                Return _tag
            End Get
            Set(ByVal value As String)
                _tag = value
            End Set
        End Property

        Private _value As String = String.Empty
        Public Property Value() As String
            Get
                Return _value
            End Get
            Set(ByVal value As String)
                _value = value
            End Set
        End Property

        Private _valueFormatted As String
        ''' <summary>
        ''' Unlike the other strings, this starts as Nothing. ProcessQuestion puts it in place of
        ''' Number tags instead of Value.
        ''' </summary>
        Public Property ValueFormatted() As String
            Get
                Return _valueFormatted
            End Get
            Set(ByVal value As String)
                _valueFormatted = value
            End Set
        End Property

        Private _tagType As TagTypeEnumeration
        Public Property TagType() As TagTypeEnumeration
            Get
                Return _tagType
            End Get
            Set(ByVal value As TagTypeEnumeration)
                _tagType = value
            End Set
        End Property

        Private _nameGender As String = String.Empty
        Public Property NameGender() As String
            Get
                Return _nameGender
            End Get
            Set(ByVal value As String)
                _nameGender = value
            End Set
        End Property
    End Class
End Namespace
