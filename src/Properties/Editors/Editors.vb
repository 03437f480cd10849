Imports System.Drawing.Design
Imports System.Windows.Forms.Design

Namespace Properties.Editors

    ''' <summary>
    ''' Base of the property grid's drop-down editors: Edit shows a control under the value
    ''' through the grid's editor service and returns the edited value.
    ''' </summary>
    Public MustInherit Class EditorDropDown
        Inherits UITypeEditor

        ''' <summary>
        ''' DropDown style makes the grid show an arrow button on the value and call EditValue when
        ''' it is pressed.
        ''' </summary>
        Public Overrides Function GetEditStyle(context As ComponentModel.ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.DropDown
        End Function

        ''' <summary>
        ''' Returns the incoming value unchanged when there is no service provider, or when the
        ''' provider offers no IWindowsFormsEditorService, as happens outside a property grid.
        ''' Otherwise it hands the value to the derived Edit.
        ''' </summary>
        Public Overrides Function EditValue(context As ComponentModel.ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
            If provider Is Nothing Then Return value
            Dim service As IWindowsFormsEditorService = TryCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            If service Is Nothing Then Return value
            Return Edit(service, value)
        End Function

        ''' <summary>
        ''' Implementations show their control through service.DropDownControl, which returns only
        ''' when the drop-down closes, and return the value to store. Returning the incoming value
        ''' leaves the property as it was.
        ''' </summary>
        Protected MustOverride Function Edit(service As IWindowsFormsEditorService, value As Object) As Object

    End Class

    Public Class EditorAddends
        Inherits EditorDropDown

        ''' <summary>
        ''' Each Edit below repeats this pattern with its own control and property.
        ''' </summary>
        Protected Overrides Function Edit(service As IWindowsFormsEditorService, value As Object) As Object
            ' The Using block disposes the control only after its value has been read back by the
            ' Return line.
            Using editor As New EditorAddendsControl
                editor.EditorService = service
                ' The grid value arrives as an Object and reaches the control as a string through
                ' CStr. A value that cannot be converted to a string makes CStr throw.
                editor.Addends = CStr(value)
                ' Setup is called after the text is assigned, so it works on the incoming value
                ' and not an empty one.
                editor.Setup()
                ' Blocks until the user closes the drop-down. The control's Addends is then read
                ' as the new value.
                service.DropDownControl(editor)
                Return editor.Addends
            End Using
        End Function

    End Class

    ''' <summary>
    ''' Edits the decimal place list used by properties such as DiamondMath.Decimals.
    ''' </summary>
    Public Class EditorDecimalPlaces
        Inherits EditorDropDown

        Protected Overrides Function Edit(service As IWindowsFormsEditorService, value As Object) As Object
            Using editor As New EditorDecimalPlacesControl
                editor.EditorService = service
                editor.Decimals = CStr(value)
                editor.Setup()
                service.DropDownControl(editor)
                Return editor.Decimals
            End Using
        End Function

    End Class

    ''' <summary>
    ''' Opens EditorDecimalsControl, a different control from EditorDecimalPlaces, though both
    ''' exchange a Decimals string.
    ''' </summary>
    Public Class EditorDecimals
        Inherits EditorDropDown

        Protected Overrides Function Edit(service As IWindowsFormsEditorService, value As Object) As Object
            Using editor As New EditorDecimalsControl
                editor.EditorService = service
                editor.Decimals = CStr(value)
                editor.Setup()
                service.DropDownControl(editor)
                Return editor.Decimals
            End Using
        End Function

    End Class

    ''' <summary>
    ''' The four denominator editors each open their own control, but all pass the text through a
    ''' Denominators property.
    ''' </summary>
    Public Class EditorDenominators
        Inherits EditorDropDown

        Protected Overrides Function Edit(service As IWindowsFormsEditorService, value As Object) As Object
            Using editor As New EditorDenominatorsControl
                editor.EditorService = service
                editor.Denominators = CStr(value)
                editor.Setup()
                service.DropDownControl(editor)
                Return editor.Denominators
            End Using
        End Function

    End Class

    Public Class EditorDenominatorsHundredths
        Inherits EditorDropDown

        Protected Overrides Function Edit(service As IWindowsFormsEditorService, value As Object) As Object
            Using editor As New EditorDenominatorsHundredthsControl
                editor.EditorService = service
                editor.Denominators = CStr(value)
                editor.Setup()
                service.DropDownControl(editor)
                Return editor.Denominators
            End Using
        End Function

    End Class

    Public Class EditorDenominatorsReduced
        Inherits EditorDropDown

        Protected Overrides Function Edit(service As IWindowsFormsEditorService, value As Object) As Object
            Using editor As New EditorDenominatorsReducedControl
                editor.EditorService = service
                editor.Denominators = CStr(value)
                editor.Setup()
                service.DropDownControl(editor)
                Return editor.Denominators
            End Using
        End Function

    End Class

    Public Class EditorDenominatorsWith0
        Inherits EditorDropDown

        Protected Overrides Function Edit(service As IWindowsFormsEditorService, value As Object) As Object
            Using editor As New EditorDenominatorsWith0Control
                editor.EditorService = service
                editor.Denominators = CStr(value)
                editor.Setup()
                service.DropDownControl(editor)
                Return editor.Denominators
            End Using
        End Function

    End Class

    ''' <summary>
    ''' Reuses EditorDenominatorsControl, so with the same input it shows what EditorDenominators
    ''' shows. Only the editor type attached to a property differs.
    ''' </summary>
    Public Class EditorOperationsDenominators
        Inherits EditorDropDown

        Protected Overrides Function Edit(service As IWindowsFormsEditorService, value As Object) As Object
            Using editor As New EditorDenominatorsControl
                editor.EditorService = service
                editor.Denominators = CStr(value)
                editor.Setup()
                service.DropDownControl(editor)
                Return editor.Denominators
            End Using
        End Function

    End Class

    Public Class EditorExponents
        Inherits EditorDropDown

        Protected Overrides Function Edit(service As IWindowsFormsEditorService, value As Object) As Object
            Using editor As New EditorExponentsControl
                editor.EditorService = service
                editor.Exponents = CStr(value)
                editor.Setup()
                service.DropDownControl(editor)
                Return editor.Exponents
            End Using
        End Function

    End Class

    ''' <summary>
    ''' Measurement units and money units both pass their text through a Units property, each with
    ''' its own control.
    ''' </summary>
    Public Class EditorMeasurementUnits
        Inherits EditorDropDown

        Protected Overrides Function Edit(service As IWindowsFormsEditorService, value As Object) As Object
            Using editor As New EditorMeasurementUnitsControl
                editor.EditorService = service
                editor.Units = CStr(value)
                editor.Setup()
                service.DropDownControl(editor)
                Return editor.Units
            End Using
        End Function

    End Class

    Public Class EditorMoneyUnits
        Inherits EditorDropDown

        Protected Overrides Function Edit(service As IWindowsFormsEditorService, value As Object) As Object
            Using editor As New EditorMoneyUnitsControl
                editor.EditorService = service
                editor.Units = CStr(value)
                editor.Setup()
                service.DropDownControl(editor)
                Return editor.Units
            End Using
        End Function

    End Class

    ''' <summary>
    ''' Multiples and plain numbers both pass their text through a Numbers property, each with its
    ''' own control.
    ''' </summary>
    Public Class EditorMultiples
        Inherits EditorDropDown

        Protected Overrides Function Edit(service As IWindowsFormsEditorService, value As Object) As Object
            Using editor As New EditorMultiplesControl
                editor.EditorService = service
                editor.Numbers = CStr(value)
                editor.Setup()
                service.DropDownControl(editor)
                Return editor.Numbers
            End Using
        End Function

    End Class

    Public Class EditorNumbers
        Inherits EditorDropDown

        Protected Overrides Function Edit(service As IWindowsFormsEditorService, value As Object) As Object
            Using editor As New EditorNumbersControl
                editor.EditorService = service
                editor.Numbers = CStr(value)
                editor.Setup()
                service.DropDownControl(editor)
                Return editor.Numbers
            End Using
        End Function

    End Class

    Public Class EditorPercent
        Inherits EditorDropDown

        Protected Overrides Function Edit(service As IWindowsFormsEditorService, value As Object) As Object
            Using editor As New EditorPercentControl
                editor.EditorService = service
                editor.Percents = CStr(value)
                editor.Setup()
                service.DropDownControl(editor)
                Return editor.Percents
            End Using
        End Function

    End Class

    Public Class EditorSubtrahends
        Inherits EditorDropDown

        Protected Overrides Function Edit(service As IWindowsFormsEditorService, value As Object) As Object
            Using editor As New EditorSubtrahendsControl
                editor.EditorService = service
                editor.Subtrahends = CStr(value)
                editor.Setup()
                service.DropDownControl(editor)
                Return editor.Subtrahends
            End Using
        End Function

    End Class

    Public Class EditorValues
        Inherits EditorDropDown

        Protected Overrides Function Edit(service As IWindowsFormsEditorService, value As Object) As Object
            Using editor As New EditorValuesControl
                editor.EditorService = service
                editor.Values = CStr(value)
                editor.Setup()
                service.DropDownControl(editor)
                Return editor.Values
            End Using
        End Function

    End Class

    Public Class EditorVariableLetters
        Inherits EditorDropDown

        Protected Overrides Function Edit(service As IWindowsFormsEditorService, value As Object) As Object
            Using editor As New EditorVariableLettersControl
                editor.EditorService = service
                editor.Letters = CStr(value)
                editor.Setup()
                service.DropDownControl(editor)
                Return editor.Letters
            End Using
        End Function

    End Class

    ''' <summary> Pipe-separated multipliers (divisors) typed in a drop-down text box. </summary>
    Public Class EditorMultipliers
        Inherits EditorDropDown

        ''' <summary>
        ''' Unlike the editors above, uses a bare TextBox with no Setup step. The text is taken as
        ''' typed, minus leading and trailing white space, with no check that it forms a pipe list.
        ''' </summary>
        Protected Overrides Function Edit(service As IWindowsFormsEditorService, value As Object) As Object
            Using editor As New TextBox
                editor.Text = CStr(value)
                service.DropDownControl(editor)
                Return editor.Text.Trim
            End Using
        End Function

    End Class

    ''' <summary> Several lines of text typed in a drop-down text box. </summary>
    Public Class EditorMultiLineText
        Inherits EditorDropDown

        Protected Overrides Function Edit(service As IWindowsFormsEditorService, value As Object) As Object
            Using editor As New TextBox
                ' AcceptsReturn makes Enter insert a line break in the box instead of being taken
                ' as the key that ends editing.
                editor.Multiline = True
                editor.AcceptsReturn = True
                editor.ScrollBars = ScrollBars.Vertical
                ' The fixed size in pixels gives the drop-down room for several lines, and the
                ' vertical scroll bar covers longer text.
                editor.Size = New Size(260, 120)
                editor.Text = CStr(value)
                service.DropDownControl(editor)
                ' Returned untrimmed so that line breaks and edge spaces survive. ConverterGeneric
                ' passes text holding a line feed through unchanged.
                Return editor.Text
            End Using
        End Function

    End Class

    ''' <summary> A colour picked in the colour dialog. </summary>
    Public Class EditorColor
        Inherits UITypeEditor

        ''' <summary>
        ''' Modal style makes the grid show an ellipsis button whose EditValue opens a dialog
        ''' instead of a drop-down.
        ''' </summary>
        Public Overrides Function GetEditStyle(context As ComponentModel.ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.Modal
        End Function

        ''' <summary>
        ''' Needs no editor service, unlike EditorDropDown, because the colour dialog is shown
        ''' directly.
        ''' </summary>
        Public Overrides Function EditValue(context As ComponentModel.ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
            Using dialog As New ColorDialog
                ' FullOpen shows the custom colour section at once.
                dialog.FullOpen = True
                ' A value that is not a Color leaves the dialog on its default colour.
                If TypeOf value Is Color Then dialog.Color = DirectCast(value, Color)
                If dialog.ShowDialog() = DialogResult.OK Then Return dialog.Color
            End Using
            ' Reached on Cancel or any result other than OK, so the property keeps its previous
            ' colour.
            Return value
        End Function

    End Class

End Namespace
