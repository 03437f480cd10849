Imports Telerik.WinControls.UI

''' <summary>
''' The radio button of the global options dialog.
''' </summary>
Public Class MyRadRadioButton
    Inherits RadRadioButton
End Class
