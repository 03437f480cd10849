' Hands the thesaurus library a new ThesaurusDialogForm each time it asks for its dialog form.
Imports Keyoti.Thesaurus.Windows

Namespace Basic
Class CustomThesaurusDialogProvider
    Implements IDialogFormProvider

    Public Function GetDialogForm() As ThesaurusDialog Implements IDialogFormProvider.GetDialogForm
        Return New ThesaurusDialogForm()
    End Function
End Class
End Namespace
