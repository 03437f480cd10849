''' <summary>
''' Holds the data a templates editor works on: the template, object, name and shopping-item
''' collections and the path of the templates file. Each collection has a backing field that starts
''' as an empty collection, so the getters return an empty list rather than Nothing until a caller
''' assigns one. The setters store the caller's instance as given.
''' WordProblemActivity.UpdateProblemTemplates reads ProblemTemplates and FilePath after the dialog
''' closes with OK, and stores a clone of the collection so the activity keeps its own copy.
''' </summary>
Public Class ProblemTemplatesEditor
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    Private _problemTemplates As New MyCollections.TCollection(Of WordProblems.WordProblemTemplate)
    Private _problemObjects As New MyCollections.TCollection(Of WordProblems.ProblemObject)
    Private _problemNames As New MyCollections.TCollection(Of WordProblems.ProblemName)
    Private _problemShoppingItems As New MyCollections.TCollection(Of ConsumerMath.ShoppingItem)
    Private _filePath As String = String.Empty

    Public Property ProblemTemplates() As MyCollections.TCollection(Of WordProblems.WordProblemTemplate)
        Get
            Return _problemTemplates
        End Get
        Set(ByVal value As MyCollections.TCollection(Of WordProblems.WordProblemTemplate))
            _problemTemplates = value
        End Set
    End Property

    Public Property ProblemObjects() As MyCollections.TCollection(Of WordProblems.ProblemObject)
        Get
            Return _problemObjects
        End Get
        Set(ByVal value As MyCollections.TCollection(Of WordProblems.ProblemObject))
            _problemObjects = value
        End Set
    End Property

    Public Property ProblemNames() As MyCollections.TCollection(Of WordProblems.ProblemName)
        Get
            Return _problemNames
        End Get
        Set(ByVal value As MyCollections.TCollection(Of WordProblems.ProblemName))
            _problemNames = value
        End Set
    End Property

    Public Property ProblemShoppingItems() As MyCollections.TCollection(Of ConsumerMath.ShoppingItem)
        Get
            Return _problemShoppingItems
        End Get
        Set(ByVal value As MyCollections.TCollection(Of ConsumerMath.ShoppingItem))
            _problemShoppingItems = value
        End Set
    End Property

    Public Property FilePath() As String
        Get
            Return _filePath
        End Get
        Set(value As String)
            _filePath = value
        End Set
    End Property
End Class
