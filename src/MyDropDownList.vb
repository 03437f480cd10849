''' <summary>
''' The font dialog's drop-down lists; each one's list element is a MyListElement.
''' </summary>
Public Class MyDropDownList
    Inherits Telerik.WinControls.UI.RadDropDownList

    Protected Overrides Function CreateDropDownListElement() As Telerik.WinControls.UI.RadDropDownListElement
        Return New MyListElement()
    End Function

End Class

Public Class MyListElement
    Inherits Telerik.WinControls.UI.RadDropDownListElement
End Class
