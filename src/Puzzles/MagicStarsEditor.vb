' Declares the MagicStarsEditor class, which has no members, inside the Puzzles namespace.
Namespace Puzzles
Public Class MagicStarsEditor

End Class
End Namespace
