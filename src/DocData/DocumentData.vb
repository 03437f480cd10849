Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Properties.Common

Namespace DocData

    ''' <summary>
    ''' The worksheet's data: its properties and its sections, with the selection. Clone is deep,
    ''' since undo keeps clones.
    ''' </summary>
    Public Class DocumentData
        Implements ICloneable, IDisposable

        ''' <summary>
        ''' Both start as empty instances, so a new document has properties and an empty section
        ''' list rather than Nothing.
        ''' </summary>
        Public Property Properties As MyDocumentProperties = New MyDocumentProperties
        Public Property Sections As DocObjectCollection(Of Section) = New DocObjectCollection(Of Section)
        ''' <summary>
        ''' Either a section or an element inside one. Clone locates it by reference to pick the
        ''' matching object in the copy.
        ''' </summary>
        Public Property SelectedObject As DocObject
        ''' <summary>
        ''' A plain value, carried over into a clone by MemberwiseClone unchanged.
        ''' </summary>
        Public Property ActiveDataSectionIndex As Integer

        ''' <summary>
        ''' The selection of the clone is the object at the same place in the cloned sections.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            ' MemberwiseClone copies the value fields. The reference fields are then replaced so
            ' that the copy shares no sections or properties with the original.
            Dim copy As DocumentData = DirectCast(MemberwiseClone(), DocumentData)
            copy.Properties = DirectCast(Properties.Clone(), MyDocumentProperties)
            copy.Sections = DirectCast(Sections.Clone(), DocObjectCollection(Of Section))
            ' Cleared first so that a selection not found in the sections leaves the copy with no
            ' selection instead of pointing into the original.
            copy.SelectedObject = Nothing
            If SelectedObject IsNot Nothing Then
                ' This relies on the cloned sections having the same order and counts as the
                ' original, which DocObjectCollection.Clone keeps. Example: if element 2 of
                ' section 1 is selected, the copy selects copy.Sections(1).DataElements(2).
                For sectionIndex As Integer = 0 To Sections.Count - 1
                    If Sections(sectionIndex) Is SelectedObject Then copy.SelectedObject = copy.Sections(sectionIndex)
                    For elementIndex As Integer = 0 To Sections(sectionIndex).DataElements.Count - 1
                        If Sections(sectionIndex).DataElements(elementIndex) Is SelectedObject Then
                            copy.SelectedObject = copy.Sections(sectionIndex).DataElements(elementIndex)
                        End If
                    Next
                Next
            End If
            Return copy
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Disposing the sections also disposes each section's elements through
            ' Section.Dispose.
            Sections.Dispose()
        End Sub

    End Class

    ''' <summary>
    ''' Sections of a document, or elements of a section: each item's Index is its place in the list.
    ''' </summary>
    Public Class DocObjectCollection(Of T As DocObject)
        Inherits ObjectModel.Collection(Of T)
        Implements ICloneable, IDisposable

        ''' <summary>
        ''' Add and Insert both pass through here, so every insertion renumbers the whole list.
        ''' Example: inserting x at 0 into [a, b] gives x.Index 0, a.Index 1 and b.Index 2.
        ''' </summary>
        Protected Overrides Sub InsertItem(index As Integer, item As T)
            MyBase.InsertItem(index, item)
            ResetIndexing()
        End Sub

        ''' <summary>
        ''' Renumbers after each removal, so later items move down by one; for example, removing
        ''' index 0 from [a, b, c] gives b.Index 0.
        ''' </summary>
        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            ResetIndexing()
        End Sub

        ''' <summary>
        ''' Inserting after the last index (Count - 1) appends to the end.
        ''' </summary>
        Public Sub InsertAfter(index As Integer, item As T)
            Insert(index + 1, item)
        End Sub

        Public Sub InsertBefore(index As Integer, item As T)
            ' A negative index is clamped to 0, so the item goes to the front.
            Insert(Math.Max(0, index), item)
        End Sub

        Public Sub RemoveItemAt(index As Integer)
            RemoveAt(index)
        End Sub

        ''' <summary>
        ''' Each item's Index is its position in the list, starting at 0.
        ''' </summary>
        Public Sub ResetIndexing()
            For i As Integer = 0 To Count - 1
                Items(i).Index = i
            Next
        End Sub

        ''' <summary>
        ''' Each item is cloned and added in order. Add renumbers the copies, so their Index values
        ''' match those of the originals.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim copy As New DocObjectCollection(Of T)
            For Each item As T In Me
                copy.Add(DirectCast(item.Clone(), T))
            Next
            Return copy
        End Function

        ''' <summary>
        ''' Each item is disposed first, then the list is cleared. Clear does not go through
        ''' RemoveItem, so no renumbering runs.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            For Each item As T In Me
                item.Dispose()
            Next
            Clear()
        End Sub

    End Class

    ''' <summary>
    ''' Base of the sections. The active element is where new elements go; in a two-column section
    ''' ActiveSegmentColumnIndex is the column they go to.
    ''' </summary>
    Public MustInherit Class Section
        Inherits DocObject

        Public Property DataElements As DocObjectCollection(Of Element) = New DocObjectCollection(Of Element)
        Public Property ActiveDataElementIndex As Integer
        Public Property ActiveSegmentColumnIndex As Integer
        Public Property SectionType As SectionTypeEnumeration
        ''' <summary>
        ''' Starts empty; AnswerBlockSection sets its own text.
        ''' </summary>
        Public Property ColumnType As String = String.Empty

        <Browsable(True), PropertyValueDisplayedAs(New String() {"", ""})>
        Public Property RestartNumbering As Boolean

        <Browsable(True), PropertyValueDisplayedAs(New String() {"", ""})>
        Public Property StartOnNewPage As Boolean

        <Browsable(True), Editor(GetType(Properties.Editors.EditorColor), GetType(Drawing.Design.UITypeEditor)), ForceEditor()>
        Public Property BackgroundColor As Color = Color.White

        ''' <summary>
        ''' The grid holds the spacing between 0 and 100 and the column width between 20 and 80.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {0, 100})>
        Public Property ColumnSpacing As Integer = 25

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {20, 80})>
        Public Property ColumnWidth As Integer = 50

        Public Property Padding As PaddingProperties = New PaddingProperties
        Public Property Border As BorderProperties = New BorderProperties

        Protected Sub New()
            ObjectType = ObjectTypeEnumeration.Section
            ' A new section starts with a zero-width border, so no frame is drawn until one is
            ' set.
            Border.LineWidth = 0
        End Sub

        ''' <summary>
        ''' The active element, or Nothing when the section has none. An index past the end falls
        ''' back to the last element.
        ''' </summary>
        Public Function AcquireActiveDataElement() As Element
            If DataElements.Count = 0 Then Return Nothing
            ' The index is repaired in place, not just for this call. Example: with 3 elements and
            ' an index of 7 or -1, the index becomes 2.
            If ActiveDataElementIndex < 0 OrElse ActiveDataElementIndex > DataElements.Count - 1 Then
                ActiveDataElementIndex = DataElements.Count - 1
            End If
            Return DataElements(ActiveDataElementIndex)
        End Function

        ''' <summary>
        ''' Puts a new element after the active one and makes it active.
        ''' </summary>
        Public Sub ProcessNewElement(newElement As Element)
            PasteNewElement(newElement, PastePositionEnumeration.PasteAfter)
        End Sub

        ''' <summary>
        ''' Places the element relative to the active one and then makes it active. Its SectionIndex
        ''' and column are set before insertion, so they are already correct when the collection
        ''' renumbers.
        ''' </summary>
        Public Sub PasteNewElement(newElement As Element, position As PastePositionEnumeration)
            If newElement Is Nothing Then Throw New ArgumentNullException(NameOf(newElement))
            ' Only a two-column section uses the active column. Every other section type puts new
            ' elements in column 0.
            If SectionType = SectionTypeEnumeration.TwoColumn Then
                newElement.AssignedColumnIndex = ActiveSegmentColumnIndex
            Else
                newElement.AssignedColumnIndex = 0
            End If
            newElement.SectionIndex = Index
            ' An empty section ignores position, and the element becomes index 0.
            If DataElements.Count = 0 Then
                DataElements.Add(newElement)
            ElseIf position = PastePositionEnumeration.PasteBefore Then
                DataElements.InsertBefore(AcquireActiveDataElement().Index, newElement)
            Else
                DataElements.InsertAfter(AcquireActiveDataElement().Index, newElement)
            End If
            ' After insertion, the collection has already set newElement.Index to its place.
            ' Example: with element 1 active, PasteAfter puts the new element at index 2, while
            ' PasteBefore puts it at index 1 and pushes the old active element to 2.
            ActiveDataElementIndex = newElement.Index
        End Sub

        ''' <summary>
        ''' Swaps the active element with the one above it and keeps it active. Returns False when
        ''' there is no element or it is already first.
        ''' </summary>
        Public Function MoveElementUp() As Boolean
            Dim activeElement As Element = AcquireActiveDataElement()
            If activeElement Is Nothing OrElse activeElement.Index = 0 Then Return False
            ' The target index is taken before removal. For example, the element at 3 is removed
            ' and reinserted at 2, and the element that was at 2 moves to 3.
            Dim newIndex As Integer = activeElement.Index - 1
            DataElements.RemoveItemAt(activeElement.Index)
            DataElements.Insert(newIndex, activeElement)
            ActiveDataElementIndex = newIndex
            Return True
        End Function

        Public Function MoveElementDown() As Boolean
            Dim activeElement As Element = AcquireActiveDataElement()
            ' Returns False for an empty section or when the active element is already last.
            If activeElement Is Nothing OrElse activeElement.Index >= DataElements.Count - 1 Then Return False
            Dim newIndex As Integer = activeElement.Index + 1
            DataElements.RemoveItemAt(activeElement.Index)
            ' After removal the list is one shorter, so inserting at the old index + 1 places the
            ' element after its former neighbour; [a, b, c] with b active becomes [a, c, b].
            DataElements.Insert(newIndex, activeElement)
            ActiveDataElementIndex = newIndex
            Return True
        End Function

        ''' <summary>
        ''' Gives a MemberwiseClone of a section its own elements, padding and border.
        ''' </summary>
        Public Overloads Function Clone(clonedSection As Section) As Section
            ' MemberwiseClone leaves the copy sharing these three objects with the original.
            ' Replacing them here lets edits to the copy leave the original untouched, and
            ' CloneBase then handles the members common to every DocObject.
            If clonedSection Is Nothing Then Throw New ArgumentNullException(NameOf(clonedSection))
            clonedSection.DataElements = DirectCast(DataElements.Clone(), DocObjectCollection(Of Element))
            clonedSection.Padding = DirectCast(Padding.Clone(), PaddingProperties)
            clonedSection.Border = DirectCast(Border.Clone(), BorderProperties)
            Return DirectCast(CloneBase(clonedSection), Section)
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            ' The Finally makes sure the base class still disposes even when disposing an element
            ' throws.
            Try
                If disposing Then DataElements.Dispose()
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

    End Class

    ''' <summary>
    ''' A one-column section that holds a cumulative answer block, named so the document can find it.
    ''' </summary>
    Public Class AnswerBlockSection
        Inherits Section

        ''' <summary>
        ''' The fixed type and name let the rest of the document tell this section apart from
        ''' activity sections.
        ''' </summary>
        Public Sub New()
            SectionType = SectionTypeEnumeration.AnswerBlock
            ColumnType = "(Answer Block)"
            Name = "Answer Block Section"
        End Sub

        ''' <summary>
        ''' Offers only the background, new-page, padding and border options. No column options
        ''' appear, since this section has one column.
        ''' </summary>
        Public Overrides Sub GetProperties(propGrid As PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))
            Dim envNode As PropertyEnumerator = propGrid.AppendRootCategory(1, "Section Options")
            envNode.Property.Tag = PropertyTagEnumeration.Category
            Dim myProp As PropertyEnumerator = propGrid.AppendProperty(envNode, 1, "Background Color", Me, "BackgroundColor", "")
            myProp.Property.Tag = PropertyTagEnumeration.Refresh
            myProp.Property.Comment = "The color used to display the section background. Press the ellipsis button to display the color selection dialog."
            myProp = propGrid.AppendProperty(envNode, 2, "Begin On New Page", Me, "StartOnNewPage", "")
            myProp.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            myProp.Property.Value.Look = New PropertyCheckboxLook
            myProp.Property.Tag = PropertyTagEnumeration.ChangePage
            myProp.Property.Comment = "Specifies whether section begins at top of new page."
            Padding.GetProperties(propGrid, envNode, "Padding")
            Border.GetProperties(propGrid, envNode, "Border")
        End Sub

        Public Overrides Function WriteElement(writer As XmlWriter) As XmlWriter
            If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
            ' The element is named after SectionType. Its children are the General properties,
            ' then the border and padding, then an Elements wrapper holding each element's own XML
            ' in list order.
            writer.WriteStartElement(SectionType.ToString(), "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = Border.WriteProperties(writer)
            writer = Padding.WriteProperties(writer)
            writer.WriteStartElement("Elements", "http://www.zallalor.com")
            For Each dataElement As Element In DataElements
                writer = dataElement.WriteElement(writer)
            Next
            writer.WriteEndElement()
            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' Writes the same section settings as WriteElement but leaves out the Elements block, so
        ''' options carry no content.
        ''' </summary>
        Public Overrides Function WriteOptions(writer As XmlWriter) As XmlWriter
            If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
            writer.WriteStartElement(SectionType.ToString(), "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = Border.WriteProperties(writer)
            writer = Padding.WriteProperties(writer)
            writer.WriteEndElement()
            Return writer
        End Function

        ''' <summary>
        ''' Reads the settings in the order WriteElement wrote them. A Nothing iterator leaves the
        ''' section unchanged.
        ''' </summary>
        Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub
            XmlUtilities.ReadProperties(iterator, Me, "General", "MySectionAnswerBlockProperties")
            Border.ReadProperties(iterator)
            Padding.ReadProperties(iterator)
        End Sub

        Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
            ReadElement(iterator)
            ' Options that are read back never make the section start on a new page, whatever was
            ' saved.
            StartOnNewPage = False
        End Sub

        Public Overrides Function Clone() As Object
            ' The copy first gets its own elements, padding and border through Clone(section),
            ' which also runs CloneBase.
            Return Clone(DirectCast(MemberwiseClone(), Section))
        End Function

    End Class

End Namespace
