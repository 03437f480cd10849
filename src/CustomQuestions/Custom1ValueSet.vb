' Holds one question-and-answer pair, with text, RTF and an optional picture for each side,
' together with its ItemIndex, and round-trips it through a single XML element. WriteXml stores
' every value as an attribute of a valueSet element, with pictures as Base64 strings. ReadXml
' reads those attributes back and depends on ItemIndex being written first. Clone gives a copy
' whose pictures come from the pictures' own Clone.
Imports System.Globalization

Namespace CustomQuestions
    Public Class Custom1ValueSet
        Implements ICloneable

#Region " Fields "

        ''' <summary>
        ''' Position of this value set. It is written with the invariant culture so the stored
        ''' number does not depend on the machine's regional settings.
        ''' </summary>
        Private _itemIndex As Integer
        Private _questionText As String = String.Empty
        Private _questionRtf As String = String.Empty
        Private _answerText As String = String.Empty
        Private _answerRtf As String = String.Empty
        Private _questionPicture As Components.HqPicture = New Components.HqPicture()
        Private _answerPicture As Components.HqPicture = New Components.HqPicture()

#End Region

#Region " Properties "

        Public Property ItemIndex() As Integer
            Get
                Return _itemIndex
            End Get

            Set(value As Integer)
                _itemIndex = value
            End Set
        End Property

        Public Property QuestionText() As String
            Get
                Return _questionText
            End Get

            Set(value As String)
                _questionText = value
            End Set
        End Property

        Public Property QuestionRtf() As String
            Get
                Return _questionRtf
            End Get

            Set(value As String)
                _questionRtf = value
            End Set
        End Property

        Public Property AnswerText() As String
            Get
                Return _answerText
            End Get

            Set(value As String)
                _answerText = value
            End Set
        End Property

        Public Property AnswerRtf() As String
            Get
                Return _answerRtf
            End Get

            Set(value As String)
                _answerRtf = value
            End Set
        End Property

        Public Property QuestionPicture() As Components.HqPicture
            Get
                Return _questionPicture
            End Get

            Set(value As Components.HqPicture)
                _questionPicture = value
            End Set
        End Property

        Public Property AnswerPicture() As Components.HqPicture
            Get
                Return _answerPicture
            End Get

            Set(value As Components.HqPicture)
                _answerPicture = value
            End Set
        End Property

#End Region

#Region " Methods "

        ''' <summary>
        ''' Does nothing when writer is Nothing and returns the same writer either way, so calls can
        ''' be chained. Attribute order matters: ItemIndex must come first because ReadXml takes the
        ''' first attribute as the index without checking its name.
        ''' </summary>
        Public Function WriteXml(writer As Xml.XmlWriter) As Xml.XmlWriter
            If writer IsNot Nothing Then
                writer.WriteStartElement("valueSet")
                writer.WriteAttributeString("ItemIndex", ItemIndex.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("QuestionText", QuestionText)
                writer.WriteAttributeString("AnswerText", AnswerText)
                writer.WriteAttributeString("QuestionRtf", QuestionRtf)
                writer.WriteAttributeString("AnswerRtf", AnswerRtf)

                ' A picture attribute is omitted when there is no image, so on reading that
                ' picture is left as it already was.
                If QuestionPicture.Image IsNot Nothing Then
                    writer.WriteAttributeString("QuestionPicture", ImageUtilities.ImageToBase64String(QuestionPicture.Image))
                End If

                If AnswerPicture.Image IsNot Nothing Then
                    writer.WriteAttributeString("AnswerPicture", ImageUtilities.ImageToBase64String(AnswerPicture.Image))
                End If

                writer.WriteEndElement()
            End If

            Return writer
        End Function

        ''' <summary>
        ''' Expects iterator.Current on a valueSet element as written by WriteXml. A Nothing
        ''' iterator leaves every value unchanged.
        ''' </summary>
        Public Sub ReadXml(iterator As Xml.XPath.XPathNodeIterator)
            If iterator IsNot Nothing Then
                iterator.Current.MoveToFirstAttribute()
                ' Whatever the first attribute's name is, its value is parsed as the index.
                ItemIndex = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

                Do While iterator.Current.MoveToNextAttribute()
                    ' Names are compared after lower-casing both sides, so QUESTIONTEXT and
                    ' questiontext both match. Unknown attributes, and any later ItemIndex
                    ' attribute, fall through with no effect.
                    Select Case iterator.Current.Name.ToLowerInvariant
                        Case "QuestionText".ToLowerInvariant
                            QuestionText = iterator.Current.Value

                        Case "AnswerText".ToLowerInvariant
                            AnswerText = iterator.Current.Value

                        Case "QuestionRtf".ToLowerInvariant
                            QuestionRtf = iterator.Current.Value

                        Case "AnswerRtf".ToLowerInvariant
                            AnswerRtf = iterator.Current.Value

                        Case "QuestionPicture".ToLowerInvariant
                            QuestionPicture.Image = ImageUtilities.ImageFromBase64String(iterator.Current.Value)
                            ' Display dimensions are recomputed only after the decoded image is in
                            ' place.
                            QuestionPicture.SetImageDisplayDimensions()

                        Case "AnswerPicture".ToLowerInvariant
                            AnswerPicture.Image = ImageUtilities.ImageFromBase64String(iterator.Current.Value)
                            AnswerPicture.SetImageDisplayDimensions()

                    End Select
                Loop
            End If
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            ' MemberwiseClone copies the index and the immutable strings. The two picture
            ' references would otherwise be shared with the original, so each is replaced by its
            ' picture's Clone result.
            Dim copy As Custom1ValueSet = CType(Me.MemberwiseClone(), Custom1ValueSet)
            copy.QuestionPicture = CType(QuestionPicture.Clone(), Components.HqPicture)
            copy.AnswerPicture = CType(AnswerPicture.Clone(), Components.HqPicture)
            Return copy
        End Function

#End Region

    End Class
End Namespace
