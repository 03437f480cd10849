''' <summary>
''' Holds the word-problem resources a derived exercise set draws from: templates, two object lists,
''' names and shopping items. For each resource it also keeps the file it came from and a display
''' label. Each resource follows one pattern. A Load method reads the file when the path exists;
''' otherwise it falls back to built-in defaults and clears the path. An edit method hands a clone
''' of the collection and its path to a modal editor. On OK it stores a clone of the edited result,
''' derives the path and label again the same way, and regenerates the exercises. As a result, an
''' empty path always pairs with a "default" label.
''' </summary>
Public MustInherit Class WordProblemActivity
    Inherits DocData.ExerciseSet
    'Word Problems templates, objects, names, shopping items
    Private _problemTemplates As New MyCollections.TCollection(Of ZallaLor.MathResourceStudio7.WordProblems.WordProblemTemplate)
    ''' <summary>
    ''' Two independent object collections, each with its own label (ObjectsEditor1/2) and path
    ''' (Objects1/2FilePath). EditElement2 edits the first and EditElement5 edits the second.
    ''' </summary>
    Private _problemObjects1 As New MyCollections.TCollection(Of ZallaLor.MathResourceStudio7.WordProblems.ProblemObject)
    Private _problemObjects2 As New MyCollections.TCollection(Of ZallaLor.MathResourceStudio7.WordProblems.ProblemObject)
    Private _problemNames As New MyCollections.TCollection(Of ZallaLor.MathResourceStudio7.WordProblems.ProblemName)
    Private _problemShoppingItems As New MyCollections.TCollection(Of ZallaLor.MathResourceStudio7.ConsumerMath.ShoppingItem)

    ''' <summary>
    ''' Setting any collection property replaces the reference only. Exercises are regenerated only
    ''' by the edit methods, not by these setters.
    ''' </summary>
    Public Property ProblemTemplates() As MyCollections.TCollection(Of ZallaLor.MathResourceStudio7.WordProblems.WordProblemTemplate)
        Get
            Return _problemTemplates
        End Get
        Set(ByVal value As MyCollections.TCollection(Of ZallaLor.MathResourceStudio7.WordProblems.WordProblemTemplate))
            _problemTemplates = value
        End Set
    End Property

    Public Property ProblemObjects1() As MyCollections.TCollection(Of ZallaLor.MathResourceStudio7.WordProblems.ProblemObject)
        Get
            Return _problemObjects1
        End Get
        Set(ByVal value As MyCollections.TCollection(Of ZallaLor.MathResourceStudio7.WordProblems.ProblemObject))
            _problemObjects1 = value
        End Set
    End Property

    Public Property ProblemObjects2() As MyCollections.TCollection(Of ZallaLor.MathResourceStudio7.WordProblems.ProblemObject)
        Get
            Return _problemObjects2
        End Get
        Set(ByVal value As MyCollections.TCollection(Of ZallaLor.MathResourceStudio7.WordProblems.ProblemObject))
            _problemObjects2 = value
        End Set
    End Property

    Public Property ProblemNames() As MyCollections.TCollection(Of ZallaLor.MathResourceStudio7.WordProblems.ProblemName)
        Get
            Return _problemNames
        End Get
        Set(ByVal value As MyCollections.TCollection(Of ZallaLor.MathResourceStudio7.WordProblems.ProblemName))
            _problemNames = value
        End Set
    End Property

    Public Property ProblemShoppingItems() As MyCollections.TCollection(Of ZallaLor.MathResourceStudio7.ConsumerMath.ShoppingItem)
        Get
            Return _problemShoppingItems
        End Get
        Set(ByVal value As MyCollections.TCollection(Of ZallaLor.MathResourceStudio7.ConsumerMath.ShoppingItem))
            _problemShoppingItems = value
        End Set
    End Property

    'MODULE TEMPLATES & WP EDITOR
    ' Module templates editor
    Private _templatesEditor As String = String.Empty
    ' Module objects1 editor
    Private _objectsEditor1 As String = String.Empty
    ' Module objects2 editor
    Private _objectsEditor2 As String = String.Empty
    ' Module names editor
    Private _namesEditor As String = String.Empty
    ' Module shopping items editor
    Private _shoppingItemsEditor As String = String.Empty

    ''' <summary>
    ''' Editor label properties hold either a file name without its extension or a "default ..."
    ''' text. They carry ConverterGeneric and are Browsable, so they show in a property grid. Keep
    ''' each one in step with its matching file path property.
    ''' </summary>
    <System.ComponentModel.TypeConverter(GetType(ZallaLor.MathResourceStudio7.Properties.TypeConverters.ConverterGeneric)), System.ComponentModel.Browsable(True)>
    Public Property TemplatesEditor() As String
        Get
            Return _templatesEditor
        End Get
        Set(ByVal value As String)
            _templatesEditor = value
        End Set
    End Property

    <System.ComponentModel.TypeConverter(GetType(ZallaLor.MathResourceStudio7.Properties.TypeConverters.ConverterGeneric)), System.ComponentModel.Browsable(True)>
    Public Property ObjectsEditor1() As String
        Get
            Return _objectsEditor1
        End Get
        Set(ByVal value As String)
            _objectsEditor1 = value
        End Set
    End Property

    <System.ComponentModel.TypeConverter(GetType(ZallaLor.MathResourceStudio7.Properties.TypeConverters.ConverterGeneric)), System.ComponentModel.Browsable(True)>
    Public Property ObjectsEditor2() As String
        Get
            Return _objectsEditor2
        End Get
        Set(ByVal value As String)
            _objectsEditor2 = value
        End Set
    End Property

    <System.ComponentModel.TypeConverter(GetType(ZallaLor.MathResourceStudio7.Properties.TypeConverters.ConverterGeneric)), System.ComponentModel.Browsable(True)>
    Public Property NamesEditor() As String
        Get
            Return _namesEditor
        End Get
        Set(ByVal value As String)
            _namesEditor = value
        End Set
    End Property

    <System.ComponentModel.TypeConverter(GetType(ZallaLor.MathResourceStudio7.Properties.TypeConverters.ConverterGeneric)), System.ComponentModel.Browsable(True)>
    Public Property ShoppingItemsEditor() As String
        Get
            Return _shoppingItemsEditor
        End Get
        Set(ByVal value As String)
            _shoppingItemsEditor = value
        End Set
    End Property

    ''' <summary>
    ''' Path of the file the templates were loaded from. An empty path means the built-in defaults
    ''' are in use, and the Load and edit methods write it back as empty whenever the file is
    ''' missing.
    ''' </summary>
    Private _templatesFilePath As String = String.Empty
    <System.ComponentModel.Browsable(True)>
    Public Property TemplatesFilePath() As String
        Get
            Return _templatesFilePath
        End Get
        Set(value As String)
            _templatesFilePath = value
        End Set
    End Property

    Private _objects1FilePath As String = String.Empty
    <System.ComponentModel.Browsable(True)>
    Public Property Objects1FilePath() As String
        Get
            Return _objects1FilePath
        End Get
        Set(value As String)
            _objects1FilePath = value
        End Set
    End Property

    Private _objects2FilePath As String = String.Empty
    <System.ComponentModel.Browsable(True)>
    Public Property Objects2FilePath() As String
        Get
            Return _objects2FilePath
        End Get
        Set(value As String)
            _objects2FilePath = value
        End Set
    End Property

    Private _namesFilePath As String = String.Empty
    <System.ComponentModel.Browsable(True)>
    Public Property NamesFilePath() As String
        Get
            Return _namesFilePath
        End Get
        Set(value As String)
            _namesFilePath = value
        End Set
    End Property

    Private _shoppingItemsFilePath As String = String.Empty
    <System.ComponentModel.Browsable(True)>
    Public Property ShoppingItemsFilePath() As String
        Get
            Return _shoppingItemsFilePath
        End Get
        Set(value As String)
            _shoppingItemsFilePath = value
        End Set
    End Property

    ''' <summary>
    ''' Starts each activity with five exercises and sets the base-class HasExercisesPerRowLimited2
    ''' flag.
    ''' </summary>
    Public Sub New()
        HasExercisesPerRowLimited2 = True
        NumberOfExercises = 5
    End Sub
    ''' <summary>
    ''' File.Exists returns False for an empty or Nothing path, so an unset path falls through to
    ''' the defaults without an exception.
    ''' </summary>
    Public Sub LoadProblemObjects1()
        If IO.File.Exists(Objects1FilePath) Then
            ProblemObjects1 = WordProblems.ProblemUtilities.LoadObjects(Objects1FilePath)
            ObjectsEditor1 = IO.Path.GetFileNameWithoutExtension(Objects1FilePath)
        Else
            ProblemObjects1 = WordProblems.ProblemUtilities.GetDefaultObjects1
            ObjectsEditor1 = "default objects"
            ' Clears a path that points at a missing file, so the label "default objects" and the
            ' stored path never disagree.
            Objects1FilePath = String.Empty
        End If
    End Sub

    Public Sub LoadProblemObjects2()
        If IO.File.Exists(Objects2FilePath) Then
            ProblemObjects2 = WordProblems.ProblemUtilities.LoadObjects(Objects2FilePath)
            ObjectsEditor2 = IO.Path.GetFileNameWithoutExtension(Objects2FilePath)
        Else
            ProblemObjects2 = WordProblems.ProblemUtilities.GetDefaultObjects2
            ObjectsEditor2 = "default objects"
            Objects2FilePath = String.Empty
        End If
    End Sub

    Public Sub LoadProblemNames()
        If IO.File.Exists(NamesFilePath) Then
            ProblemNames = WordProblems.ProblemUtilities.LoadNames(NamesFilePath)
            NamesEditor = IO.Path.GetFileNameWithoutExtension(NamesFilePath)
        Else
            ProblemNames = WordProblems.ProblemUtilities.GetDefaultNames
            NamesEditor = "default names"
            NamesFilePath = String.Empty
        End If
    End Sub

    Public Sub LoadProblemShoppingItems()
        If IO.File.Exists(ShoppingItemsFilePath) Then
            ProblemShoppingItems = WordProblems.ProblemUtilities.LoadShoppingItems(ShoppingItemsFilePath)
            ShoppingItemsEditor = IO.Path.GetFileNameWithoutExtension(ShoppingItemsFilePath)
        Else
            ProblemShoppingItems = WordProblems.ProblemUtilities.GetDefaultShoppingItems
            ShoppingItemsEditor = "default shopping items"
            ShoppingItemsFilePath = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' Takes an editor the caller has already filled, shows it modally and returns True only when
    ''' the user confirms with OK. On Cancel nothing is changed and no regeneration happens.
    ''' </summary>
    Public Function UpdateProblemTemplates(ByVal editor As ProblemTemplatesEditor) As Boolean
        Dim result As DialogResult = editor.ShowDialog
        If result = Windows.Forms.DialogResult.OK Then
            ' Stores a clone, not the editor's own collection, so later changes made through the
            ' editor instance do not reach this activity.
            ProblemTemplates = CType(editor.ProblemTemplates.Clone, MyCollections.TCollection(Of WordProblems.WordProblemTemplate))
            TemplatesFilePath = editor.FilePath
            ' An empty path returned by the editor, or one whose file is gone, is reset to empty
            ' and labelled "default templates".
            If IO.File.Exists(TemplatesFilePath) Then
                TemplatesEditor = IO.Path.GetFileNameWithoutExtension(TemplatesFilePath)
            Else
                TemplatesEditor = "default templates"
                TemplatesFilePath = String.Empty
            End If
            ' Regenerates the exercises straight away so the set reflects the new templates; the
            ' caller learns about the change through the True result.
            Me.ExerciseSetGenerate()
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Edits the first object list. A Nothing collection is loaded first, because Clone is called
    ''' on it on the next line.
    ''' </summary>
    Public Overrides Function EditElement2() As Boolean
        If ProblemObjects1 Is Nothing Then
            LoadProblemObjects1()
        End If
        ' The editor receives a clone, so edits discarded with Cancel leave ProblemObjects1
        ' untouched. Using disposes the dialog on both return paths.
        Using editor As New WordProblems.ProblemObjects1Editor(CType(ProblemObjects1.Clone, MyCollections.TCollection(Of WordProblems.ProblemObject)), Objects1FilePath)
        Dim result As DialogResult = editor.ShowDialog
        If result = Windows.Forms.DialogResult.OK Then
            ProblemObjects1 = CType(editor.ProblemObjects.Clone, MyCollections.TCollection(Of WordProblems.ProblemObject))
            Objects1FilePath = editor.FilePath
            If IO.File.Exists(Objects1FilePath) Then
                ObjectsEditor1 = IO.Path.GetFileNameWithoutExtension(Objects1FilePath)
            Else
                ObjectsEditor1 = "default objects"
                Objects1FilePath = String.Empty
            End If
            Me.ExerciseSetGenerate()
            Return True
        Else
            Return False
        End If
        End Using
    End Function


    ''' <summary>
    ''' Edits the names collection in the same load, clone, confirm and regenerate sequence used for
    ''' the object lists.
    ''' </summary>
    Public Overrides Function EditElement3() As Boolean
        If ProblemNames Is Nothing Then
            LoadProblemNames()
        End If
        ' A clone goes to the editor so a cancelled edit cannot alter ProblemNames.
        Using editor As New WordProblems.ProblemNamesEditor(CType(ProblemNames.Clone, MyCollections.TCollection(Of WordProblems.ProblemName)), NamesFilePath)
        Dim result As DialogResult = editor.ShowDialog
        If result = Windows.Forms.DialogResult.OK Then
            ProblemNames = CType(editor.ProblemNames.Clone, MyCollections.TCollection(Of WordProblems.ProblemName))
            NamesFilePath = editor.FilePath
            If IO.File.Exists(NamesFilePath) Then
                NamesEditor = IO.Path.GetFileNameWithoutExtension(NamesFilePath)
            Else
                NamesEditor = "default names"
                NamesFilePath = String.Empty
            End If
            Me.ExerciseSetGenerate()
            Return True
        Else
            Return False
        End If
        End Using
    End Function

    ''' <summary>
    ''' Edits the shopping items with ConsumerMath.ShoppingItemsEditor, following the same sequence
    ''' and the same path and label reset.
    ''' </summary>
    Public Overrides Function EditElement4() As Boolean
        If ProblemShoppingItems Is Nothing Then
            LoadProblemShoppingItems()
        End If
        Using editor As New ConsumerMath.ShoppingItemsEditor(CType(ProblemShoppingItems.Clone, MyCollections.TCollection(Of ConsumerMath.ShoppingItem)), ShoppingItemsFilePath)
        Dim result As DialogResult = editor.ShowDialog
        If result = Windows.Forms.DialogResult.OK Then
            ProblemShoppingItems = CType(editor.ShoppingItems.Clone, MyCollections.TCollection(Of ConsumerMath.ShoppingItem))
            ShoppingItemsFilePath = editor.FilePath
            If IO.File.Exists(ShoppingItemsFilePath) Then
                ShoppingItemsEditor = IO.Path.GetFileNameWithoutExtension(ShoppingItemsFilePath)
            Else
                ShoppingItemsEditor = "default shopping items"
                ShoppingItemsFilePath = String.Empty
            End If
            Me.ExerciseSetGenerate()
            Return True
        Else
            Return False
        End If
        End Using
    End Function

    ''' <summary>
    ''' Edits the second object list using the same ProblemObjects1Editor class as the first, but
    ''' with ProblemObjects2, Objects2FilePath and ObjectsEditor2.
    ''' </summary>
    Public Overrides Function EditElement5() As Boolean
        If ProblemObjects2 Is Nothing Then
            LoadProblemObjects2()
        End If
        Using editor As New WordProblems.ProblemObjects1Editor(CType(ProblemObjects2.Clone, MyCollections.TCollection(Of WordProblems.ProblemObject)), Objects2FilePath)
        Dim result As DialogResult = editor.ShowDialog
        If result = Windows.Forms.DialogResult.OK Then
            ProblemObjects2 = CType(editor.ProblemObjects.Clone, MyCollections.TCollection(Of WordProblems.ProblemObject))
            Objects2FilePath = editor.FilePath
            If IO.File.Exists(Objects2FilePath) Then
                ObjectsEditor2 = IO.Path.GetFileNameWithoutExtension(Objects2FilePath)
            Else
                ObjectsEditor2 = "default objects"
                Objects2FilePath = String.Empty
            End If
            Me.ExerciseSetGenerate()
            Return True
        Else
            Return False
        End If
        End Using
    End Function
End Class
