' Holds an angle's base and sweep, the task type and the solution text shown for the exercise.
' CalculateSolution builds the solution from the sweep and the task. WriteXml saves base, sweep
' and solution as attributes of a valueSet element, and ReadXml reads them back in that same
' order. The task is not written, so loading restores the stored solution text rather than
' recomputing it.
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath

Public Class AnglesValueSet
    Implements ICloneable

#Region "Instance Variables"
    Private _angleBase As Integer
    Private _angleSweep As Integer
    Private _solution As String
    Private _task As AnglesTaskEnumeration
#End Region

#Region "Instance Properties"
    Public Property AngleBase As Integer
        Get
            Return _angleBase
        End Get
        Set(ByVal value As Integer)
            _angleBase = value
        End Set
    End Property

    Public Property AngleSweep As Integer
        Get
            Return _angleSweep
        End Get
        Set(ByVal value As Integer)
            _angleSweep = value
        End Set
    End Property

    Public Property Solution As String
        Get
            Return _solution
        End Get
        Set(ByVal value As String)
            _solution = value
        End Set
    End Property

    Public Property Task As AnglesTaskEnumeration
        Get
            Return _task
        End Get
        Set(ByVal value As AnglesTaskEnumeration)
            _task = value
        End Set
    End Property
#End Region

#Region "Instance Methods"
    Public Sub CalculateSolution()
        Dim TypeOfAngle As String = String.Empty

        ' Cases are tried in order: 45 gives Acute, 120 Obtuse, 180 Straight and 270 Reflex, and
        ' any negative sweep counts as Acute.
        Select Case Me.AngleSweep
            Case 90
                TypeOfAngle = "Right"
            Case Is < 90
                TypeOfAngle = "Acute"
            Case 91 To 179
                TypeOfAngle = "Obtuse"
            Case 180
                TypeOfAngle = "Straight"
            Case Is > 180
                TypeOfAngle = "Reflex"
        End Select

        ' If Task matches no case, Solution keeps its previous value.
        Select Case Me.Task
            Case AnglesTaskEnumeration.Classify
                Me.Solution = TypeOfAngle
            Case AnglesTaskEnumeration.Measure
                ' Example: sweep 120 gives "120" followed by Chr(186); ClassifyAndMeasure adds a
                ' space and "Obtuse".
                Me.Solution = CStr(Me.AngleSweep) & CStr(Chr(186))
            Case AnglesTaskEnumeration.ClassifyAndMeasure
                Me.Solution = CStr(Me.AngleSweep) & CStr(Chr(186)) & " " & TypeOfAngle
        End Select
    End Sub

#Region "Save and Load XML"

    Public Function WriteXml(writer As XmlWriter) As XmlWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("angleBase", Me.AngleBase.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("angleSweep", Me.AngleSweep.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("solution", Me.Solution)
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Attributes are read by position, not by name, so their order must stay angleBase,
    ''' angleSweep, solution, as WriteXml writes them.
    ''' </summary>
    Public Sub ReadXml(iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then

            ' The iterator's current node must be the valueSet element so that its first attribute
            ' is angleBase.
            iterator.Current.MoveToFirstAttribute()
            Me.AngleBase = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            Me.AngleSweep = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            Me.Solution = iterator.Current.Value
        End If
    End Sub

#End Region

#End Region

#Region "Cloneable Interface Implementation"
    ''' <summary>
    ''' All fields are integers, an enumeration or an immutable String, so a shallow copy is
    ''' independent of the original.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone
    End Function
#End Region
End Class
