Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.MyCollections

Namespace CustomQuestions
    ''' <summary>Picture alignments of a custom question, as Custom1Exercise compares them.</summary>
    Public Module Custom1EnumLib
        Public Enum PictureAlignment
            Below = 0
            Inline = 1
            Right = 2
        End Enum
    End Module

    ''' <summary>
    ''' Edits the custom questions (active, question and answer text) and opens or saves them as a
    ''' custom question collection file. Pictures of existing questions are kept.
    ''' </summary>
    Public Class Custom1QuestionEditor
        Inherits WordProblems.GridListEditor

        ''' <summary>
        ''' Font and colours kept for GridToList, which rebuilds each question's and answer's RTF
        ''' from plain text. The question text uses _color and the answer text uses _keyColor.
        ''' </summary>
        Private ReadOnly _font As Font
        Private ReadOnly _color As Color
        Private ReadOnly _keyColor As Color

        ''' <summary>
        ''' GridToList and ReadList replace this collection with a new one rather than changing it
        ''' in place. Callers must read the property after editing, not keep the collection they
        ''' passed in.
        ''' </summary>
        Public Property CustomQuestions As TCollection(Of CustomQuestion)

        Public Sub New(ByVal questions As TCollection(Of CustomQuestion), ByVal filePath As String, ByVal questionFont As Font, ByVal questionColor As Color, ByVal keyColor As Color)
            MyBase.New(filePath)
            CustomQuestions = questions
            _font = questionFont
            _color = questionColor
            _keyColor = keyColor
        End Sub

        Protected Overrides ReadOnly Property Caption As String
            Get
                Return "Custom Questions"
            End Get
        End Property
        Protected Overrides ReadOnly Property FileType As String
            Get
                Return "CustomQuestionCollection"
            End Get
        End Property
        Protected Overrides ReadOnly Property ListName As String
            Get
                Return "CustomQuestions"
            End Get
        End Property

        ''' <summary>
        ''' The column names are the keys GridToList uses in row.Cells(...), so renaming a column
        ''' here means changing it there too.
        ''' </summary>
        Protected Overrides Sub SetUpColumns()
            AddCheckColumn("Active", "Active")
            AddTextColumn("Question", "Question", 60)
            AddTextColumn("Answer", "Answer", 28)
        End Sub

        Protected Overrides Sub ListToGrid()
            For Each question As CustomQuestion In CustomQuestions
                ' Rows.Add returns the new row's index. Tag keeps the original object so
                ' GridToList can update it in place, which keeps the fields the grid does not
                ' show.
                Dim i As Integer = Grid.Rows.Add(question.Active, question.QuestionText, question.AnswerText)
                Grid.Rows(i).Tag = question
            Next
        End Sub

        Protected Overrides Sub GridToList()
            Dim questions As New TCollection(Of CustomQuestion)
            For Each row As DataGridViewRow In DataRows("Question")
                Dim question As CustomQuestion = TryCast(row.Tag, CustomQuestion)
                ' A row the user added has no Tag, so it gets a fresh CustomQuestion.
                If question Is Nothing Then question = New CustomQuestion
                ' An unset check cell has a Nothing value, which If turns into False (inactive).
                question.Active = CBool(If(row.Cells("Active").Value, False))
                question.QuestionText = CStr(row.Cells("Question").Value).Trim
                ' An empty answer cell becomes an empty string before trimming.
                question.AnswerText = If(CStr(row.Cells("Answer").Value), String.Empty).Trim
                ' The RTF is rebuilt from the trimmed plain text on every pass, so any earlier
                ' formatting in QuestionRtf or AnswerRtf is replaced.
                question.QuestionRtf = RichTextUtilities.TextToRtf(question.QuestionText, _font, _color)
                question.AnswerRtf = RichTextUtilities.TextToRtf(question.AnswerText, _font, _keyColor)
                questions.Add(question)
            Next
            ' Only rows returned by DataRows are added, so deleted rows drop out, and the grid
            ' order becomes the collection order.
            CustomQuestions = questions
        End Sub

        Protected Overrides Sub WriteEntries(ByVal writer As XmlWriter)
            ' Custom1.LoadCustomQuestions reads the collection element inside the list element.
            CustomQuestions.WriteXml(writer, "CustomQuestions")
        End Sub

        Protected Overrides Sub ReadList(ByVal navigator As XPathNavigator)
            Dim questions As New TCollection(Of CustomQuestion)
            ' The True argument lets the navigator's own node match. MoveNext then positions the
            ' iterator on the first CustomQuestions element, where ReadXml starts.
            Dim iterator As XPathNodeIterator = navigator.SelectDescendants("CustomQuestions", "http://www.zallalor.com", True)
            iterator.MoveNext()
            questions.ReadXml(iterator, "CustomQuestions", "CustomQuestions.CustomQuestion")
            CustomQuestions = questions
        End Sub
    End Class
End Namespace
