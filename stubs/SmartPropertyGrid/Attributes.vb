' Stands in for VisualHint.SmartPropertyGrid (the property grid library): the attributes the program puts on bound properties.
Namespace Global.VisualHint.SmartPropertyGrid

    ''' <summary>Makes the grid edit the property through its UITypeEditor.</summary>
    <AttributeUsage(AttributeTargets.Property)>
    Public Class ForceEditorAttribute
        Inherits Attribute
    End Class

    ''' <summary>The texts shown for the values of an enum, Boolean or String list property, in order.</summary>
    <AttributeUsage(AttributeTargets.Property)>
    Public Class PropertyValueDisplayedAsAttribute
        Inherits Attribute

        Friend ReadOnly Strings As String()

        Public Sub New(ParamArray strings As String())
            Me.Strings = If(strings, New String() {})
        End Sub
    End Class

    ''' <summary>Names a validator type and the arguments of its constructor.</summary>
    <AttributeUsage(AttributeTargets.Property, AllowMultiple:=True)>
    Public Class PropertyValidatorAttribute
        Inherits Attribute

        Friend ReadOnly ValidatorType As Type
        Friend ReadOnly Arguments As Object()

        Public Sub New(validatorType As Type, ParamArray arguments As Object())
            Me.ValidatorType = validatorType
            Me.Arguments = arguments
        End Sub

        Friend Function CreateValidator() As PropertyValidatorMinMax
            Return TryCast(Activator.CreateInstance(ValidatorType, Arguments), PropertyValidatorMinMax)
        End Function
    End Class

    ''' <summary>Refuses a value below the minimum or above the maximum.</summary>
    Public Class PropertyValidatorMinMax

        Private ReadOnly _min As Object
        Private ReadOnly _max As Object

        Public Sub New(min As Object, max As Object)
            _min = min
            _max = max
        End Sub

        Friend Function Check(value As Object) As Boolean
            Try
                Dim d As Double = Convert.ToDouble(value, Globalization.CultureInfo.InvariantCulture)
                Return d >= Convert.ToDouble(_min, Globalization.CultureInfo.InvariantCulture) AndAlso d <= Convert.ToDouble(_max, Globalization.CultureInfo.InvariantCulture)
            Catch ex As InvalidCastException
                Return False
            Catch ex As FormatException
                Return False
            End Try
        End Function
    End Class

End Namespace
