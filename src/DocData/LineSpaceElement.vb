Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.Properties.Common
Imports System.Xml
Imports System.Xml.XPath

Namespace DocData

    ''' <summary>
    ''' An element used to display a blank line.  
    ''' </summary>
    Public Class LineSpaceElement
        Inherits DesignElement

#Region " Element Properties - Browsable"

        ''' <summary>
        ''' The grid validator limits this to 1 through 100. The default of 10 gives a space of that
        ''' height with no padding or border added.
        ''' </summary>
        Private _height As Integer = 10
        <Browsable(True)> _
        <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 100)> _
        Public Property MyHeight() As Int32
            Get
                Return _height
            End Get
            Set(ByVal value As Int32)
                _height = value
            End Set
        End Property


#End Region

#Region " Properties Grid Description Methods "

        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)

            If propGrid Is Nothing Then
                Throw New ArgumentNullException("propGrid")
            End If

            Dim category As PropertyEnumerator = propGrid.AppendRootCategory(1, "Element Options")
            category.Property.Tag = PropertyTagEnumeration.Category
            Dim pe As PropertyEnumerator = Nothing
            ' The grid text gives the unit as hundredths of an inch, so the default of 10 is one
            ' tenth of an inch.
            pe = propGrid.AppendProperty(category, 5, "Height", Me, "MyHeight", "")
            pe.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            pe.Property.Tag = PropertyTagEnumeration.Refresh
            pe.Property.Comment = "Sets the height of the line spacing in 100ths of " & _
                                  "an inch (25 = 1/4 inch, 40 = 1 cm). " & _
                                  "Valid range is 1 to 100."
        End Sub

#End Region

#Region " Public Methods "

        ''' <summary>
        ''' Padding and border are all zero, so the element's height is exactly the spacer item's
        ''' height. None of these settings is saved, so they stay at these values after a load.
        ''' </summary>
        Public Sub New()
            ElementName = "LineSpaceElement"
            Name = "Line Space"
            Padding.Left = 0
            Padding.Right = 0
            Padding.Top = 0
            Padding.Bottom = 0
            Border.LineWidth = 0
            Border.Left = False
            Border.Right = False
            Border.Top = False
            Border.Bottom = False

        End Sub

        ''' <summary>
        ''' Unlike the picture and line elements, the row starts at column.Left and the item uses
        ''' the whole column width, with no padding subtracted. For MyHeight 10 the column grows by
        ''' 10 + 0 + 0 + 0 = 10.
        ''' </summary>
        Public Overrides Sub AddToDisplayColumn(ByVal column As DisplayColumn)

            '--- Create a display element to hold the rows for this element
            Dim newDisplayElement As New DisplayElement()
            newDisplayElement.DataElementIndex = Index
            newDisplayElement.DataSectionIndex = column.SectionIndex
            newDisplayElement.Width = column.Width
            newDisplayElement.Padding = Padding
            newDisplayElement.Border = Border

            '--- Create the row for the display element
            Dim row As New DisplayRow(column.Width, column.Left)

            '--- Create the line space item
            Dim newSpaceItem As New LineSpaceItem(MyHeight, column.Width)
            ' The space takes the column's background color so it blends into the column.
            newSpaceItem.BackgroundColor = column.BackgroundColor

            newSpaceItem.ElementIndex = Index
            newSpaceItem.SectionIndex = column.SectionIndex

            '--- Add the item to the row
            newSpaceItem.SetLocationLeft(row.CurrentLeft, column.Width)
            newSpaceItem.SetLocationTop(row.CurrentTop)
            '--- Set the display height of the row 
            row.Height = newSpaceItem.Height
            '--- Add item to row items collection
            row.MyItems.Add(newSpaceItem)

            '--- Adjust the display element heights to contain the row
            newDisplayElement.Height += row.Height

            '--- Add the row to the collection of rows in the display element
            newDisplayElement.Rows.Add(row)

            '--- Adjust the display element height to include the 
            '    padding and border
            newDisplayElement.Height += (Padding.Top + Padding.Bottom + (Border.LineWidth * 2))

            '--- Adjust column height to contain the element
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
        ''' Only the General properties are written, inside an element named ElementName; padding
        ''' and border are not saved.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer.WriteEndElement()

            Return writer
        End Function

        ''' <summary>
        ''' Same content as WriteElement without the wrapping element, so the caller supplies the
        ''' enclosing element.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            Return writer
        End Function


        ''' <summary>
        ''' Pull the properties of this element from an XML stream
        ''' </summary>
        ''' <param name="iterator">An XPathNodeIterator associated with the parent</param>
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            ' A Nothing iterator leaves MyHeight unchanged.
            If iterator IsNot Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General", "MyLineSpaceElementProperties")
            End If
        End Sub

        ''' <summary>
        ''' Pull the properties of this element from an XML stream
        ''' </summary>
        ''' <param name="iterator">An XPathNodeIterator associated with the parent</param>
        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            If iterator IsNot Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General", "MyLineSpaceElementProperties")
            End If
        End Sub

        Public Overrides Function Clone() As Object
            Dim clone1 As LineSpaceElement = CType(MemberwiseClone(), LineSpaceElement)
            clone1 = CType(MyBase.Clone(clone1), LineSpaceElement)
            Return clone1
        End Function

#Region " Default Edit Element Method "

        ''' <summary>
        ''' Spacers have no editor, so this always returns False.
        ''' </summary>
        Public Overrides Function EditItem(propertyId As Enumerations.PropertyIdEnumeration) As Boolean
            Return False
        End Function

#End Region

#End Region

    End Class

End Namespace
