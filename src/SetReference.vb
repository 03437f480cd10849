Friend Class SetReference
    Implements IDisposable
    Friend Property ClassName As String = String.Empty
    Friend Property ListName As String = String.Empty
    Friend Property ListCategory As String = String.Empty
    Public Property SubCategory As String = String.Empty
    Public Property BasicSet As Boolean
    Public Property StarterSet As Boolean
    Public Property BasicFactsSet As Boolean
    ''' <summary>
    ''' HasAnswerBank starts True, while the three set-kind flags start False, so a new reference
    ''' assumes an answer bank.
    ''' </summary>
    Public Property HasAnswerBank As Boolean = True

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' No resources are released here; repeated calls only set the flag, and the properties
        ' stay readable afterwards.
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
