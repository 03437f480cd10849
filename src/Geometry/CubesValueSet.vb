' Pairs a CubeStackDesign with the answer text counted from it. CalculateSolution fills Solution
' from the layers. WriteXml writes a "ValueSet" element with the properties in the "General" group
' followed by the stack design; ReadXml reads those properties, advances the iterator twice and
' hands it to the stack design. Clone gives the copy its own stack design.
Imports System.Xml
Imports System.Xml.XPath
Imports System.ComponentModel

Namespace Geometry
Public Class CubesValueSet
	Implements System.ICloneable

#Region "Private variables"

	Private _stackDesign As New CubeStackDesign
	' Cubeset solution string
	Private _solution As String

#End Region

#Region "Public properties"

	Public Property StackDesign() As CubeStackDesign
		Get
			Return _stackDesign
		End Get
		Set(ByVal value As CubeStackDesign)
			_stackDesign = value
		End Set
	End Property

	<Browsable(True)>
	Public Property Solution() As String
		Get
			Return _solution
		End Get
		Set(ByVal value As String)
			_solution = value
		End Set
	End Property

	''' <summary>
	''' Each layer contributes its width times depth minus its cut-out width times cut-out depth,
	''' and the total is stored as text.
	''' </summary>
	Public Sub CalculateSolution()

		Dim volume As Integer
		Dim layerVolume As Integer
		For Each myLayer As CubeLayerDesign In Me.StackDesign.Layers
			' A 4 by 3 layer with a 2 by 1 cut-out gives 10 and a plain 4 by 3 layer with zero
			' cut-out sizes gives 12, so Solution is "22"; with no layers it is "0".
			layerVolume = myLayer.WidthInCubes * myLayer.DepthInCubes - (myLayer.CutOutWidthInCubes * myLayer.CutOutDepthInCubes)
			volume += layerVolume
		Next
		Solution = CStr(volume)

	End Sub

#End Region

#Region "Xml and cloning methods"

	Public Function WriteXml(ByVal myWriter As XmlWriter) As XmlWriter
		myWriter.WriteStartElement("ValueSet")
		myWriter = XmlUtilities.WriteProperties(myWriter, Me, "General")
		'Valueset; 
		myWriter = Me.StackDesign.WriteXml(myWriter)
		myWriter.WriteEndElement()
		Return myWriter
	End Function

	Public Sub ReadXml(ByVal myIterator As XPathNodeIterator)
		If Not myIterator Is Nothing Then
			XmlUtilities.ReadProperties(myIterator, Me, "General", False)
			myIterator.MoveNext() ' To arrive at relevant next element in Xml file
			myIterator.MoveNext()
			StackDesign.ReadXml(myIterator)
		End If
	End Sub

	Public Function Clone() As Object Implements System.ICloneable.Clone
		Dim myNewValueSet As CubesValueSet = CType(Me.MemberwiseClone, CubesValueSet)
		' The copy gets its own stack design rather than sharing the one MemberwiseClone copied by
		' reference.
		myNewValueSet.StackDesign = CType(Me.StackDesign.Clone, CubeStackDesign)
		Return myNewValueSet
	End Function

#End Region


End Class
End Namespace
