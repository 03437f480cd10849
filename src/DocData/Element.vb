' Defines the abstract element placed in document columns: it carries column, position, page and
' section data, an item collection, instructions, title, answer bank and answer flags. It declares
' the hooks every concrete element must supply: loading, adding itself to a display column,
' refresh, exercise-set generate and update, setup after opening, item editing and font and color
' changes. Optional hooks (the EditElement1 to EditElement5 editors, answer bank display, key
' color, column fitting, options control) default to doing nothing or returning False or Nothing.
' Clone copies the items and property expansion into a supplied object, and Dispose releases the
' items before the base releases the expansion.
Imports ZallaLor.MathResourceStudio7.Enumerations

Namespace DocData

    Public MustInherit Class Element

        Inherits DocObject

#Region "Public Properties"

        ''' <summary>
        ''' Browsable(True) keeps this value visible to property grids that honour the attribute.
        ''' </summary>
        <System.ComponentModel.Browsable(True)>
        Public Property AssignedColumnIndex() As Integer
            Get
                Return _assignedColumnIndex
            End Get
            Set(value As Integer)
                _assignedColumnIndex = value
            End Set
        End Property
        Private _assignedColumnIndex As Integer

        Public Property BlockMessages() As Boolean
            Get
                Return _blockMessages
            End Get
            Set(ByVal value As Boolean)
                _blockMessages = value
            End Set
        End Property
        Private _blockMessages As Boolean

        ''' <summary>
        ''' Read-only from outside; Clone writes the backing field _items directly so the copy gets
        ''' its own collection.
        ''' </summary>
        Public ReadOnly Property Items As Items.ItemCollection = New Items.ItemCollection

        Public Property Instructions As SetInstructions = New SetInstructions
        Public Property Title As SetTitle = New SetTitle
        Public Property AnswerBank As AnswerBank = New AnswerBank

        Public Property ElementSubtype As String = String.Empty
        Public Property Height As Integer
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property PageStart As Integer
        Public Property SectionIndex As Integer

        Public Property IsDesignGroup As Boolean
        Public Property IsTemplate As Boolean
        Public Property IsActiveActivity As Boolean
        Public Property HasAnswerBank As Boolean
        ''' <summary>
        ''' Backed by _noAnswers, whose name differs from the property.
        ''' </summary>
        Public Property HasNoAnswers() As Boolean
            Get
                Return _noAnswers
            End Get
            Set(value As Boolean)
                _noAnswers = value
            End Set
        End Property
        Private _noAnswers As Boolean

#End Region

#Region "Constructor"

        ''' <summary>
        ''' Derived constructors run after this one and then set ElementType, as DesignElement does.
        ''' </summary>
        Protected Sub New()
            ObjectType = ObjectTypeEnumeration.Element
        End Sub

#End Region

#Region "Public MustOverride Methods and Functions"

        Public MustOverride Sub Load()
        Public Overridable Sub ShowAnswerBank()

        End Sub
        ''' <summary>
        ''' Implementations append a display element to the column and add its height to the
        ''' column's height; EpigraphElement shows the pattern.
        ''' </summary>
        Public MustOverride Sub AddToDisplayColumn(ByVal column As DisplayColumn)
        Public MustOverride Sub Refresh()
        Public MustOverride Sub ExerciseSetGenerate()
        Public MustOverride Sub ExerciseSetUpdate()
        Public MustOverride Sub SetupAfterOpen(width As Integer)

        ''' <summary>
        ''' Returning False means nothing changed; EpigraphElement overrides EditElement1 to open
        ''' its text selector.
        ''' </summary>
        Public Overridable Function EditElement1() As Boolean
            Return False
        End Function

        Public Overridable Function EditElement2() As Boolean
            Return False
        End Function

        Public Overridable Function EditElement3() As Boolean
            Return False
        End Function

        Public Overridable Function EditElement4() As Boolean
            Return False
        End Function

        Public Overridable Function EditElement5() As Boolean
            Return False
        End Function

        ''' <summary>
        ''' The property-id overload serves property grid buttons; EpigraphElement maps its Text and
        ''' Font button ids to editors here.
        ''' </summary>
        Public MustOverride Function EditItem(ByVal propertyId As PropertyIdEnumeration) As Boolean
        Public MustOverride Function EditItem(ByVal item As Items.Item) As Boolean
        Public MustOverride Sub ApplyFontChange(ByVal applyChangeTo As FontChangeEnumeration, ByVal newFont As Font)
        Public MustOverride Sub ApplyColorChange(ByVal applyChangeTo As ColorChangeEnumeration, ByVal newColor As Color)

        Public Overridable Sub ApplyKeyColorChange(newColor As Color)
        End Sub

        Public Overridable Sub AdjustQuestionsToFitColumnWidth(columnWidth As Integer, numberOfItemColumns As Integer)
        End Sub

        ''' <summary>
        ''' Nothing means the element offers no options control.
        ''' </summary>
        Public Overridable Function AcquireElementOptions() As UserControl
            Return Nothing
        End Function

#End Region

#Region "Clone Methods"

        ''' <summary>
        ''' The null check comes first because the next line writes into the target; the item
        ''' collection is cloned before CloneBase, and the same object is returned.
        ''' </summary>
        Public Overloads Function Clone(ByVal clonedElement As Element) As Element
            If clonedElement Is Nothing Then Throw New ArgumentNullException(NameOf(clonedElement))
            clonedElement._items = DirectCast(Items.Clone(), Items.ItemCollection)
            clonedElement = DirectCast(CloneBase(clonedElement), Element)
            Return clonedElement
        End Function

#End Region

#Region "IDisposable Support"

        Private disposedValue As Boolean

        ''' <summary>
        ''' Items are disposed before the Finally calls DocObject.Dispose, which disposes the
        ''' property expansion, so both run even after an early return.
        ''' </summary>
        Protected Overrides Sub Dispose(disposing As Boolean)
            Try
                If disposedValue Then Return
                If disposing Then
                    _items.Dispose()
                End If
                disposedValue = True
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

#End Region

    End Class

End Namespace
