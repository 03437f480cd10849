' DotNetBar super tooltip control subclass with no members of its own.
Imports DevComponents.DotNetBar.Metro
Imports System.Windows.Forms
Imports DevComponents.DotNetBar
Public Class MySuperTooltipControl
    Inherits SuperTooltipControl

End Class
