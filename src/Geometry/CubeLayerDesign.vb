' Holds one layer of a cube stack: its width, depth, left indent and an optional rectangular
' cut-out, all counted in cubes, plus two collections of TopCubeLine items. WriteXml emits a
' "CubeLayerDesign" element with the plain properties, followed by the TopWidthLines and
' TopDepthLines collections. ReadXml restores them by the same element names, so a name changed in
' one method must change in the other. Clone keeps the value fields from MemberwiseClone and gives
' the copy its own collections.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports System.ComponentModel

Namespace Geometry
Public Class CubeLayerDesign
	Implements IWriteRead
	Implements System.ICloneable

#Region "Private variables"

	Private _topDepthLines As New TCollection(Of TopCubeLine)
	Private _topWidthLines As New TCollection(Of TopCubeLine)
	Private _widthInCubes As Integer
	Private _depthInCubes As Integer
	Private _isTopLayer As Boolean
	Private _leftIndentInCubes As Integer
	''' <summary>
	''' A new layer starts with its cut-out flagged on, while both cut-out sizes start at zero.
	''' </summary>
	Private _hasCutOut As Boolean = True
	''' <summary>
	''' CubesValueSet.CalculateSolution subtracts CutOutWidthInCubes times CutOutDepthInCubes from
	''' this layer's cube count, so with either size zero the layer counts in full.
	''' </summary>
	Private _cutOutWidthInCubes As Integer
	Private _cutOutDepthInCubes As Integer

#End Region

#Region "Public properties"

	Public Property TopDepthLines() As TCollection(Of TopCubeLine)
		Get
			Return _topDepthLines
		End Get
		Set(ByVal value As TCollection(Of TopCubeLine))
			_topDepthLines = value
		End Set
	End Property

	Public Property TopWidthLines() As TCollection(Of TopCubeLine)
		Get
			Return _topWidthLines
		End Get
		Set(ByVal value As TCollection(Of TopCubeLine))
			_topWidthLines = value
		End Set
	End Property

	<Browsable(True)>
	Public Property WidthInCubes() As Integer
		Get
			Return _widthInCubes
		End Get
		Set(ByVal value As Integer)
			_widthInCubes = value
		End Set
	End Property

	<Browsable(True)>
	Public Property DepthInCubes() As Integer
		Get
			Return _depthInCubes
		End Get
		Set(ByVal value As Integer)
			_depthInCubes = value
		End Set
	End Property

	<Browsable(True)>
	Public Property IsTopLayer() As Boolean
		Get
			Return _isTopLayer
		End Get
		Set(ByVal value As Boolean)
			_isTopLayer = value
		End Set
	End Property

	<Browsable(True)>
	Public Property LeftIndentInCubes() As Integer
		Get
			Return _leftIndentInCubes
		End Get
		Set(ByVal value As Integer)
			_leftIndentInCubes = value
		End Set
	End Property

	<Browsable(True)>
	Public Property HasCutOut() As Boolean
		Get
			Return _hasCutOut
		End Get
		Set(ByVal value As Boolean)
			_hasCutOut = value
		End Set
	End Property

	<Browsable(True)>
	Public Property CutOutWidthInCubes() As Integer
		Get
			Return _cutOutWidthInCubes
		End Get
		Set(ByVal value As Integer)
			_cutOutWidthInCubes = value
		End Set
	End Property

	<Browsable(True)>
	Public Property CutOutDepthInCubes() As Integer
		Get
			Return _cutOutDepthInCubes
		End Get
		Set(ByVal value As Integer)
			_cutOutDepthInCubes = value
		End Set
	End Property


#End Region

#Region "Xml and cloning methods"

	Public Sub ReadXml(ByVal myIterator As XPathNodeIterator) Implements IWriteRead.ReadXml
		' A Nothing iterator leaves every property and both collections as they were.
		If Not myIterator Is Nothing Then
			XmlUtilities.ReadProperties(myIterator, Me)
			TopDepthLines.ReadXml(myIterator, "TopDepthLines", "Geometry.TopCubeLine")
			TopWidthLines.ReadXml(myIterator, "TopWidthLines", "Geometry.TopCubeLine")
		End If
	End Sub

	Friend Function WriteXml(ByVal myWriter As XmlWriter) As XmlWriter
		myWriter.WriteStartElement("CubeLayerDesign")
		' Passing an empty string writes the properties without a group name, whereas
		' CubesValueSet writes its own under "General".
		myWriter = XmlUtilities.WriteProperties(myWriter, Me, String.Empty)
		'Write TopWidthLines:
		myWriter = Me.TopWidthLines.WriteXml(myWriter, "TopWidthLines")
		'Write Depthlines:
		myWriter = Me.TopDepthLines.WriteXml(myWriter, "TopDepthLines")
		myWriter.WriteEndElement()
		Return myWriter
	End Function

	''' <summary>
	''' Callers using the interface reach the Friend WriteXml through this private implementation,
	''' so both paths produce the same element.
	''' </summary>
	Private Function WriteXml1(ByVal writer As XmlWriter) As XmlWriter Implements IWriteRead.WriteXml
		Return WriteXml(writer)
	End Function

	Public Function Clone() As Object Implements System.ICloneable.Clone
		Dim myNewCubelayer As CubeLayerDesign = CType(Me.MemberwiseClone, CubeLayerDesign)
		' MemberwiseClone copies only the collection references; without these two assignments the
		' copy and the original would edit the same line lists.
		myNewCubelayer.TopDepthLines = CType(Me.TopDepthLines.Clone, TCollection(Of TopCubeLine))
		myNewCubelayer.TopWidthLines = CType(Me.TopWidthLines.Clone, TCollection(Of TopCubeLine))
		Return myNewCubelayer
	End Function

#End Region

End Class
End Namespace
