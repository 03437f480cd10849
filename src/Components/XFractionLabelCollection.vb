Namespace Components
Public Class XFractionLabelCollection
    Inherits ObjectModel.Collection(Of XFractionLabel)
    Implements IDisposable, ICloneable


#Region "Clone"

    ''' <summary>
    ''' Each label is cloned rather than shared, so the copy holds its own label objects.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim copy As New XFractionLabelCollection

        Dim item As XFractionLabel
        For i As Integer = 0 To Me.Count - 1
            item = Me.Items(i)
            copy.Add(item.Clone)
        Next

        Return copy
    End Function

#End Region

#Region "Methods"

    Public Overloads Sub Add(ByVal item As XFractionLabel, ByVal key As String)
        If item Is Nothing Then
            Throw New ArgumentNullException("item")
        End If

        ' Duplicate keys are not rejected; the key lookup returns the first matching label in
        ' index order.
        MyBase.Add(item)
        item.Key = key


    End Sub

#End Region

#Region "Properties"

    Default Public Overloads ReadOnly Property Item(ByVal key As String) As XFractionLabel
        Get
            For Each label As XFractionLabel In Me
                If label.Key = key Then
                    Return label
                End If
            Next
            ' A missing key returns Nothing instead of throwing, so callers must check the result.
            Return Nothing
        End Get
    End Property

#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Repeated calls do nothing, so this collection never disposes its labels twice.
        If Not Me.disposedValue Then
            If disposing Then

                ' Dispose of any IDisposable objects in this collection
                For Each item As XFractionLabel In Me
                    ' The inherited single-argument Add accepts Nothing, so null entries are
                    ' skipped.
                    If Not item Is Nothing Then
                        item.Dispose()
                    End If
                Next

                ' Empty the collection to reclaim more memory
                Me.Clear()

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
End Namespace
