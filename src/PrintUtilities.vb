' Checks printer availability: PrinterInstalled asks the system for its installed printers, and
' IsValidPrinter uses it as a gate before testing a named printer.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.Drawing.Printing
Module PrintUtilities

    Public Function PrinterInstalled() As Boolean
        Try
            If PrinterSettings.InstalledPrinters.Count > 0 Then
                Return True
            End If
        Catch win32ex As Win32Exception
            Return False
        End Try

        Return False
    End Function

    Public Function IsValidPrinter(printerName As String) As Boolean
        If PrinterInstalled() = False Then Return False

        Using doc As New PrintDocument()

            Try
                ' printerName must not be Nothing; surrounding spaces are trimmed before the name
                ' is applied.
                doc.PrinterSettings.PrinterName = printerName.Trim()
                Return doc.PrinterSettings.IsValid
            Catch iex As InvalidPrinterException
                Return False
            End Try
        End Using
    End Function

End Module
