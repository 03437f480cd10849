' Describes a whole cube stack as its overall height, depth and width in cubes and an ordered
' collection of CubeLayerDesign layers. WriteXml nests each layer's own element inside a "Layers"
' collection under a "CubeStackDesign" element. ReadXml reads the plain properties and then that
' collection back. Clone gives the copy its own Layers collection.
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports System.ComponentModel
Imports System.Xml
Namespace Geometry
Public Class CubeStackDesign
	Implements System.ICloneable

#Region "Private variables"

	''' <summary>
	''' CubesValueSet.CalculateSolution walks this collection and sums the cubes of each layer to
	''' get the answer.
	''' </summary>
	Private _layers As New TCollection(Of CubeLayerDesign)
	Private _heightInCubes As Integer
	Private _depthInCubes As Integer
	Private _widthInCubes As Integer

#End Region


#Region "Public properties"

	Public Property Layers() As TCollection(Of CubeLayerDesign)
		Get
			Return _layers
		End Get
		Set(ByVal value As TCollection(Of CubeLayerDesign))
			_layers = value
		End Set
	End Property

	<Browsable(True)>
	Public Property HeightInCubes() As Integer
		Get
			Return _heightInCubes
		End Get
		Set(ByVal value As Integer)
			_heightInCubes = value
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
	Public Property WidthInCubes() As Integer
		Get
			Return _widthInCubes
		End Get
		Set(ByVal value As Integer)
			_widthInCubes = value
		End Set
	End Property


#End Region

#Region "Xml and cloning methods"

	Public Sub ReadXml(ByVal myIterator As XPathNodeIterator)
		If Not myIterator Is Nothing Then
			XmlUtilities.ReadProperties(myIterator, Me)
			' The type string names the item class in the same Namespace.Class form as
			' CubeLayerDesign, so renaming that class or namespace affects this argument.
			Layers.ReadXml(myIterator, "Layers", "Geometry.CubeLayerDesign")
		End If
	End Sub

	Friend Function WriteXml(ByVal myWriter As XmlWriter) As XmlWriter
		myWriter.WriteStartElement("CubeStackDesign")
		myWriter = XmlUtilities.WriteProperties(myWriter, Me, String.Empty)
		myWriter = Me.Layers.WriteXml(myWriter, "Layers")
		myWriter.WriteEndElement()
		Return myWriter
	End Function

	Public Function Clone() As Object Implements System.ICloneable.Clone
		Dim myNewCubesetdesign As CubeStackDesign = CType(Me.MemberwiseClone, CubeStackDesign)
		' MemberwiseClone leaves both objects pointing at one Layers collection; this replaces it
		' in the copy with a cloned collection.
		myNewCubesetdesign.Layers = CType(Me.Layers.Clone, TCollection(Of CubeLayerDesign))
		Return myNewCubesetdesign
	End Function

#End Region


End Class
End Namespace
