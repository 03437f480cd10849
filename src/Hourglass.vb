' Shows the application-wide wait cursor while an instance is alive: the constructor turns it on
' and Dispose turns it off, so work can be wrapped in a Using block. The state lives in
' Application.UseWaitCursor, which every instance shares through the Shared Enabled property.
Imports System.Runtime.InteropServices
Imports System
Imports System.Drawing
Imports System.Windows.Forms

Public Class Hourglass : Implements IDisposable

    Public Sub New()
        Enabled = True
    End Sub

    Shared Property Enabled() As Boolean
        Get
            Return Application.UseWaitCursor
        End Get
        Set(ByVal Value As Boolean)

            ' Returning early when the value is unchanged skips a redundant message to the active
            ' form.
            If Value = Application.UseWaitCursor Then
                Return
            End If

            Application.UseWaitCursor = Value

            Dim activeForm As Form = Form.ActiveForm

            If (activeForm IsNot Nothing) AndAlso activeForm.Handle <> IntPtr.Zero Then
                NativeMethods.SendMessage(activeForm.Handle, &H20, activeForm.Handle, CType(1, IntPtr))
            End If

        End Set
    End Property

    Private disposedValue As Boolean = False        'To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Only the first Dispose call clears the wait cursor; later calls do nothing.
        If Not Me.disposedValue Then

            Hourglass.Enabled = False

        End If
        Me.disposedValue = True
    End Sub


#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
