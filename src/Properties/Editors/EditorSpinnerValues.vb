Imports System.Windows.Forms.Design

Namespace Properties.Editors

    ''' <summary>Drop-down editor of the spinner sector counts ("4|6|8").</summary>
    Public Class EditorSpinnerValues
        Inherits EditorDropDown

        ''' <summary>
        ''' Follows the same steps as the other drop-down editors. The control gets the service and
        ''' the current text. Setup runs once that text is in place. The text is read back after the
        ''' drop-down closes.
        ''' </summary>
        Protected Overrides Function Edit(service As IWindowsFormsEditorService, value As Object) As Object
            Using editor As New EditorSpinnerValuesControl
                editor.EditorService = service
                editor.Values = CStr(value)
                editor.Setup()
                service.DropDownControl(editor)
                Return editor.Values
            End Using
        End Function

    End Class

End Namespace
