Imports System.ComponentModel
Imports System.Drawing.Design
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.Properties.Common
Imports ZallaLor.MathResourceStudio7.Properties.Editors

Imports System.Xml
Imports System.Xml.XPath

Namespace DocData

    ''' <summary>
    ''' An element used to display a horizontal line 
    ''' </summary>
    Public Class LineElement
        Inherits DesignElement

#Region " Element Properties - Browsable"

        ''' <summary>
        ''' The color editor is forced for this property; the grid text says the ellipsis button
        ''' opens the color selection dialog.
        ''' </summary>
        Private _myColor As Color = Color.Black
        <Browsable(True)> _
        <Editor(GetType(EditorColor), GetType(UITypeEditor)), ForceEditor()> _
        Public Property MyColor() As Color
            Get
                Return _myColor
            End Get
            Set(ByVal value As Color)
                _myColor = value
            End Set
        End Property

        ''' <summary>
        ''' The grid validator limits this to 1 through 10. The value is used directly as the row
        ''' height in AddToDisplayColumn, so it sets both the line thickness and the vertical space
        ''' the line takes up.
        ''' </summary>
        Private _lineWidth As Int32 = 1
        <Browsable(True)> _
        <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 10)> _
        Public Property LineWidth() As Int32
            Get
                Return _lineWidth
            End Get
            Set(ByVal value As Int32)
                _lineWidth = value
            End Set
        End Property


#End Region

#Region " Properties Grid Description Methods "

        ''' <summary>
        ''' Only Color, Line Width and Padding are offered. The border is not exposed, because a
        ''' divider draws no frame.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)

            If propGrid Is Nothing Then
                Throw New ArgumentNullException("propGrid")
            End If

            Dim category As PropertyEnumerator = propGrid.AppendRootCategory(1, "Element Options")
            category.Property.Tag = PropertyTagEnumeration.Category
            Dim pe As PropertyEnumerator = Nothing

            pe = propGrid.AppendProperty(category, 1, "Color", Me, "MyColor", "")
            pe.Property.Tag = PropertyTagEnumeration.Refresh
            pe.Property.Comment = "The color used to display the line. Press the " & _
                                  "ellipsis button to display the color selection dialog."

            pe = propGrid.AppendProperty(category, 4, "Line Width", Me, "LineWidth", "")
            pe.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            pe.Property.Tag = PropertyTagEnumeration.Refresh
            pe.Property.Comment = "Determines the width of the line."

            Padding.GetProperties(propGrid, category, "Padding")

        End Sub

#End Region

#Region " Public Methods "

        ''' <summary>
        ''' Top and bottom padding of 5 put space above and below the line. All border sides are off
        ''' and have zero width.
        ''' </summary>
        Public Sub New()
            ElementName = "LineElement"
            Name = "Divider Line"
            Padding.Left = 0
            Padding.Right = 0
            Padding.Top = 5
            Padding.Bottom = 5
            Border.LineWidth = 0
            Border.Left = False
            Border.Right = False
            Border.Top = False
            Border.Bottom = False
        End Sub

        ''' <summary>
        ''' Element height is LineWidth + Padding.Top + Padding.Bottom + 2 * Border.LineWidth. With
        ''' the defaults and a width of 2 this gives 2 + 5 + 5 + 0 = 12.
        ''' </summary>
        Public Overrides Sub AddToDisplayColumn(ByVal column As DisplayColumn)

            '--- Calculate the available width to use for this element
            Dim myLeft As Integer = Padding.Left
            Dim myRight As Integer = Padding.Right

            Dim availableWidth As Integer = column.Width - myLeft - myRight

            '--- Create a display element to hold the rows for this element
            Dim newDisplayElement As New DisplayElement()
            newDisplayElement.DataElementIndex = Index
            newDisplayElement.DataSectionIndex = column.SectionIndex
            newDisplayElement.Width = column.Width
            newDisplayElement.Padding = Padding
            newDisplayElement.Border = Border

            '--- Create the row for the display element
            Dim row As New DisplayRow(column.Width, myLeft)

            ' The line spans the column width less the left and right padding. With zero padding
            ' it runs the full width of the column.
            Dim newLineItem As New LineItem(MyColor, availableWidth, LineWidth)

            newLineItem.ElementIndex = Index
            newLineItem.SectionIndex = column.SectionIndex

            '--- Add the item to the row
            newLineItem.SetLocationLeft(row.CurrentLeft, availableWidth)
            newLineItem.SetLocationTop(row.CurrentTop)

            '--- Set the display height of the row to the line width
            row.Height = LineWidth
            row.MyItems.Add(newLineItem)

            '--- Adjust the display element height to contain the row
            newDisplayElement.Height += row.Height

            '--- Add the row to the collection of rows in the display element
            newDisplayElement.Rows.Add(row)

            '--- Adjust the display element height to include the 
            '    padding and border
            newDisplayElement.Height += (Padding.Top + Padding.Bottom + (Border.LineWidth * 2))

            '--- Adjust column height to contain the line element
            column.Height += newDisplayElement.Height

            '--- Add the display element to the display column
            column.Elements.Add(newDisplayElement)

        End Sub

        Public Overrides Sub ApplyFontChange(ByVal applyChangeTo As FontChangeEnumeration, ByVal newFont As Font)
            'NOP
        End Sub

        Public Overrides Sub ApplyColorChange(ByVal applyChangeTo As ColorChangeEnumeration, ByVal newColor As Color)
            'NOP
        End Sub

        ''' <summary>
        ''' Only General properties and Padding are written; Border is not. After loading, the
        ''' border therefore keeps its constructor settings.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            writer = Padding.WriteProperties(writer)

            writer.WriteEndElement()
            Return writer
        End Function

        Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            writer = Padding.WriteProperties(writer)

            Return writer
        End Function


        ''' <summary>
        ''' Pull the properties of this element from an XML stream
        ''' </summary>
        ''' <param name="iterator">An XPathNodeIterator associated with the parent</param>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            ' A Nothing iterator leaves all values unchanged. The sections read here match those
            ' written by WriteElement.
            If iterator IsNot Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General", "MyLineElementProperties")
                Padding.ReadProperties(iterator)
            End If
        End Sub

        ''' <summary>
        ''' Pull the properties of this element from an XML stream
        ''' </summary>
        ''' <param name="iterator">An XPathNodeIterator associated with the parent</param>
        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            If iterator IsNot Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General", "MyLineElementProperties")
                Padding.ReadProperties(iterator)
            End If
        End Sub

        ''' <summary>
        ''' Padding is given its own clone so that changing the padding on a copy does not change
        ''' the original.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim clone1 As LineElement = CType(MemberwiseClone(), LineElement)
            clone1.Padding = CType(Padding.Clone(), PaddingProperties)
            clone1 = CType(MyBase.Clone(clone1), LineElement)
            Return clone1
        End Function

#Region " Default Edit Element Method "

        ''' <summary>
        ''' Divider lines have no item editor, so this always returns False.
        ''' </summary>
        Public Overrides Function EditItem(propertyId As Enumerations.PropertyIdEnumeration) As Boolean
            Return False
        End Function

#End Region

#End Region

    End Class

End Namespace
