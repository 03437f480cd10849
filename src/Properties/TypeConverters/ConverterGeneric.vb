Imports System.ComponentModel
Imports System.Globalization

Namespace Properties.TypeConverters

    ''' <summary>
    ''' Shows a pipe-separated list ("3|4|5") in the property grid as "3, 4, 5" and turns a typed
    ''' comma list back into the pipe form. Text that is not such a list (a part holding a space,
    ''' or several lines) is kept as typed.
    ''' </summary>
    Public Class ConverterGeneric
        Inherits TypeConverter

        Public Overrides Function CanConvertFrom(context As ITypeDescriptorContext, sourceType As Type) As Boolean
            Return sourceType Is GetType(String) OrElse MyBase.CanConvertFrom(context, sourceType)
        End Function

        Public Overrides Function CanConvertTo(context As ITypeDescriptorContext, destinationType As Type) As Boolean
            Return destinationType Is GetType(String) OrElse MyBase.CanConvertTo(context, destinationType)
        End Function

        Public Overrides Function ConvertTo(context As ITypeDescriptorContext, culture As CultureInfo, value As Object, destinationType As Type) As Object
            If destinationType Is GetType(String) AndAlso TypeOf value Is String Then
                Return CStr(value).Replace("|", ", ")
            End If
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End Function

        Public Overrides Function ConvertFrom(context As ITypeDescriptorContext, culture As CultureInfo, value As Object) As Object
            If TypeOf value Is String Then
                Dim text As String = CStr(value)
                If text.Contains(vbLf) Then Return text
                Dim parts() As String = text.Split(","c)
                For i As Integer = 0 To parts.Length - 1
                    parts(i) = parts(i).Trim
                    If parts(i).Length = 0 OrElse parts(i).IndexOf(" "c) >= 0 Then Return text
                Next
                Return String.Join("|", parts)
            End If
            Return MyBase.ConvertFrom(context, culture, value)
        End Function

    End Class

End Namespace
