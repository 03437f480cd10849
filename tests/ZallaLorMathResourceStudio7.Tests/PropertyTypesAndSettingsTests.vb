Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.Properties.TypeConverters

''' <summary>
''' The converters, expansion state and application settings are each written out and read back by a
''' fresh object. The values are compared to catch anything lost on the way.
''' </summary>
Public Class PropertyTypesAndSettingsTests

    <Fact>
    Public Sub ConverterGenericShowsPipeListAsCommasAndTakesItBack()
        Dim converter As New ConverterGeneric
        ' To show the list, the pipe separators become ", ". Reading it back trims the spaces
        ' around each item and rejoins them with "|", so "3, 4 ,5,8" becomes "3|4|5|8".
        Assert.Equal("3, 4, 5, 8", converter.ConvertToString("3|4|5|8"))
        Assert.Equal("3|4|5|8", converter.ConvertFromString("3, 4 ,5,8"))
        ' Text that is not a list stays as typed.
        Assert.Equal("Solve, then check.", converter.ConvertFromString("Solve, then check."))
    End Sub

    <Fact>
    Public Sub PropertyExpansionIsReadBackAsWritten()
        Dim expansion As New PropertyExpansion
        Dim general As New PropertyExpansionItem With {.DisplayName = "General", .Expanded = True}
        general.Children.Add(New PropertyExpansionItem With {.DisplayName = "Font", .Expanded = False})
        expansion.Children.Add(general)
        expansion.Children.Add(New PropertyExpansionItem With {.DisplayName = "Appearance", .Expanded = False})

        Dim text As New StringWriter
        Using writer As XmlWriter = XmlWriter.Create(text)
            ' The wrapper element in the program's namespace is the one the iterator is placed on
            ' before ReadProperties.
            writer.WriteStartElement("Element", "http://www.zallalor.com")
            expansion.WriteProperties(writer, NameOf(PropertyExpansion))
            writer.WriteEndElement()
        End Using

        Dim iterator As XPathNodeIterator = New XPathDocument(New StringReader(text.ToString)).CreateNavigator.SelectChildren(XPathNodeType.Element)
        iterator.MoveNext()
        Dim readBack As New PropertyExpansion
        readBack.ReadProperties(iterator)

        ' Both the two-level tree and each item's Expanded flag must survive the round trip.
        Assert.Equal(2, readBack.Children.Count)
        Assert.Equal("General", readBack.Children(0).DisplayName)
        Assert.True(readBack.Children(0).Expanded)
        Assert.Equal("Font", readBack.Children(0).Children(0).DisplayName)
        Assert.False(readBack.Children(1).Expanded)
    End Sub

    <Fact>
    Public Sub SettingsWrittenAtCloseAreReadAtStart()
        ' The settings file lives under the user's application data folder; point it at a new one.
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", folder)
        ' Environment variables set this way stay set for the rest of the test process.
        Environment.SetEnvironmentVariable("APPDATA", folder)

        Dim written As New MyApplicationSettings
        written.DocumentZoom = 125
        written.KeyColor = Color.Blue
        written.MyDefaultFolders.Documents = "worksheets"
        written.RecentDocuments.Add(New RecentDocument With {.FilePath = "a.mrs", .FileName = "a"})
        written.WriteProperties()

        ' A second instance reads the values, so they can only come from the written file.
        Dim read As New MyApplicationSettings
        read.ReadProperties()
        Assert.Equal(125, read.DocumentZoom)
        ' Colors are compared by ARGB value, because Color equality also compares whether a color
        ' is named. The read-back color may not be the named Color.Blue.
        Assert.Equal(Color.Blue.ToArgb, read.KeyColor.ToArgb)
        Assert.Equal("worksheets", read.MyDefaultFolders.Documents)
        ' Assert.Single fails unless there is exactly one recent document, then returns it.
        Assert.Equal("a.mrs", Assert.Single(read.RecentDocuments).FilePath)
    End Sub

End Class
