Imports Keyoti.Thesaurus.Windows

Namespace Basic
''' <summary>
''' The thesaurus control that ThesaurusDialogForm shows.
''' </summary>
Public Class CustomThesaurusControl
    Inherits ThesaurusControl
End Class
End Namespace
