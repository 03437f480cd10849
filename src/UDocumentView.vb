' Part of a partial UserControl class for a document view, holding its designer-declared toolbar
' items, property grid and print document, its view state fields, and its disposal. Dispose
' releases the designer components and, when they exist, the document display, data and pages
' objects before the base control cleans up. The fields here record numbering, answer-key,
' template, page-count and undo-blocking state that other members of the class read and set.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Xml.Serialization
Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.UFileDirectoryBrowser
Imports System.Drawing
Imports BugzScoutDotNet

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class UDocumentView
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes MyBase.Dispose run even if releasing one of the owned objects throws,
        ' so the underlying control still gets released.
        Try
            ' Owned managed objects are released only on an explicit Dispose call; when disposing
            ' is False, only the base cleanup runs.
            If disposing Then
                If components IsNot Nothing Then
                    components.Dispose()
                End If
                ' Each owned field is checked for Nothing so that disposing a view whose display,
                ' data or pages were never created does not raise a NullReferenceException.
                If _documentDisplay IsNot Nothing Then
                    _documentDisplay.Dispose()
                End If
                If _documentData IsNot Nothing Then
                    _documentData.Dispose()
                End If

                If _documentPages IsNot Nothing Then
                    _documentPages.Dispose()
                End If

            End If

        Finally
            ' The base control is disposed last, after the objects this class holds.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' These items are declared WithEvents so that handlers using Handles clauses attach to
    ''' whatever instance the field currently holds.
    ''' </summary>
    Friend WithEvents LabelItemGoTo As DevComponents.DotNetBar.LabelItem
    Friend WithEvents TextBoxItemGoTo As DevComponents.DotNetBar.TextBoxItem
    Friend WithEvents ButtonItemGoTo As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents LabelItemGroupSpacing2 As DevComponents.DotNetBar.LabelItem
    Friend WithEvents ItemContainer4 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents LabelItemSN As DevComponents.DotNetBar.LabelItem
    Friend WithEvents ButtonItemSerialNumber As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents LabelItemSerialNumber As DevComponents.DotNetBar.LabelItem
    Friend WithEvents LabelItemGroupSpacing3 As DevComponents.DotNetBar.LabelItem
    Friend WithEvents ItemContainer5 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents LabelItemVersion As DevComponents.DotNetBar.LabelItem
    Friend WithEvents ButtonItemIncrement As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemDecrement As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ItemContainer6 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents MyPropertyGrid1 As MyPropertyGrid
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument

    Private m_setNumbering() As String
    Private m_answerKey As Boolean
    Private m_myGraphics As Graphics

    Private m_isTemplate As Boolean
    Private m_evenOrOddPages As Boolean
    Private m_printPageCount As Integer
    Private m_printKey As Boolean
    Private _id As Long
    Private _openingSavedDocument As Boolean
    Private _currentPageIndex As Integer

    ''' <summary>
    ''' Flag to temporarily block addition of undo/redo items. There was a runaway 
    ''' undo/redo situation under very specific circumstances that final fix was to block the add when 
    ''' each undo began and release the block when each undo completed.
    ''' </summary>
    ''' <remarks></remarks>
    Private _blockUndoAdd As Boolean

    Private _documentIsChanged As Boolean

End Class
