' Holds five Boolean flags that choose how graph data progresses, and exposes them for grid
' editing and XML saving. GetProperties adds a "Graph Progressions" sub-category of checkbox rows
' to a SmartPropertyGrid. Each row is bound by property name to this instance, so a grid edit goes
' through the public setters into the private fields. WriteProperties passes the same instance to
' XmlUtilities under the element name "DataProgressions". Arc starts True and the other four start
' False, and nothing in the class keeps the flags mutually exclusive.
Option Strict On
Imports VisualHint.SmartPropertyGrid

Namespace MakeALineGraph
Public Class GraphProgressions
    Implements IDisposable

#Region "Private Fields"
    Private _random As Boolean
    ''' <summary>
    ''' Arc is the only flag with a True initial value, so a new instance starts with the arc
    ''' progression on and the other four off.
    ''' </summary>
    Private _arc As Boolean = True
    Private _reverseArc As Boolean
    Private _ascending As Boolean
    Private _descending As Boolean
#End Region
#Region "Public Fields"
    <PropertyValueDisplayedAs(New String() {"", ""})>
    <System.ComponentModel.Browsable(True)>
    Public Property Random() As Boolean
        Get
            Return _random
        End Get
        Set(ByVal value As Boolean)
            ' Each setter stores only its own field and leaves the other flags unchanged, so
            ' several flags can be True at the same time.
            _random = value
        End Set
    End Property
    <PropertyValueDisplayedAs(New String() {"", ""})>
    <System.ComponentModel.Browsable(True)>
    Public Property Arc() As Boolean
        Get
            Return _arc
        End Get
        Set(ByVal value As Boolean)
            _arc = value
        End Set
    End Property
    <PropertyValueDisplayedAs(New String() {"", ""})>
    <System.ComponentModel.Browsable(True)>
    Public Property ReverseArc() As Boolean
        Get
            Return _reverseArc
        End Get
        Set(ByVal value As Boolean)
            _reverseArc = value
        End Set
    End Property
    <PropertyValueDisplayedAs(New String() {"", ""})>
    <System.ComponentModel.Browsable(True)>
    Public Property Ascending() As Boolean
        Get
            Return _ascending
        End Get
        Set(ByVal value As Boolean)
            _ascending = value
        End Set
    End Property
    <PropertyValueDisplayedAs(New String() {"", ""})>
    <System.ComponentModel.Browsable(True)>
    Public Property Descending() As Boolean
        Get
            Return _descending
        End Get
        Set(ByVal value As Boolean)
            _descending = value
        End Set
    End Property
#End Region
#Region "Public Methods"
    ''' <summary>
    ''' Builds the rows beneath the parent category that the caller passes in. All five rows receive
    ''' the same checkbox feel and look and the same Tag value, and they differ only in label, bound
    ''' property, image and comment text.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator)
        Dim categoryEnumerator As PropertyEnumerator = Nothing
        Dim subCategoryEnumerator As PropertyEnumerator = Nothing

        ' The returned enumerator becomes the parent of all five rows, so they appear grouped
        ' under this sub-category.
        categoryEnumerator = propGrid.AppendSubCategory(categoryEnum, 1, "Graph Progressions")

        ' The fifth argument must match a public property name on Me, because the grid reads and
        ' writes that property. Renaming a property without updating its string would break the
        ' row's binding.
        subCategoryEnumerator = propGrid.AppendProperty(categoryEnumerator, 2, "Arc", Me, "Arc", "")
        ' The registered checkbox feel together with PropertyCheckboxLook makes the Boolean value
        ' display and toggle as a checkbox.
        subCategoryEnumerator.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        subCategoryEnumerator.Property.Value.Look = New PropertyCheckboxLook
        ' The five rows take image indices 3 through 7 in the order they are appended.
        subCategoryEnumerator.Property.ImageIndex = 3
        subCategoryEnumerator.Property.Tag = ZallaLor.MathResourceStudio7.Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        subCategoryEnumerator.Property.Comment = "Data progresses in an arc."

        subCategoryEnumerator = propGrid.AppendProperty(categoryEnumerator, 2, "Reverse Arc", Me, "ReverseArc", "")
        subCategoryEnumerator.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        subCategoryEnumerator.Property.Value.Look = New PropertyCheckboxLook
        subCategoryEnumerator.Property.ImageIndex = 4
        subCategoryEnumerator.Property.Tag = ZallaLor.MathResourceStudio7.Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        subCategoryEnumerator.Property.Comment = "Data progresses in a reverse arc."

        subCategoryEnumerator = propGrid.AppendProperty(categoryEnumerator, 2, "Ascending", Me, "Ascending", "")
        subCategoryEnumerator.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        subCategoryEnumerator.Property.Value.Look = New PropertyCheckboxLook
        subCategoryEnumerator.Property.ImageIndex = 5
        subCategoryEnumerator.Property.Tag = ZallaLor.MathResourceStudio7.Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        subCategoryEnumerator.Property.Comment = "Data progresses in an ascending line."

        subCategoryEnumerator = propGrid.AppendProperty(categoryEnumerator, 2, "Descending", Me, "Descending", "")
        subCategoryEnumerator.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        subCategoryEnumerator.Property.Value.Look = New PropertyCheckboxLook
        subCategoryEnumerator.Property.ImageIndex = 6
        subCategoryEnumerator.Property.Tag = ZallaLor.MathResourceStudio7.Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        subCategoryEnumerator.Property.Comment = "Data progresses in a descending line."

        ' Random is appended last even though it is declared first, so the grid order is Arc,
        ' Reverse Arc, Ascending, Descending, Random.
        subCategoryEnumerator = propGrid.AppendProperty(categoryEnumerator, 2, "Random", Me, "Random", "")
        subCategoryEnumerator.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        subCategoryEnumerator.Property.Value.Look = New PropertyCheckboxLook
        subCategoryEnumerator.Property.ImageIndex = 7
        subCategoryEnumerator.Property.Tag = ZallaLor.MathResourceStudio7.Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        subCategoryEnumerator.Property.Comment = "Data is random."
    End Sub
    ''' <summary>
    ''' When writer is Nothing, nothing is written and Nothing is returned. Otherwise the writer
    ''' returned by XmlUtilities is passed back, so the caller can keep writing with it.
    ''' </summary>
    Public Overloads Function WriteProperties(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If Not (writer Is Nothing) Then
            writer = XmlUtilities.WriteProperties(writer, Me, "DataProgressions")
        End If

        WriteProperties = writer
    End Function
    Public Overloads Function ReadProperties(ByVal navigator As System.Xml.XPath.XPathNavigator) As Boolean
        Return True
    End Function
    ''' <summary>A copy with the same five flags; the flags are values, so it shares nothing.</summary>
    Public Function Clone() As GraphProgressions
        Return CType(MemberwiseClone(), GraphProgressions)
    End Function
#End Region

#Region "Internal IDisposable Implementation"
    Private disposedValue As Boolean ' To detect redundant calls
    ''' <summary>
    ''' No resources are held, so this method only records disposal. disposedValue is set on every
    ''' call, including repeated ones. The method is Overridable so a derived class can release its
    ''' own resources.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' Tells the runtime not to finalize this instance. No finalizer is declared here, so the
        ' call only matters for a derived type that adds one.
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
End Namespace
