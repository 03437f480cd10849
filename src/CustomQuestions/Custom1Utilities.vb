' Builds the starter set of custom questions and a single fallback question. GetDefaultQuestions
' fills a TCollection with three active sample questions. Each one holds plain text plus RTF
' produced from that text, with the question colored by defaultColor and the answer by
' defaultKeyColor. The third question also carries a picture. Callers receive the collection's
' Clone result rather than the local collection itself.
Imports System.Drawing.Text
Imports ZallaLor.MathResourceStudio7.MyCollections

Namespace CustomQuestions

    Friend Module Custom1Utilities

        Public Function GetDefaultQuestions(defaultFont As Font, defaultColor As Color, defaultKeyColor As Color) As TCollection(Of CustomQuestion)
            Dim customs As TCollection(Of CustomQuestion) = New TCollection(Of CustomQuestion)()
            Dim q As CustomQuestion

            q = New CustomQuestion()
            q.QuestionText = "Jane has five cats. She gives away two of the cats to her friend Lisa. How many cats does Jane have left?"
            q.QuestionRtf = RichTextUtilities.TextToRtf(q.QuestionText, defaultFont, defaultColor)
            q.AnswerText = "5 - 2 = 3"
            q.AnswerRtf = RichTextUtilities.TextToRtf(q.AnswerText, defaultFont, defaultKeyColor)
            q.Active = True
            customs.Add(q)

            q = New CustomQuestion()
            q.QuestionText = "Which property would you use to simplify the following expression? 3(y + 7)"
            q.QuestionRtf = RichTextUtilities.TextToRtf(q.QuestionText, defaultFont, defaultColor)
            q.AnswerText = "distributive property"
            q.AnswerRtf = RichTextUtilities.TextToRtf(q.AnswerText, defaultFont, defaultKeyColor)
            q.Active = True
            customs.Add(q)

            q = New CustomQuestion()
            q.QuestionText = "Write the fraction for the shaded area of the circle, then simplify if needed."
            q.QuestionRtf = RichTextUtilities.TextToRtf(q.QuestionText, defaultFont, defaultColor)
            ' The image is assigned before SetImageDisplayDimensions is called, so the display
            ' dimensions are set from the image the picture now holds.
            q.QuestionPicture.Image = My.Resources.imageForCustomQuestion
            q.QuestionPicture.SetImageDisplayDimensions()
            q.AnswerText = "4/6 = 2/3"
            q.AnswerRtf = RichTextUtilities.TextToRtf(q.AnswerText, defaultFont, defaultKeyColor)
            q.Active = True
            customs.Add(q)

            Return customs.Clone()
        End Function

        ''' <summary>
        ''' Only the text and the Active flag are set here. QuestionRtf and AnswerRtf keep their
        ''' empty-string defaults and neither picture has an image, unlike the matching default
        ''' question built above.
        ''' </summary>
        Public Function GetSafetyCustomQuestion() As CustomQuestion
            Dim custom As CustomQuestion = New CustomQuestion()
            custom.QuestionText = "Which property would you use to simplify the following expression? 3(y + 7)"
            custom.AnswerText = "distributive property"
            custom.Active = True
            Return custom.Clone()
        End Function

    End Module

End Namespace
