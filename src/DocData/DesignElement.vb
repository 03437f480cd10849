' Supplies the shared base for design elements, the document parts that are not exercises: each
' gets its own padding and border objects, plus flag/value pairs for a file, serial number and
' version number tag. The constructor marks the instance as a design element that is active. The
' exercise-set generation, exercise-set update and after-open setup hooks are sealed as empty
' bodies, so derived design elements inherit them and cannot override them. Cloning and disposal
' only pass through to Element, so padding, border and tag values are left for derived classes to
' copy.
Imports ZallaLor.MathResourceStudio7.Properties.Common

Namespace DocData

    Public MustInherit Class DesignElement

        Inherits Element

#Region "Public Properties"

        ''' <summary>
        ''' The setter stores the given instance itself, so whoever passed it keeps editing the same
        ''' object; EpigraphElement.Clone assigns a fresh clone here for that reason.
        ''' </summary>
        Public Property Padding() As PaddingProperties
            Get
                Return _padding
            End Get
            Set(ByVal value As PaddingProperties)
                _padding = value
            End Set
        End Property
        ''' <summary>
        ''' Every new element starts with its own PaddingProperties rather than a shared one.
        ''' </summary>
        Private _padding As New PaddingProperties

        Public Property Border() As BorderProperties
            Get
                Return _border
            End Get
            Set(ByVal value As BorderProperties)
                _border = value
            End Set
        End Property
        Private _border As New BorderProperties

        ''' <summary>
        ''' The flag and its values are independent: setting HasFileTag does not fill FilePath or
        ''' FileName, and clearing it does not empty them.
        ''' </summary>
        Public Property HasFileTag() As Boolean
            Get
                Return _hasFileTag
            End Get
            Set(ByVal value As Boolean)
                _hasFileTag = value
            End Set
        End Property
        Private _hasFileTag As Boolean

        Public Property FilePath() As String
            Get
                Return _filePath
            End Get
            Set(ByVal value As String)
                _filePath = value
            End Set
        End Property
        Private _filePath As String = String.Empty

        Public Property FileName() As String
            Get
                Return _fileName
            End Get
            Set(ByVal value As String)
                _fileName = value
            End Set
        End Property
        Private _fileName As String = String.Empty

        Public Property HasSerialNumberTag() As Boolean
            Get
                Return _hasSerialNumberTag
            End Get
            Set(ByVal value As Boolean)
                _hasSerialNumberTag = value
            End Set
        End Property
        Private _hasSerialNumberTag As Boolean

        Public Property SerialNumber() As String
            Get
                Return _serialNumber
            End Get
            Set(ByVal value As String)
                _serialNumber = value
            End Set
        End Property
        Private _serialNumber As String = String.Empty

        Public Property HasVersionNumberTag() As Boolean
            Get
                Return _hasVersionNumberTag
            End Get
            Set(ByVal value As Boolean)
                _hasVersionNumberTag = value
            End Set
        End Property
        Private _hasVersionNumberTag As Boolean

        Public Property VersionNumber() As String
            Get
                Return _versionNumber
            End Get
            Set(ByVal value As String)
                _versionNumber = value
            End Set
        End Property
        Private _versionNumber As String = String.Empty

#End Region

#Region "Constructor"

        ''' <summary>
        ''' Runs after Element's constructor has set ObjectType, so only ElementType and the active
        ''' flag are set here.
        ''' </summary>
        Protected Sub New()
            ElementType = Enumerations.ElementTypeEnumeration.DesignElement
            IsActiveActivity = True
        End Sub

#End Region

#Region "Public Methods"

        Public Overrides Sub Load()

        End Sub

        ''' <summary>
        ''' Sealed as empty, so any design element does nothing when an exercise set is generated or
        ''' updated.
        ''' </summary>
        Public NotOverridable Overrides Sub ExerciseSetGenerate()

        End Sub

        Public NotOverridable Overrides Sub ExerciseSetUpdate()

        End Sub

        Public Overrides Sub Refresh()

        End Sub

        ''' <summary>
        ''' False signals that no edit took place, the same meaning EpigraphElement's editors give
        ''' on cancel.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
            Return False
        End Function

        Public NotOverridable Overrides Sub SetupAfterOpen(ByVal width As Integer)

        End Sub

        ''' <summary>
        ''' Element.Clone copies the item collection and property expansion into the given object
        ''' and returns that same object; it must already be a DesignElement or the DirectCast
        ''' throws InvalidCastException, and Nothing makes the base throw ArgumentNullException.
        ''' </summary>
        Public Overloads Function Clone(ByVal clonedDesignElement As Element) As DesignElement
            clonedDesignElement = DirectCast(MyBase.Clone(clonedDesignElement), DesignElement)

            Return DirectCast(clonedDesignElement, DesignElement)
        End Function

#End Region

#Region "IDisposable Support"

        Private disposedValue As Boolean

        ''' <summary>
        ''' Return inside Try still runs Finally, so a repeated call reaches MyBase.Dispose, where
        ''' each level's own disposedValue stops repeated work.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                If disposedValue Then Return
                If disposing Then
                End If
                disposedValue = True
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

#End Region

    End Class

End Namespace
