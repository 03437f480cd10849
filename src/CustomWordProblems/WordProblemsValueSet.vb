' Holds the generated question, answer and solution texts of one word problem, together with a
' number format. The three texts travel to and from XML as attributes of a single valueSet
' element. WordProblemsExercise shows QuestionText and AnswerText in its labels and returns
' SolutionValue as its string solution.
Option Explicit On
Option Infer On
Imports System.Xml.XPath

Namespace CustomWordProblems
Public Class WordProblemsValueSet
    Implements ICloneable

#Region "Member Variables"

    Private _questionText As String = String.Empty
    Private _answerText As String = String.Empty
    Private _solutionValue As String = String.Empty
    ''' <summary>
    ''' WriteXml and ReadXml do not handle this field, so a set loaded from XML keeps this default.
    ''' </summary>
    Private _numberFormat As WordProblems.NumberFormatType = WordProblems.NumberFormatType.NumbersLessThanTenAsWords

#End Region


#Region "Public Properties"

    Public Property QuestionText() As String
        Get
            Return Me._questionText
        End Get
        Set(ByVal value As String)
            Me._questionText = value
        End Set
    End Property

    Public Property AnswerText() As String
        Get
            Return Me._answerText
        End Get
        Set(ByVal value As String)
            Me._answerText = value
        End Set
    End Property

    Public Property SolutionValue() As String
        Get
            Return Me._solutionValue
        End Get
        Set(ByVal value As String)
            Me._solutionValue = value
        End Set
    End Property

    Public Property NumberFormat() As WordProblems.NumberFormatType
        Get
            Return _numberFormat
        End Get
        Set(value As WordProblems.NumberFormatType)
            _numberFormat = value
        End Set
    End Property

#End Region

#Region "Public Functions"

    ''' <summary>
    ''' A Nothing writer is returned with nothing written; otherwise one element is written and the
    ''' same writer is returned, so calls can be chained.
    ''' </summary>
    Public Function WriteXml(ByVal writer As Xml.XmlWriter) As Xml.XmlWriter

        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("questionText", Me.QuestionText)
            writer.WriteAttributeString("answerText", Me.AnswerText)
            writer.WriteAttributeString("solutionValue", Me.SolutionValue)
            writer.WriteEndElement()
        End If

        Return writer
    End Function

    ''' <summary>
    ''' Expects Current to be on the valueSet element, and leaves it on the last attribute. Names
    ''' are matched case-insensitively, unknown attributes are ignored, and absent ones keep their
    ''' earlier values.
    ''' </summary>
    Public Sub ReadXml(ByVal myIterator As XPathNodeIterator)
        If myIterator Is Nothing Then Return
        ' MoveToFirstAttribute already lands on an attribute, so that attribute is handled here
        ' before the loop visits the rest.
        myIterator.Current.MoveToFirstAttribute()

        Select Case myIterator.Current.Name.ToLowerInvariant
            Case "questionText".ToLowerInvariant
                Me.QuestionText = myIterator.Current.Value
            Case "answerText".ToLowerInvariant
                Me.AnswerText = myIterator.Current.Value
            Case "solutionValue".ToLowerInvariant
                Me.SolutionValue = myIterator.Current.Value
        End Select

        While myIterator.Current.MoveToNextAttribute()
            Select Case myIterator.Current.Name.ToLowerInvariant
                Case "questionText".ToLowerInvariant
                    Me.QuestionText = myIterator.Current.Value
                Case "answerText".ToLowerInvariant
                    Me.AnswerText = myIterator.Current.Value
                Case "solutionValue".ToLowerInvariant
                    Me.SolutionValue = myIterator.Current.Value
            End Select
        End While
    End Sub

#End Region

    ''' <summary>
    ''' Every field is a String or an enum value, so the memberwise copy shares no mutable state
    ''' with the original.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone
    End Function
End Class
End Namespace
