' Defines a custom question with question and answer text, RTF, pictures and an Active flag, plus
' a small CustomObject holding an index with singular and plural strings. The Update methods keep
' the RTF in step with the plain text by rebuilding it from the stored RTF and text with a new
' font or color. WriteXml emits a CustomQuestion element with three children: the property block,
' then the question picture, then the answer picture. ReadXml walks those children in that same
' order, so both methods must change together.
Option Explicit On
Option Strict On

Imports ZallaLor.MathResourceStudio7.Utility

Namespace CustomQuestions
    Public Class CustomQuestion
        Implements ICloneable, IWriteRead

#Region " Fields "

        Private _index As Integer
        Private _questionText As String = String.Empty
        Private _questionRtf As String = String.Empty
        Private _answerText As String = String.Empty
        Private _answerRtf As String = String.Empty
        ''' <summary>
        ''' Defaults to False. The sample questions in Custom1Utilities set it to True.
        ''' </summary>
        Private _active As Boolean
        Private _questionPicture As Components.HqPicture = New Components.HqPicture()
        Private _answerPicture As Components.HqPicture = New Components.HqPicture()

#End Region

#Region " Properties "

        <ComponentModel.Browsable(True)>
        Public Property Index() As Integer
            Get
                Return _index
            End Get

            Set(value As Integer)
                _index = value
            End Set
        End Property

        <ComponentModel.Browsable(True)>
        Public Property QuestionText() As String
            Get
                Return _questionText
            End Get

            Set(value As String)
                _questionText = value
            End Set
        End Property

        <ComponentModel.Browsable(True)>
        Public Property QuestionRtf() As String
            Get
                Return _questionRtf
            End Get

            Set(value As String)
                _questionRtf = value
            End Set
        End Property

        <ComponentModel.Browsable(True)>
        Public Property AnswerText() As String
            Get
                Return _answerText
            End Get

            Set(value As String)
                _answerText = value
            End Set
        End Property

        <ComponentModel.Browsable(True)>
        Public Property AnswerRtf() As String
            Get
                Return _answerRtf
            End Get

            Set(value As String)
                _answerRtf = value
            End Set
        End Property

        <ComponentModel.Browsable(True)>
        Public Property Active() As Boolean
            Get
                Return _active
            End Get

            Set(value As Boolean)
                _active = value
            End Set
        End Property

        <ComponentModel.Browsable(True)>
        Public Property QuestionPicture() As Components.HqPicture
            Get
                Return _questionPicture
            End Get

            Set(value As Components.HqPicture)
                _questionPicture = value
            End Set
        End Property

        <ComponentModel.Browsable(True)>
        Public Property AnswerPicture() As Components.HqPicture
            Get
                Return _answerPicture
            End Get

            Set(value As Components.HqPicture)
                _answerPicture = value
            End Set
        End Property
#End Region

#Region " Text and Rtf "

        ''' <summary>
        ''' Font changes apply to both the question RTF and the answer RTF. Color changes are split:
        ''' UpdateColor touches only the question and UpdateKeyColor only the answer, matching how
        ''' the default questions color their answers with the key color.
        ''' </summary>
        Public Sub UpdateFont(newFont As Font)
            QuestionRtf = RichTextUtilities.UpdateFont(QuestionRtf, QuestionText, newFont)
            AnswerRtf = RichTextUtilities.UpdateFont(AnswerRtf, AnswerText, newFont)
        End Sub

        Public Sub UpdateColor(newColor As Color)
            QuestionRtf = RichTextUtilities.UpdateColor(QuestionRtf, QuestionText, newColor)
        End Sub

        Public Sub UpdateKeyColor(newColor As Color)
            AnswerRtf = RichTextUtilities.UpdateColor(AnswerRtf, AnswerText, newColor)
        End Sub

#End Region

#Region " Methods "

        Function Clone() As Object Implements ICloneable.Clone
            ' Strings and the Index and Active values come across with MemberwiseClone. The
            ' picture references are then replaced by each picture's Clone result, so the copy
            ' does not keep the original's picture references.
            Dim copy As CustomQuestion = CType(Me.MemberwiseClone(), CustomQuestion)
            copy.QuestionPicture = CType(QuestionPicture.Clone(), Components.HqPicture)
            copy.AnswerPicture = CType(AnswerPicture.Clone(), Components.HqPicture)
            Return copy
        End Function

        ''' <summary>
        ''' Reads the children of the current element by position, not by name: first the
        ''' properties, then QuestionPicture, then AnswerPicture. A Nothing iterator leaves the
        ''' question unchanged.
        ''' </summary>
        Public Sub ReadXml(myIterator As Xml.XPath.XPathNodeIterator) Implements IWriteRead.ReadXml
            If myIterator IsNot Nothing Then
                Dim myChildIterator As Xml.XPath.XPathNodeIterator = myIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

                myChildIterator.MoveNext()
                XmlUtilities.ReadProperties(myChildIterator, Me)

                myChildIterator.MoveNext()
                QuestionPicture.ReadXml(myChildIterator)

                myChildIterator.MoveNext()
                AnswerPicture.ReadXml(myChildIterator)
            End If
        End Sub

        Public Function WriteXml(myWriter As Xml.XmlWriter) As Xml.XmlWriter Implements IWriteRead.WriteXml
            If myWriter IsNot Nothing Then
                ' Write custom question properties to XML.
                myWriter.WriteStartElement("CustomQuestion")
                ' The properties go into a child element under the name Options, which ReadXml
                ' later reads as its first child.
                myWriter = XmlUtilities.WriteProperties(myWriter, Me, "Options")
                myWriter = QuestionPicture.WriteXml(myWriter)
                myWriter = AnswerPicture.WriteXml(myWriter)
                ' Closes CustomQuestion after both pictures, so the pictures are its second and
                ' third children.
                myWriter.WriteEndElement()
            End If

            ' The same writer is returned so callers can chain further writes. When it is Nothing,
            ' nothing is written.
            Return myWriter
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Holds an index and a pair of singular and plural strings.
    ''' </summary>
    Public Class CustomObject
        Implements ICloneable

#Region " Fields "

        Private _index As Integer
        Private _singular As String = String.Empty
        Private _plural As String = String.Empty

#End Region

#Region " Properties "

        Public Property Index() As Integer
            Get
                Return _index
            End Get

            Set(value As Integer)
                _index = value
            End Set
        End Property

        Public Property Singular() As String
            Get
                Return _singular
            End Get

            Set(value As String)
                _singular = value
            End Set
        End Property

        Public Property Plural() As String
            Get
                Return _plural
            End Get

            Set(value As String)
                _plural = value
            End Set
        End Property

#End Region

#Region " Methods "

        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' A memberwise copy is enough here. The fields are one Integer and two immutable
            ' strings, so the copy shares nothing that can change.
            Return Me.MemberwiseClone()
        End Function

#End Region

    End Class
End Namespace
