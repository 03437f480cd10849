' Builds a plain-text error report for an exception and shows it in a modal dialog. Handle gathers
' the application version and variant, the date, operating system, culture and source, and strips
' file paths from the stack trace. It then appends one block per inner exception from
' GetInnerException, which uses StripStackTrace for each level. If reading system or trace data
' raises an access violation, that field holds the exception's name and the report carries on.
Imports System.Globalization
Imports System.Text

Public Module Exceptions

    'Display warning and send error report.
    Public Sub Handle(ex As Exception)

        ' A null exception produces neither a report nor a dialog.
        If ex Is Nothing Then Return

        'Get the friendly version of the application.
        Dim xVersion As String = String.Format(CultureInfo.CurrentCulture, "v.{0}.{1}.{2}.{3}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.Revision)
        Dim applicationVersion As String = xVersion

        'Update the error reporting version and application variant.
        Select Case True
            Case MyGlobalVariables.BasicFacts
                applicationVersion += " (Basic Facts)"
            Case MyGlobalVariables.Professional
                applicationVersion += " (Professional)"
            Case MyGlobalVariables.Basic
                applicationVersion += " (Basic)"
            Case MyGlobalVariables.Starter
                applicationVersion += " (Drills)"
            Case Else
                applicationVersion += " (Basic Facts)"
        End Select

        Dim applicationName As String = My.Application.Info.ProductName
        Dim currentDate As String = DateTime.Today.ToLongDateString
        Dim OS As String = String.Empty
        Dim version As String = String.Empty

        'Get the Operating System and its Version.
        Try
            OS = My.Computer.Info.OSFullName
            version = My.Computer.Info.OSVersion
        Catch ex3 As AccessViolationException
            OS = "AccessViolationException"
            version = "AccessViolationException"
        End Try

        Dim region As String = CultureInfo.CurrentCulture.EnglishName
        Dim decimalSeparator As String = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        Dim stackTrace As String = String.Empty

        'Get the StackTrace.
        Try
            stackTrace = ex.StackTrace
        Catch ex5 As AccessViolationException
            stackTrace = "AccessViolationException"
        End Try

        Dim exceptionInfo As New StringBuilder()

        If stackTrace <> String.Empty Then
            Try
                Dim count As Integer = 0

                Do
                    Dim backslashIndex As Integer = stackTrace.IndexOf("\", StringComparison.OrdinalIgnoreCase)
                    If backslashIndex <> -1 Then
                        exceptionInfo.Append(stackTrace.Substring(0, backslashIndex - 2))
                        stackTrace = stackTrace.Substring(backslashIndex, stackTrace.Length - backslashIndex)
                    End If
                    Dim colonIndex As Integer = stackTrace.IndexOf(":", StringComparison.OrdinalIgnoreCase)
                    If backslashIndex <> -1 AndAlso colonIndex <> -1 Then
                        stackTrace = stackTrace.Substring(colonIndex, stackTrace.Length - colonIndex)
                    End If
                    ' Only the tail after the last path is appended here. Each earlier tail
                    ' becomes the start of the text that the next pass cuts at its backslash.
                    If stackTrace.IndexOfAny("\".ToCharArray) = -1 Then
                        exceptionInfo.Append(stackTrace)
                    End If
                    ' The loop runs at most 100 passes and repeats while a backslash remains after
                    ' the first character.
                    count += 1
                    If count = 100 Then
                        Exit Do
                    End If
                Loop While stackTrace.IndexOfAny("\".ToCharArray) > 0
            Catch ex6 As ArgumentNullException
                exceptionInfo.Length = 0
                exceptionInfo.Append(ex.StackTrace)
            Catch ex7 As ArgumentOutOfRangeException
                exceptionInfo.Length = 0
                exceptionInfo.Append(ex.StackTrace)
            End Try
        End If

        ' The title is the exception's full type name and message; the report lines below are
        ' separated by CR LF.
        Dim title As String = String.Format(CultureInfo.InvariantCulture, "{0}: {1}", ex.GetType, ex.Message)
        Dim errorReport As String = "EXCEPTION: " & ex.GetType.ToString & ": " & vbCrLf & "DESCRIPTION: " & ex.Message & vbCrLf & "APPLICATION:  " & applicationName & " " & applicationVersion & vbCrLf & "DATE:  " & currentDate & vbCrLf & "OPERATING SYSTEM:  " & OS & vbCrLf & "VERSION:  " & version & vbCrLf & "REGION:  " & region & vbCrLf & "DECIMAL SEPARATOR:  " & decimalSeparator & vbCrLf & "SOURCE:  " & ex.Source & vbCrLf & "STACK: " & exceptionInfo.ToString & vbCrLf & vbCrLf
        Dim innerException As String = String.Empty

        ' Inner exception blocks follow the blank line that ends the main report.
        If ex.InnerException IsNot Nothing Then
            innerException = GetInnerException(ex)
        End If

        If innerException <> String.Empty Then
            errorReport += innerException
        End If

        ' ShowDialog blocks until the user closes the form, and Using then disposes it.
        Using formExceptions As New FormExceptions()
            formExceptions.ErrorApp = "Math Resource Studio " & applicationVersion
            formExceptions.ErrorTitle = title
            formExceptions.ErrorReport = errorReport
            formExceptions.ShowDialog()
        End Using

    End Sub

    ''' <summary>
    ''' Returns one block per inner exception, up to 10 levels. Each level's STACK line shows the
    ''' stripped trace of that level's own exception.
    ''' </summary>
    Private Function GetInnerException(ex As Exception) As String

        Dim source As String = String.Empty

        ' Returns empty when there is no inner exception or reading its trace raises an access
        ' violation, so Handle appends nothing.
        Try
            If ex.InnerException IsNot Nothing Then
                source = ex.InnerException.StackTrace
            Else
                Return String.Empty
            End If
        Catch ex2 As AccessViolationException
            Return String.Empty
        End Try

        Dim innerException As Exception = ex.InnerException
        Dim result As String = String.Empty
        Dim idx As Integer

        ' Starts at the direct inner exception and follows the chain. idx numbers the levels from
        ' 1, and because the check comes after appending, the tenth level is written before the
        ' loop stops.
        Do Until innerException Is Nothing
            idx += 1
            result += String.Format(CultureInfo.InvariantCulture, "INNER EXCEPTION {0}: {1}{2}", CStr(idx), innerException.GetType, vbCrLf)
            result += String.Format(CultureInfo.InvariantCulture, "INNER EXCEPTION MESSAGE: {0}{1}", innerException.Message, vbCrLf)
            result += String.Format(CultureInfo.InvariantCulture, "INNER EXCEPTION SOURCE: {0}{1}", innerException.Source, vbCrLf)
            ' The repeated {1} ends each block with a blank line.
            result += String.Format(CultureInfo.InvariantCulture, "INNER EXCEPTION STACK: {0}{1}{1}", StripStackTrace(innerException.StackTrace), vbCrLf)
            innerException = innerException.InnerException

            If idx = 10 Then
                Exit Do
            End If

        Loop

        Return result
    End Function

    ' Strips file paths from a stack trace; a trace that cannot be taken apart is kept whole.
    Private Function StripStackTrace(trace As String) As String

        Dim info As New StringBuilder()

        ' A null trace compares equal to String.Empty in VB, so the result is an empty string.
        If trace <> String.Empty Then
            Dim text As String = trace
            ' Runs the same stripping loop as Handle on text, leaving trace untouched so the catch
            ' blocks can fall back to it.
            Try
                Dim count As Integer = 0

                Do
                    Dim backslashIndex As Integer = text.IndexOf("\", StringComparison.OrdinalIgnoreCase)
                    If backslashIndex <> -1 Then
                        info.Append(text.Substring(0, backslashIndex - 2))
                        text = text.Substring(backslashIndex, text.Length - backslashIndex)
                    End If
                    Dim colonIndex As Integer = text.IndexOf(":", StringComparison.OrdinalIgnoreCase)
                    If backslashIndex <> -1 AndAlso colonIndex <> -1 Then
                        text = text.Substring(colonIndex, text.Length - colonIndex)
                    End If
                    If text.IndexOfAny("\".ToCharArray) = -1 Then
                        info.Append(text)
                    End If
                    count += 1
                    If count = 100 Then
                        Exit Do
                    End If
                Loop While text.IndexOfAny("\".ToCharArray) > 0
            Catch ex3 As ArgumentNullException
                info.Length = 0
                info.Append(trace)
            Catch ex4 As ArgumentOutOfRangeException
                info.Length = 0
                info.Append(trace)
            End Try
        End If

        Return info.ToString
    End Function
End Module
