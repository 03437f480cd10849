Namespace DesignElements
Partial Class FormEpigraphs
    Inherits System.Windows.Forms.Form

End Class
End Namespace
