' Persists component-style settings objects to XML and back by reflection, and supplies helpers
' for opening, reading and writing the application's XML data files. WriteProperties walks an
' object's public properties and emits one property element per Browsable property of a supported
' type, optionally inside a namespaced wrapper element. The ReadProperties overloads locate that
' wrapper, or an alternate name, and hand its child elements to ProcessReadProperties, which looks
' each property up by name and converts the stored string back to the property's type. Fonts and
' colors are normally stored as text or ARGB integers, but values beginning with a fixed base64
' marker are decoded by binary deserialization restricted through DrawingTypesBinder. The
' remaining routines load XML documents with no resolver, check the stored file type, write header
' comments and the Info block, and collect text nodes from change files.
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Runtime.Serialization
Imports System.Text
Imports System.Xml
Imports System.Xml.XPath

Imports ZallaLor.MathResourceStudio7.Enumerations

Friend Module XmlUtilities

#Region "Component-Based Objects Writer and Reader"

	''' <summary>
	''' Writes each Browsable property of a supported type as a property element with name, type and
	''' value attributes, in that order. ProcessReadProperties depends on that order, since it reads
	''' the first attribute as the name and the third as the value. Returns the same writer so calls
	''' can be chained.
	''' </summary>
	Public Function WriteProperties(ByVal writer As XmlWriter, _
							  ByVal properties As Object, _
							  ByVal prefix As String) As XmlWriter

		If writer Is Nothing Then Throw New ArgumentNullException("writer")
		If properties Is Nothing Then Throw New ArgumentNullException("properties")

		Dim img As Image = Nothing
		Dim fnt As Font = Nothing
		Dim clr As Color = Nothing

		Try
			Dim val As String = String.Empty

			' An empty prefix writes the property elements straight into whatever element is open.
			' A non-empty prefix wraps them in an element of that name in the fixed namespace, and
			' the ReadProperties overloads look the wrapper up by the same name.
			If prefix <> String.Empty Then
				Try
					' If the writer refuses the start element with InvalidOperationException, the
					' method returns at once without writing any property.
					writer.WriteStartElement(prefix, "http://www.zallalor.com")
				Catch itoe As InvalidOperationException
					Return writer
				End Try
			End If

			' GetProperties returns only public properties, so nothing else is written. Output
			' order follows reflection order, which the readers do not rely on because they look
			' properties up by name.
			Dim propInfos As PropertyInfo() = properties.GetType().GetProperties()

			For Each propInfo As PropertyInfo In propInfos
				' Properties with no BrowsableAttribute, or marked Browsable(False), are skipped
				' because IsBrowsable returns False for both.
				If IsBrowsable(propInfo) Then
					val = propInfo.PropertyType.Name
					' Dispatch is on the short type name. Types that are not listed and are not
					' enums are silently left out of the output.
					Select Case val
						Case "Image"
							writer.WriteStartElement("property")
							writer.WriteAttributeString("name", propInfo.Name)
							writer.WriteAttributeString("type", propInfo.PropertyType.Name)
							img = DirectCast(propInfo.GetValue(properties, Nothing), Image)
							' The image is stored as base64 text produced by ImageUtilities, and
							' ProcessReadProperties reverses it with ImageFromBase64String.
							writer.WriteAttributeString("value", ImageUtilities.ImageToBase64String(img))
							writer.WriteEndElement()
						Case "Font"
							writer.WriteStartElement("property")
							writer.WriteAttributeString("name", propInfo.Name)
							writer.WriteAttributeString("type", propInfo.PropertyType.Name)
							fnt = DirectCast(propInfo.GetValue(properties, Nothing), Font)
							' Fonts are always written in the text form from
							' FontUtilities.GetStringFromFont. The marker-prefixed binary form is
							' only ever read, never written here.
							writer.WriteAttributeString("value", FontUtilities.GetStringFromFont(fnt))
							writer.WriteEndElement()
						Case "Color"
							writer.WriteStartElement("property")
							writer.WriteAttributeString("name", propInfo.Name)
							writer.WriteAttributeString("type", propInfo.PropertyType.Name)
							clr = DirectCast(propInfo.GetValue(properties, Nothing), Color)
							' Colors are stored as their signed 32-bit ARGB value and read back
							' with Color.FromArgb. For example, opaque red 0xFFFF0000 is written
							' as -65536.
							writer.WriteAttributeString("value", CStr(clr.ToArgb()))
							writer.WriteEndElement()
						Case "String", "Int32", "Int64", "Boolean"
							writer.WriteStartElement("property")
							writer.WriteAttributeString("name", propInfo.Name)
							writer.WriteAttributeString("type", propInfo.PropertyType.Name)
							' Boolean values become True or False through CStr, which CBool on the
							' read side accepts.
							writer.WriteAttributeString("value", CStr(propInfo.GetValue(properties, Nothing)))
							writer.WriteEndElement()
						Case "Decimal", "Single", "Double"
							writer.WriteStartElement("property")
							writer.WriteAttributeString("name", propInfo.Name)
							writer.WriteAttributeString("type", propInfo.PropertyType.Name)
							' Decimal, Single and Double are formatted by CStr with the current
							' culture. On reading, Decimal text goes through
							' Utilities.DecimalStringToInvariantDecimal, while Single and Double
							' go back through CSng and CDbl.
							writer.WriteAttributeString("value", CStr(propInfo.GetValue(properties, Nothing)))
							writer.WriteEndElement()
						Case Else
							If propInfo.PropertyType.IsEnum Then
								writer.WriteStartElement("property")
								writer.WriteAttributeString("name", propInfo.Name)
								writer.WriteAttributeString("type", propInfo.PropertyType.Name)
								' Enum values go through CStr. ProcessReadProperties first reads
								' them back with CInt and falls back to name parsing for a few
								' known properties.
								writer.WriteAttributeString("value", CStr(propInfo.GetValue(properties, Nothing)))
								writer.WriteEndElement()
							End If
					End Select
				End If
			Next

			' Closes the wrapper opened above. The test must match the one that opened it so the
			' element nesting stays balanced.
			If prefix <> String.Empty Then writer.WriteEndElement()
		Catch exc As System.IO.IOException
			Utilities.ShowErrorMessage(exc.Message)
		Finally
		End Try

		Return writer
	End Function

	''' <summary>
	''' Finds the first child of the current node named prefix in the fixed namespace and loads
	''' properties from that element's children. With notReadString set, String properties are left
	''' untouched while every other supported type is still assigned.
	''' </summary>
	Public Sub ReadProperties(ByVal iterator As XPathNodeIterator, ByVal properties As Object, ByVal prefix As String, _
								Optional ByVal notReadString As Boolean = False)

		If iterator Is Nothing Then Throw New ArgumentNullException("iterator")
		If properties Is Nothing Then Throw New ArgumentNullException("properties")

		Dim iteratorParent As XPathNodeIterator = iterator.Current.SelectChildren(prefix, "http://www.zallalor.com")
		iteratorParent.MoveNext()
		Dim iteratorChildren As XPathNodeIterator = iteratorParent.Current.SelectChildren(XPathNodeType.Element)
		' Nothing is assigned when the wrapper has no element children, so the object keeps its
		' existing values.
		If iteratorChildren.Count > 0 Then
			ProcessReadProperties(iteratorChildren, properties, notReadString)
		End If
	End Sub

	''' <summary>
	''' Behaves like the first overload but tries altPrefix when no element named prefix exists, so
	''' files written with either wrapper name load. String properties are always read.
	''' </summary>
	Public Sub ReadProperties(ByVal iterator As XPathNodeIterator, ByVal properties As Object, _
							  ByVal prefix As String, ByVal altPrefix As String)

		If iterator Is Nothing Then Throw New ArgumentNullException("iterator")
		If properties Is Nothing Then Throw New ArgumentNullException("properties")

		Dim iteratorParent As XPathNodeIterator = iterator.Current.SelectChildren(prefix, "http://www.zallalor.com")
		iteratorParent.MoveNext()
		' Count covers all matches regardless of the iterator's position. The fallback is
		' therefore taken only when no element named prefix exists at all.
		If iteratorParent.Count < 1 Then
			iteratorParent = iterator.Current.SelectChildren(altPrefix, "http://www.zallalor.com")
			iteratorParent.MoveNext()
		End If

		Dim iteratorChildren As XPathNodeIterator = iteratorParent.Current.SelectChildren(XPathNodeType.Element)
		If iteratorChildren.Count > 0 Then
			ProcessReadProperties(iteratorChildren, properties, False)
		End If
	End Sub

	''' <summary>
	''' Tries prefix, then altPrefix1, then altPrefix2, and stops at the first name that has at
	''' least one matching child element.
	''' </summary>
	Public Sub ReadProperties(ByVal iterator As XPathNodeIterator, ByVal properties As Object, _
							  ByVal prefix As String, ByVal altPrefix1 As String, ByVal altPrefix2 As String)

		If iterator Is Nothing Then Throw New ArgumentNullException("iterator")
		If properties Is Nothing Then Throw New ArgumentNullException("properties")

		Dim iteratorParent As XPathNodeIterator = iterator.Current.SelectChildren(prefix, "http://www.zallalor.com")
		iteratorParent.MoveNext()
		If iteratorParent.Count < 1 Then
			iteratorParent = iterator.Current.SelectChildren(altPrefix1, "http://www.zallalor.com")
			iteratorParent.MoveNext()
		End If
		' Reached holding the altPrefix1 result when prefix had no match, so altPrefix2 is tried
		' only when both earlier names are absent.
		If iteratorParent.Count < 1 Then
			iteratorParent = iterator.Current.SelectChildren(altPrefix2, "http://www.zallalor.com")
			iteratorParent.MoveNext()
		End If

		Dim iteratorChildren As XPathNodeIterator = iteratorParent.Current.SelectChildren(XPathNodeType.Element)
		If iteratorChildren.Count > 0 Then
			ProcessReadProperties(iteratorChildren, properties, False)
		End If
	End Sub

	''' <summary>
	''' Reads each property element by attribute position, finds the public property of that name on
	''' the target object and converts the stored text to the property's type. InvalidCastException
	''' is caught per element, so one bad value skips just that property and the loop goes on.
	''' </summary>
	Private Sub ProcessReadProperties(ByVal iteratorChildren As XPathNodeIterator, ByVal properties As Object, ByVal notReadString As Boolean)

		If iteratorChildren Is Nothing Then Throw New ArgumentNullException("iteratorChildren")

		While iteratorChildren.MoveNext()
			Try
				' WriteProperties writes property elements with attributes only and no content, so
				' elements that have child nodes are skipped.
				If iteratorChildren.Current.HasChildren Then
					'' Do nothing.
				Else
					' Attributes are read by position, not by name: the first gives the property
					' name and the third the value, skipping the type. This matches the name,
					' type, value order that WriteProperties emits.
					iteratorChildren.Current.MoveToFirstAttribute()
					Dim pName As String = iteratorChildren.Current.Value
					iteratorChildren.Current.MoveToNextAttribute()
					iteratorChildren.Current.MoveToNextAttribute()
					Dim pValue As String = iteratorChildren.Current.Value
					' Moves the navigator back from the value attribute to the property element.
					iteratorChildren.Current.MoveToParent()

					' GetProperty matches the stored name case-sensitively against public
					' properties. Names with no matching property are ignored.
					Dim propInfo As PropertyInfo = properties.GetType().GetProperty(pName)
					If propInfo IsNot Nothing Then
						' This Browsable check mirrors WriteProperties, so non-browsable
						' properties are never set from file content.
						If IsBrowsable(propInfo) Then
							Dim typeName As String = propInfo.PropertyType.Name
							Select Case typeName
								Case "Image"
									Dim img As Image = ImageUtilities.ImageFromBase64String(pValue)
									propInfo.SetValue(properties, img, Nothing)
								Case "Font"
									Dim newFont As Font
									' Values of at least seven characters that begin with the
									' fixed base64 marker are decoded as binary-serialized
									' objects. Anything else, including shorter text, is parsed as
									' the text font form.
									If pValue.Length >= 7 Then
										If pValue.Substring(0, 7) = "AAEAAAD" Then
											newFont = DeserializeFontObject(pValue)
										Else
											newFont = FontUtilities.GetFontFromString(pValue)
										End If
									Else
										newFont = FontUtilities.GetFontFromString(pValue)
									End If
									propInfo.SetValue(properties, newFont, Nothing)
								Case "Color"
									Dim newColor As Color
									' The same marker test selects binary decoding for colors.
									' Otherwise the text must be an ARGB integer; for example,
									' -16777216 gives opaque black.
									If pValue.Length >= 7 Then
										If pValue.Substring(0, 7) = "AAEAAAD" Then
											newColor = DeserializeColorObject(pValue)
										Else
											newColor = Color.FromArgb(CInt(pValue))
										End If
									Else
										newColor = Color.FromArgb(CInt(pValue))
									End If
									propInfo.SetValue(properties, newColor, Nothing)
								Case "String"
									' notReadString lets a caller keep String properties already
									' set on the object.
									If Not notReadString Then propInfo.SetValue(properties, pValue, Nothing)
								Case "Int32"
									Dim result As Integer
									' Int32 uses TryParse, so unparseable text leaves the property
									' unchanged without throwing. Int64, Single, Double and
									' Boolean use VB conversions, whose InvalidCastException is
									' caught below.
									If Integer.TryParse(pValue, result) Then propInfo.SetValue(properties, result, Nothing)
								Case "Int64"
									propInfo.SetValue(properties, CLng(pValue), Nothing)
								Case "Decimal"
									propInfo.SetValue(properties, Utilities.DecimalStringToInvariantDecimal(pValue), Nothing)
								Case "Single"
									propInfo.SetValue(properties, CSng(pValue), Nothing)
								Case "Double"
									propInfo.SetValue(properties, CDbl(pValue), Nothing)
								Case "Boolean"
									propInfo.SetValue(properties, CBool(pValue), Nothing)
								Case Else
									If propInfo.PropertyType.IsEnum Then
										Try
											' If the text is a member name rather than a number,
											' CInt throws InvalidCastException and the name is
											' resolved in the Catch instead.
											propInfo.SetValue(properties, CInt(pValue), Nothing)
											' For ExercisesPerRow, the same number is also copied
											' into the limit properties it fits under, through
											' CorrectEnumerationAssignment.
											If propInfo.Name = "ExercisesPerRow" Then
												CorrectEnumerationAssignment(propInfo, properties, pValue)
											End If
										Catch ice As InvalidCastException
											' GetStringToEnumeration handles only a few named
											' properties and returns Nothing for all others.
											propInfo.SetValue(properties, GetStringToEnumeration(propInfo, pValue), Nothing)
										End Try
									End If
							End Select
						End If
					End If
				End If
			Catch ice As InvalidCastException
			Finally
			End Try
		End While
	End Sub

	''' <summary>
	''' Copies an ExercisesPerRow number into each ExercisesPerRowLimitN property whose N is at
	''' least that number. For example, 3 sets Limit4 and Limit5 to 3, while 1 sets Limit2, Limit4
	''' and Limit5. Zero, numbers above 5 and text that TryParse rejects (which leaves 0) change
	''' nothing. The target object must expose these properties, or SetValue is called on Nothing.
	''' </summary>
	Private Sub CorrectEnumerationAssignment(ByVal objProperty As PropertyInfo, ByVal properties As Object, ByVal propertyValue As String)
		Dim objPropertyInfoExtended As PropertyInfo = Nothing
		Dim enumerationString As String = String.Empty
		Dim assignmentValue As Integer
		Integer.TryParse(propertyValue, assignmentValue)

		Select Case assignmentValue
			Case 0
				'' Do nothing
			Case 1, 2
				enumerationString = "ExercisesPerRowLimit2"
				objPropertyInfoExtended = properties.GetType().GetProperty(enumerationString)
				objPropertyInfoExtended.SetValue(properties, CInt(propertyValue), Nothing)
				enumerationString = "ExercisesPerRowLimit4"
				objPropertyInfoExtended = properties.GetType().GetProperty(enumerationString)
				objPropertyInfoExtended.SetValue(properties, CInt(propertyValue), Nothing)
				enumerationString = "ExercisesPerRowLimit5"
				objPropertyInfoExtended = properties.GetType().GetProperty(enumerationString)
				objPropertyInfoExtended.SetValue(properties, CInt(propertyValue), Nothing)
			Case 3, 4
				enumerationString = "ExercisesPerRowLimit4"
				objPropertyInfoExtended = properties.GetType().GetProperty(enumerationString)
				objPropertyInfoExtended.SetValue(properties, CInt(propertyValue), Nothing)
				enumerationString = "ExercisesPerRowLimit5"
				objPropertyInfoExtended = properties.GetType().GetProperty(enumerationString)
				objPropertyInfoExtended.SetValue(properties, CInt(propertyValue), Nothing)
			Case 5
				enumerationString = "ExercisesPerRowLimit5"
				objPropertyInfoExtended = properties.GetType().GetProperty(enumerationString)
				objPropertyInfoExtended.SetValue(properties, CInt(propertyValue), Nothing)
		End Select
		objPropertyInfoExtended = properties.GetType().GetProperty(enumerationString)
	End Sub

	''' <summary>
	''' Maps stored enum text to a value for three properties, matched case-insensitively by
	''' declaring type and property name: AnswerBank.Columns, AnswerBank.Numbering and
	''' ExerciseSet.ExercisesPerRow. Enum.Parse is case-sensitive here. An unknown name raises
	''' ArgumentException, which is swallowed before falling through to the next check.
	''' </summary>
	Private Function GetStringToEnumeration(ByVal propInfo As PropertyInfo, ByVal propertyValue As String) As Object
		If propInfo.DeclaringType.Name.ToLower() = "answerbank" Then
			If propInfo.Name.ToLower() = "columns" Then
				Try
					' Parses by member name, then converts through CInt to return a value of the
					' enum type.
					Return CType(CInt(System.Enum.Parse(GetType(AnswerBankColumnsEnumeration), propertyValue)), AnswerBankColumnsEnumeration)
				Catch ae As ArgumentException
				End Try
			End If

			If propInfo.Name.ToLower() = "numbering" Then
				Try
					Dim leaderType As AnswerBankNumberingEnumeration
					' Two descriptive labels are mapped explicitly because they are not member
					' names. For example, "Uppercase Alphabetic" in any letter case becomes the
					' Uppercase member.
					Select Case propertyValue.ToLower()
						Case "lowercase alphabetic"
							leaderType = AnswerBankNumberingEnumeration.Lowercase
						Case "uppercase alphabetic"
							leaderType = AnswerBankNumberingEnumeration.Uppercase
						Case Else
							leaderType = CType(CInt(System.Enum.Parse(GetType(AnswerBankNumberingEnumeration), propertyValue)), AnswerBankNumberingEnumeration)
					End Select
					Return leaderType
				Catch ae As ArgumentException
				End Try
			End If
		End If

		If propInfo.DeclaringType.Name.ToLower() = "exerciseset" Then
			If propInfo.Name.ToLower() = "exercisesperrow" Then
				Try
					Return CType(CInt(System.Enum.Parse(GetType(QuestionsPerRowEnumeration), propertyValue)), QuestionsPerRowEnumeration)
				Catch ae As ArgumentException
				End Try
			End If
		End If

		' Returned for any other property and for text that none of the parses above accept.
		Return Nothing
	End Function

	''' <summary>
	''' Populates the properties of an object from an XML property container.
	''' </summary>
	''' <param name="iterator">XPathNodeIterator object positioned on the property container element.</param>
	''' <param name="properties">Properties object (like Appearance, etc.) needing the stored values.</param>
	Public Sub ReadProperties(ByVal iterator As XPathNodeIterator, ByVal properties As Object)

		If iterator Is Nothing Then Throw New ArgumentNullException("iterator")
		If properties Is Nothing Then Throw New ArgumentNullException("properties")

		Dim pName As String = String.Empty
		Dim pValue As String = String.Empty
		Dim propertyBag As String = String.Empty

		Dim propInfo As PropertyInfo

		Dim iterChildren As XPathNodeIterator
		Dim img As Image = Nothing
		Dim fnt As Font = Nothing
		Dim clr As Color = Nothing

		' Here the iterator itself sits on the container, so its element children are read
		' directly. Unlike ProcessReadProperties, there is no Browsable check, Double values are
		' not assigned, fonts are always parsed as text and colors always as ARGB integers.
		iterChildren = iterator.Current.SelectChildren(XPathNodeType.Element)
		If iterChildren.Count > 0 Then
			While iterChildren.MoveNext()
				Try
					' Uses the same positional attribute reading as ProcessReadProperties: the
					' first attribute is the name and the third is the value.
					iterChildren.Current.MoveToFirstAttribute()
					pName = iterChildren.Current.Value

					iterChildren.Current.MoveToNextAttribute()
					iterChildren.Current.MoveToNextAttribute()
					pValue = iterChildren.Current.Value

					iterChildren.Current.MoveToParent()

					propInfo = properties.GetType().GetProperty(pName)
					If propInfo IsNot Nothing Then
						propertyBag = propInfo.PropertyType.Name
						Select Case propertyBag
							Case "Image"
								img = ImageUtilities.ImageFromBase64String(pValue)
								propInfo.SetValue(properties, img, Nothing)
							Case "Font"
								fnt = FontUtilities.GetFontFromString(pValue)
								propInfo.SetValue(properties, fnt, Nothing)
							Case "Color"
								clr = Color.FromArgb(CInt(pValue))
								propInfo.SetValue(properties, clr, Nothing)
							Case "String"
								propInfo.SetValue(properties, pValue, Nothing)
							Case "Int32"
								' Int32 uses CInt here, so bad text throws InvalidCastException.
								' The Catch below then skips just this element.
								propInfo.SetValue(properties, CInt(pValue), Nothing)
							Case "Int64"
								propInfo.SetValue(properties, CLng(pValue), Nothing)
							Case "Decimal"
								propInfo.SetValue(properties, Utilities.DecimalStringToInvariantDecimal(pValue), Nothing)
							Case "Single"
								propInfo.SetValue(properties, CSng(pValue), Nothing)
							Case "Boolean"
								propInfo.SetValue(properties, CBool(pValue), Nothing)
							Case Else
								' Enums accept only numeric text here. A member name raises
								' InvalidCastException and leaves the property unchanged.
								If propInfo.PropertyType.IsEnum Then _
													propInfo.SetValue(properties, CInt(pValue), Nothing)
						End Select
					End If
				Catch ice As InvalidCastException
				Finally
				End Try
			End While

		End If

	End Sub
	''' <summary>
	''' Returns the Browsable flag of the first BrowsableAttribute found on the member. Members with
	''' no such attribute count as not browsable, so the reader and writer handle only properties
	''' explicitly marked Browsable(True).
	''' </summary>
	Public Function IsBrowsable(ByVal propertyInfo As MemberInfo) As Boolean
		If propertyInfo Is Nothing Then Throw New ArgumentNullException("propertyInfo")

		Dim attributes As Object() = propertyInfo.GetCustomAttributes(GetType(BrowsableAttribute), True)
		If attributes IsNot Nothing Then
			If attributes.Length > 0 Then
				Dim browse As BrowsableAttribute = DirectCast(attributes(0), BrowsableAttribute)
				Return browse.Browsable
			End If
		End If

		Return False
	End Function

#End Region

#Region "Change File Reader - Used when reading text change files"

	''' <summary>
	''' Loads an XML file and returns the values of all its text nodes, in document order, as
	''' strings. Returns Nothing, not an empty list, when the path is empty or Nothing, the file is
	''' absent, it cannot be opened or it is not well-formed XML. A valid document with no text
	''' yields an empty list.
	''' </summary>
	Public Function GetCustomTextCollection(ByVal filePath As String) As ArrayList

		Dim count As Integer = Nothing
		Dim customEntries As ArrayList = Nothing

		If filePath = String.Empty Then
			Return customEntries
		End If

		If Not System.IO.File.Exists(filePath) Then
			Return customEntries
		End If

		Dim fStream As FileStream = Nothing

		Try
			fStream = FileUtilities.OpenFileStreamReadOnly(filePath, True)

			If fStream Is Nothing Then
				Return customEntries
			End If

			Dim xmlDoc As New XmlDocument()
			' Clearing the resolver keeps the loader from fetching external DTDs or entities
			' referenced by the file.
			xmlDoc.XmlResolver = Nothing

			Try
				xmlDoc.Load(fStream)
			Catch xe As XmlException
				Return customEntries
			End Try

			Dim xpathNav As XPathNavigator = xmlDoc.CreateNavigator()
			If xpathNav Is Nothing Then
				Return customEntries
			End If

			Dim propertiesIterator As XPathNodeIterator = xpathNav.Select("/")
			Dim parse As XPathNavigator = propertiesIterator.Current
			' Only text nodes are collected, so element names and attribute values never appear in
			' the list.
			Dim iteratorChildren As XPathNodeIterator = parse.SelectDescendants( _
										XPathNodeType.Text, False)

			Dim entry As String

			customEntries = New ArrayList
			While iteratorChildren.MoveNext()
				count += 1
				entry = iteratorChildren.Current.Value.ToString()
				customEntries.Add(entry)
			End While

			Return customEntries

		Finally
			' This Finally block closes the stream on every return path, including the early
			' returns inside the Try.
			If fStream IsNot Nothing Then
				fStream.Close()
				fStream.Dispose()
			End If
		End Try
	End Function

	''' <summary>
	''' Writes the XML declaration and three fixed comments. It must be called before the root
	''' element, because WriteStartDocument is valid only at the start of output.
	''' </summary>
	Public Function WriteXmlDocHeader(ByVal writer As XmlWriter) As XmlWriter
		writer.WriteStartDocument()
		writer.WriteComment("Company Website: http://www.publisher.example")
		writer.WriteComment("Company Email: support@publisher.example")
		writer.WriteComment("Modifying this generated file will probably render it invalid.")
		Return writer
	End Function

	''' <summary>
	''' Creates an indented writer on the given stream that puts each attribute on its own line and
	''' uses the requested encoding. It then writes the declaration and three resource comments, so
	''' the caller continues with the root element. Returns Nothing for a missing stream or when
	''' XmlWriter.Create rejects the arguments.
	''' </summary>
	Public Function GetNewXmlWriter(ByVal fs As FileStream, ByVal encoding As Encoding) As XmlWriter
		If fs Is Nothing Then Return Nothing

		Dim writerSettings As New XmlWriterSettings()

		writerSettings.NewLineOnAttributes = True
		writerSettings.Indent = True
		writerSettings.Encoding = encoding

		Dim writer As XmlWriter = Nothing
		Try
			writer = XmlWriter.Create(fs, writerSettings)
		Catch ae As ArgumentNullException
			Return Nothing
		Catch ae As ArgumentException
			Return Nothing
		End Try

		writer.WriteStartDocument()
		writer.WriteComment(My.Resources.TextCompanyWebsite)
		writer.WriteComment(My.Resources.TextCompanyEmail)
		writer.WriteComment(My.Resources.MessageXMLWarning)

		Return writer
	End Function

#End Region

#Region "Data File Readers"

	''' <summary>
	''' Compares the file type recorded in a data file with matchFileType. It looks for an
	''' ApplicationInfo element in the fixed namespace, falling back to Info, and scans the first
	''' match's child elements. The last child named activity or filetype, in any letter case,
	''' supplies the value. The comparison is exact and case-sensitive, so a file with neither child
	''' matches only an empty matchFileType.
	''' </summary>
	Public Function DataFileTypeIsMatch(ByVal navigator As XPathNavigator, ByVal matchFileType As String) As Boolean
		Dim nodeType As String = String.Empty

		' The True argument lets the navigator's own node match as well as its descendants.
		Dim iterChildren As XPathNodeIterator = navigator.SelectDescendants("ApplicationInfo", "http://www.zallalor.com", True)
		If iterChildren.Count = 0 Then _
			iterChildren = navigator.SelectDescendants("Info", "http://www.zallalor.com", True)

		iterChildren.MoveNext()
		iterChildren = iterChildren.Current.SelectChildren(XPathNodeType.Element)

		If iterChildren.Count > 0 Then
			While iterChildren.MoveNext()
				' Name is the qualified name, so an element written with a prefix would not match.
				Dim namePart As String = iterChildren.Current.Name.ToLower()
				If namePart = "activity" OrElse _
				   namePart = "filetype" Then
					nodeType = iterChildren.Current.Value
				End If
			End While
		End If

		If nodeType <> matchFileType Then Return False

		Return True
	End Function

	''' <summary>
	''' Opens the file read-only and loads it with no resolver. If the file cannot be opened or
	''' parsed, it shows a warning and returns Nothing. The stream is disposed in Finally on every
	''' path; the loaded document does not need it afterwards.
	''' </summary>
	Public Function GetNewXmlDocumentForRead(ByVal filePath As String) As XmlDocument
		Dim fsP As FileStream = Nothing
		Try
			fsP = FileUtilities.OpenFileStreamReadOnly(filePath, False)

			If fsP Is Nothing Then Return Nothing

			Dim document As New XmlDocument()
			document.XmlResolver = Nothing
			Try : document.Load(fsP)
			Catch xe As XmlException
				Utilities.ShowWarningMessage("File cannot be accessed. Reason: " & xe.Message)
				Return Nothing
			Catch ioe As IOException
				Utilities.ShowWarningMessage("File cannot be accessed. Reason: " & ioe.Message)
				Return Nothing
			Catch oome As OutOfMemoryException
				' On OutOfMemoryException the method forces a collection, calls
				' Utilities.PauseForEvents(50), rewinds the stream and tries once more. A second
				' failure of any of the three kinds is reported and yields Nothing.
				GC.Collect()
				Utilities.PauseForEvents(50)
				fsP.Position = 0
				Try
					document.Load(fsP)
				Catch xe As XmlException
					Utilities.ShowWarningMessage("File cannot be accessed. Reason: " & xe.Message)
					Return Nothing
				Catch ioe As IOException
					Utilities.ShowWarningMessage("File cannot be accessed. Reason: " & ioe.Message)
					Return Nothing
				Catch mea As OutOfMemoryException
					Utilities.ShowWarningMessage("File cannot be accessed. Reason: " & mea.Message)
					Return Nothing
				End Try
			End Try

			Return document

		Finally
			If fsP IsNot Nothing Then fsP.Dispose()
		End Try
	End Function

	''' <summary>
	''' Decodes base64 text and binary-deserializes a Font from it, with DrawingTypesBinder limiting
	''' which types may be created. Any decode or deserialization failure that is caught falls back
	''' to FontUtilities.GetFullStyleSansSerifFont(9).
	''' </summary>
	Private Function DeserializeFontObject(ByVal fnt As String) As Font
		Dim bytes As Byte()

		Try : bytes = Convert.FromBase64String(fnt)
		Catch ae As ArgumentNullException
			Return FontUtilities.GetFullStyleSansSerifFont(9)
		Catch fe As FormatException
			Return FontUtilities.GetFullStyleSansSerifFont(9)
		End Try

		Dim ms As MemoryStream
		Try : ms = New MemoryStream(bytes)
		Catch ae As ArgumentNullException
			Return FontUtilities.GetFullStyleSansSerifFont(9)
		End Try

		Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
		' With this binder, any type outside the listed drawing types raises
		' SerializationException, which is caught below.
		bf.Binder = New DrawingTypesBinder()

		Try : Return DirectCast(bf.Deserialize(ms), Font)
		Catch tie As TargetInvocationException
		Catch se As SerializationException
		Catch sse As System.Security.SecurityException
		Catch ane As ArgumentNullException
		Finally
			If ms IsNot Nothing Then ms.Close()
		End Try

		Return FontUtilities.GetFullStyleSansSerifFont(9)
	End Function

	''' <summary>
	''' Color counterpart of DeserializeFontObject. Every caught failure, including a deserialized
	''' object that is not a Color, returns Color.Black.
	''' </summary>
	Public Function DeserializeColorObject(ByVal clr As String) As Color
		Dim bytes As Byte()

		Try : bytes = Convert.FromBase64String(clr)
		Catch ae As ArgumentNullException
			Return Color.Black
		Catch fe As FormatException
			Return Color.Black
		End Try

		Dim ms As MemoryStream
		Try : ms = New MemoryStream(bytes)
		Catch ae As ArgumentNullException
			Return Color.Black
		End Try

		Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
		bf.Binder = New DrawingTypesBinder()

		Try : Return DirectCast(bf.Deserialize(ms), Color)
		Catch tie As TargetInvocationException
		Catch se As SerializationException
		Catch sse As System.Security.SecurityException
		Catch ane As ArgumentNullException
		Catch ice As InvalidCastException
		Finally
			If ms IsNot Nothing Then ms.Close()
		End Try

		Return Color.Black
	End Function

#End Region

#Region "Data File Writer Support Routines"

	''' <summary>
	''' Writes an Info element holding the product name, the four version parts as separate elements
	''' and the file type. DataFileTypeIsMatch reads the FileType child of such an element to check
	''' the kind of file.
	''' </summary>
	Public Sub WriteApplicationInfo(ByVal writer As XmlWriter, ByVal fileType As String)

		writer.WriteStartElement("Info")

		Dim major As Integer = My.Application.Info.Version.Major
		Dim minor As Integer = My.Application.Info.Version.Minor
		Dim build As Integer = My.Application.Info.Version.Build
		Dim revision As Integer = My.Application.Info.Version.Revision

		writer.WriteElementString("Application", My.Application.Info.ProductName)
		writer.WriteElementString("VersionMajor", CStr(major))
		writer.WriteElementString("VersionMinor", CStr(minor))
		writer.WriteElementString("VersionBuild", CStr(build))
		writer.WriteElementString("VersionRevision", CStr(revision))
		writer.WriteElementString("FileType", fileType)

		writer.WriteEndElement()
	End Sub

	''' <summary>
	''' Writes three fixed comments without starting the document, so it can be called after the
	''' declaration has already been written.
	''' </summary>
	Public Sub WriteComments(ByVal writer As XmlWriter)
		writer.WriteComment("Company Website: http://www.publisher.example")
		writer.WriteComment("Company E-mail: support@publisher.example")
		writer.WriteComment("Modifying this generated file will probably render it invalid.")
	End Sub

#End Region

#Region "Common XML Mapping Routine Support"

	''' <summary>
	''' Turns a stored color value into a Color. Text longer than six characters that starts with
	''' the base64 marker is binary-deserialized; anything else must be an ARGB integer, so "-1"
	''' gives opaque white. There is no Catch here, so non-numeric text throws InvalidCastException
	''' to the caller.
	''' </summary>
	Public Function GetColorFromXmlString(ByVal propertyValue As String) As Color
		Dim clr As Color = Color.Black

		If propertyValue.Length > 6 AndAlso propertyValue.Substring(0, 7) = "AAEAAAD" Then
			clr = DeserializeColorObject(propertyValue)
		Else
			clr = Color.FromArgb(CInt(propertyValue))
		End If
		Return clr
	End Function

	''' <summary>
	''' Uses the same marker test for fonts. Values of six characters or fewer, including empty
	''' text, are not parsed and return the GetFullStyleSansSerifFont(10) default.
	''' </summary>
	Public Function GetFontFromXmlString(ByVal propertyValue As String) As Font
		Dim fnt As Font = FontUtilities.GetFullStyleSansSerifFont(10)

		If propertyValue.Length > 6 Then
			If propertyValue.Substring(0, 7) = "AAEAAAD" Then
				fnt = DeserializeFontObject(propertyValue)
			Else
				fnt = FontUtilities.GetFontFromString(propertyValue)
			End If
		End If
		Return fnt
	End Function

#End Region

End Module

''' <summary>
''' Limits binary deserialization of stored fonts and colors to the drawing types they need.
''' </summary>
Friend NotInheritable Class DrawingTypesBinder
	Inherits SerializationBinder

	''' <summary>
	''' Accepts only assembly names starting with System.Drawing, compared ordinally, and then only
	''' the five listed type names. Every other request, including a null assembly name, throws
	''' SerializationException, which both deserializers catch and turn into their default font or
	''' color.
	''' </summary>
	Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
		If assemblyName Is Nothing OrElse Not assemblyName.StartsWith("System.Drawing", StringComparison.Ordinal) Then
			Throw New SerializationException("Type not allowed.")
		End If

		Select Case typeName
			Case "System.Drawing.Font"
				Return GetType(Font)
			Case "System.Drawing.FontStyle"
				Return GetType(FontStyle)
			Case "System.Drawing.GraphicsUnit"
				Return GetType(GraphicsUnit)
			Case "System.Drawing.Color"
				Return GetType(Color)
			Case "System.Drawing.KnownColor"
				Return GetType(KnownColor)
		End Select

		Throw New SerializationException("Type not allowed.")
	End Function
End Class
