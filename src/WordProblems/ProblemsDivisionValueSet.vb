' Holds the inputs and generated text for one word problem: three integers, a template, object
' words, person names and a number format. CreateQuestion passes these inputs to
' ProblemsDivisionUtilities and stores the returned Solution and ProblemText, so every input
' should be set before it is called. WriteXml and ReadXml save and restore only ProblemText and
' Solution, so a value set read back from XML carries no numbers, names or template. Clone gives
' an independent copy that can be changed through its setters.
Imports System.Xml.XPath

Namespace WordProblems
    Public Class ProblemsDivisionValueSet
        Implements ICloneable

        ''' <summary>
        ''' The class does not check that Value1, Value2 and Result agree with one another;
        ''' CreateQuestion passes them on exactly as they were set.
        ''' </summary>
        Private _value1 As Integer
        Private _value2 As Integer
        Private _result As Integer
        ''' <summary>
        ''' ProblemText and Solution are outputs of CreateQuestion and are the only fields that the
        ''' XML methods write or read.
        ''' </summary>
        Private _problemText As String = String.Empty
        Private _problemTemplate As String = String.Empty
        Private _solution As String = String.Empty
        Private _singularObject As String = String.Empty
        Private _pluralObject As String = String.Empty
        Private _name1 As String = String.Empty
        Private _name2 As String = String.Empty
        Private _nameMale1 As String = String.Empty
        Private _nameMale2 As String = String.Empty
        Private _nameFemale1 As String = String.Empty
        Private _nameFemale2 As String = String.Empty
        ''' <summary>
        ''' This default applies unless a caller sets NumberFormat; the format goes only to
        ''' GetProblemText, not to GetSolution.
        ''' </summary>
        Private _numberFormat As NumberFormatType = NumberFormatType.NumbersLessThanTenAsWords

        Public Property Value1 As Integer
            Get
                Return _value1
            End Get
            Set(ByVal value As Integer)
                _value1 = value
            End Set
        End Property

        Public Property Value2 As Integer
            Get
                Return _value2
            End Get
            Set(ByVal value As Integer)
                _value2 = value
            End Set
        End Property

        Public Property Result As Integer
            Get
                Return _result
            End Get
            Set(ByVal value As Integer)
                _result = value
            End Set
        End Property

        Public Property ProblemText As String
            Get
                Return _problemText
            End Get
            Set(ByVal value As String)
                _problemText = value
            End Set
        End Property

        Public Property ProblemTemplate As String
            Get
                Return _problemTemplate
            End Get
            Set(ByVal value As String)
                _problemTemplate = value
            End Set
        End Property

        Public Property Solution As String
            Get
                Return _solution
            End Get
            Set(ByVal value As String)
                _solution = value
            End Set
        End Property

        Public Property SingularObject As String
            Get
                Return _singularObject
            End Get
            Set(ByVal value As String)
                _singularObject = value
            End Set
        End Property

        Public Property PluralObject As String
            Get
                Return _pluralObject
            End Get
            Set(ByVal value As String)
                _pluralObject = value
            End Set
        End Property

        Public Property Name1 As String
            Get
                Return _name1
            End Get
            Set(ByVal value As String)
                _name1 = value
            End Set
        End Property

        Public Property Name2 As String
            Get
                Return _name2
            End Get
            Set(ByVal value As String)
                _name2 = value
            End Set
        End Property

        Public Property NameMale1 As String
            Get
                Return _nameMale1
            End Get
            Set(ByVal value As String)
                _nameMale1 = value
            End Set
        End Property

        Public Property NameMale2 As String
            Get
                Return _nameMale2
            End Get
            Set(ByVal value As String)
                _nameMale2 = value
            End Set
        End Property

        Public Property NameFemale1 As String
            Get
                Return _nameFemale1
            End Get
            Set(ByVal value As String)
                _nameFemale1 = value
            End Set
        End Property

        Public Property NameFemale2 As String
            Get
                Return _nameFemale2
            End Get
            Set(ByVal value As String)
                _nameFemale2 = value
            End Set
        End Property

        Public Property NumberFormat As NumberFormatType
            Get
                Return _numberFormat
            End Get
            Set(ByVal value As NumberFormatType)
                _numberFormat = value
            End Set
        End Property

        ''' <summary>
        ''' Each call overwrites both outputs. Solution is built first, from the template and the
        ''' three numbers only, and ProblemText second, from every input. Any input still at its
        ''' default is passed as an empty string or zero.
        ''' </summary>
        Public Sub CreateQuestion()
            Me.Solution = ProblemsDivisionUtilities.GetSolution(Me.ProblemTemplate, Me.Value1, Me.Value2, Me.Result)
            Me.ProblemText = ProblemsDivisionUtilities.GetProblemText(Me.Value1, Me.Value2, Me.Result, Me.ProblemTemplate, Me.Name1, Me.Name2, Me.NameMale1, Me.NameMale2, Me.NameFemale1, Me.NameFemale2, Me.SingularObject, Me.PluralObject, Me.NumberFormat)
        End Sub

        ''' <summary>
        ''' Writes one valueSet element with two attributes and no children. A Nothing writer is
        ''' returned untouched and nothing is written; otherwise the same writer is returned so
        ''' calls can be chained.
        ''' </summary>
        Public Function WriteXml(writer As Xml.XmlWriter) As Xml.XmlWriter
            If writer IsNot Nothing Then
                writer.WriteStartElement("valueSet")
                writer.WriteAttributeString("problemText", Me.ProblemText)
                writer.WriteAttributeString("solution", Me.Solution)
                writer.WriteEndElement()
            End If
            Return writer
        End Function

        ''' <summary>
        ''' Expects iterator.Current to be on a valueSet element and reads that element's attributes
        ''' by moving the navigator onto them. The result of MoveToFirstAttribute is not checked.
        ''' When there are no attributes, Current keeps the element's name, which matches neither
        ''' case, and the loop below ends at once.
        ''' </summary>
        Public Sub ReadXml(iterator As XPathNodeIterator)
            If iterator IsNot Nothing Then
                ' Process current
                iterator.Current.MoveToFirstAttribute()
                ' Both sides are lowered before comparison, so "problemText", "ProblemText" and
                ' "PROBLEMTEXT" all match. Any other attribute name is skipped.
                Select Case iterator.Current.Name.ToLowerInvariant
                    Case "problemText".ToLowerInvariant
                        Me.ProblemText = iterator.Current.Value
                    Case "solution".ToLowerInvariant
                        Me.Solution = iterator.Current.Value
                End Select

                ' Process attributes
                Do While iterator.Current.MoveToNextAttribute
                    Select Case iterator.Current.Name.ToLowerInvariant
                        Case "problemText".ToLowerInvariant
                            Me.ProblemText = iterator.Current.Value
                        Case "solution".ToLowerInvariant
                            Me.Solution = iterator.Current.Value
                    End Select
                Loop
            End If
        End Sub

        ''' <summary>
        ''' MemberwiseClone makes a shallow copy. Every field is an Integer, an immutable String or
        ''' an enum, so setting a property on the clone leaves the original unchanged.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Return Me.MemberwiseClone
        End Function
    End Class

End Namespace
