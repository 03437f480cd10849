' Epigraph holds an on/off flag and a text, both saved and loaded as XML through the shared
' property reader and writer. EpigraphsUndoRedo keeps snapshots of an epigraph collection:
' AddToStack records each edit, UndoPull and RedoPull move the current snapshot between the two
' stacks and hand back copies, and SetCurrent seeds the starting state without recording history.
Imports System.Xml
Imports System.Xml.XPath

Namespace DesignElements
Public Class Epigraph
    Implements ICloneable, IWriteRead
    ''' <summary>
    ''' Both fields are a value type and an immutable string, so the MemberwiseClone in Clone gives
    ''' a fully independent copy.
    ''' </summary>
    Private _active As Boolean = True
    Private _text As String = String.Empty

    <[ComponentModel].Browsable(True)>
    Public Property Active() As Boolean
        Get
            Return _active
        End Get
        Set(ByVal Value As Boolean)
            _active = Value
        End Set
    End Property

    <[ComponentModel].Browsable(True)>
    Public Property Text() As String
        Get
            Return _text
        End Get
        Set(ByVal Value As String)
            _text = Value
        End Set
    End Property

#Region " Read Write XML "
    ''' <summary>
    ''' A Nothing iterator leaves the current values unchanged; otherwise the shared reader fills
    ''' the properties from the XML.
    ''' </summary>
    Public Sub ReadXml(ByVal myIterator As XPathNodeIterator) Implements IWriteRead.ReadXml
        If Not IsNothing(myIterator) Then
            XmlUtilities.ReadProperties(myIterator, Me)
        End If
    End Sub

    ''' <summary>
    ''' Wraps the properties block in an Epigraph element and returns the writer for chaining; a
    ''' Nothing writer is returned as is and nothing is written.
    ''' </summary>
    Public Function WriteXml(ByVal myWriter As XmlWriter) As XmlWriter Implements IWriteRead.WriteXml
        If Not IsNothing(myWriter) Then
            myWriter.WriteStartElement("Epigraph", "http://www.mathpublisher.example")

            myWriter = XmlUtilities.WriteProperties(myWriter, Me, "Properties")

            myWriter.WriteEndElement()
        End If
        Return myWriter
    End Function

#End Region

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return MemberwiseClone()
    End Function
End Class

Public Class EpigraphsUndoRedo
    ''' <summary>
    ''' Snapshot that the undo and redo entries are measured against; each stack keeps its most
    ''' recent entry at the end of its list.
    ''' </summary>
    Private _currentData As MyCollections.TCollection(Of Epigraph)

    Public ReadOnly Property CurrentData As MyCollections.TCollection(Of Epigraph)
        Get
            Return _currentData
        End Get
    End Property

    Private _undoStack As New ArrayList
    Private _redoStack As New ArrayList

    Public ReadOnly Property UndoStack As ArrayList
        Get
            Return _undoStack
        End Get
    End Property

    Public ReadOnly Property RedoStack As ArrayList
        Get
            Return _redoStack
        End Get
    End Property

    ''' <summary>
    ''' Stores a clone so later edits to the caller's collection don't alter the baseline.
    ''' </summary>
    Friend Sub SetCurrent(ByVal data As MyCollections.TCollection(Of Epigraph))
        _currentData = CType(data.Clone, MyCollections.TCollection(Of Epigraph))
    End Sub

    Friend Sub AddToStack(ByVal data As MyCollections.TCollection(Of Epigraph))

        ' A new edit makes any redo history invalid.
        _redoStack.Clear()

        If Not (CurrentData Is Nothing) Then
            UndoStack.Add(CurrentData)
        End If
        _currentData = CType(data.Clone, MyCollections.TCollection(Of Epigraph))
        ' Caps undo history at ten: each call adds at most one entry, so removing the oldest once
        ' is enough.
        RemoveStackBottom()
    End Sub

    Public Function UndoPull() As MyCollections.TCollection(Of Epigraph)

        If UndoStack.Count = 0 Then
            Return Nothing
        End If

        ' Example: undo holds A, B, C and current is D; afterwards redo holds D, current is C,
        ' undo holds A, B, and a clone of C is returned.
        RedoStack.Add(CurrentData)

        Dim takeback As MyCollections.TCollection(Of Epigraph) = CType(UndoStack.Item(UndoStack.Count - 1),
                                                                       MyCollections.TCollection(Of Epigraph))
        _currentData = takeback
        ' The returned collection is a clone, so the caller can edit it without changing the
        ' stored snapshot.
        Dim returnData As MyCollections.TCollection(Of Epigraph) = CType(takeback.Clone, MyCollections.TCollection(Of Epigraph))
        UndoStack.Remove(takeback)

        Return returnData

    End Function

    Public Function RedoPull() As MyCollections.TCollection(Of Epigraph)

        If RedoStack.Count = 0 Then
            Return Nothing
        End If

        ' Mirror of UndoPull: current moves to undo and the latest redo entry becomes current.
        UndoStack.Add(CurrentData)

        Dim takeback As MyCollections.TCollection(Of Epigraph) = CType(RedoStack.Item(RedoStack.Count - 1),
            MyCollections.TCollection(Of Epigraph))
        _currentData = takeback
        Dim returnData As MyCollections.TCollection(Of Epigraph) = CType(takeback.Clone, MyCollections.TCollection(Of Epigraph))
        RedoStack.Remove(takeback)
        Return returnData

    End Function

    Private Sub RemoveStackBottom()

        If _undoStack.Count > 10 Then
            _undoStack.RemoveAt(0)
        End If
    End Sub

    ''' <summary>
    ''' Resets the history and the baseline; the next AddToStack pushes nothing onto undo because
    ''' current is Nothing.
    ''' </summary>
    Public Sub Clear()
        UndoStack.Clear()
        RedoStack.Clear()
        _currentData = Nothing
    End Sub
End Class
End Namespace
