Imports System.Windows.Forms.Design

Namespace Properties.Editors

    ''' <summary> The facts (0 to 20) of a Quick Facts set, ticked in a drop-down, stored as "3|12". </summary>
    Public Class EditorQuickFacts
        Inherits EditorDropDown

        Protected Overrides Function Edit(service As IWindowsFormsEditorService, value As Object) As Object
            Using editor As New EditorQuickFactsControl
                editor.EditorService = service
                editor.Values = CStr(value)
                editor.Setup()
                service.DropDownControl(editor)
                Return editor.Values
            End Using
        End Function

    End Class

End Namespace
