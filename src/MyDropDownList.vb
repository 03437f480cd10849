Imports Telerik.WinControls.UI

''' <summary>
''' The font dialog's drop-down list, whose first child is the program's list element.
''' </summary>
Public Class MyDropDownList
    Inherits RadDropDownList

    Protected Overrides Function CreateDropDownListElement() As RadDropDownListElement
        Return New MyListElement()
    End Function
End Class

Public Class MyListElement
    Inherits RadDropDownListElement
End Class
