Imports System.ComponentModel
Imports System.Xml
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.Properties.Common
Imports ZallaLor.MathResourceStudio7.Properties.Editors
Imports System.Drawing
Imports System.Drawing.Design
Imports System.Xml.XPath

Namespace DocData
''' <summary>
''' A number line worksheet element. Its own public properties are saved under the "General" group
''' along with Padding; Border is saved at the DesignElement level.
''' </summary>
Public Class NumberLineElement
    Inherits DesignElement

#Region "Properties"


    ''' <summary>
    ''' Starts at 2. The 1 to 20 range is applied by the property grid validator; the setter itself
    ''' stores any value, including one read back from XML.
    ''' </summary>
    Private _units As Integer = 2
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 20)>
    Public Property Units() As Integer
        Get
            Return _units
        End Get
        Set(ByVal Value As Integer)
            _units = Value
        End Set
    End Property

    ''' <summary>
    ''' Has no initialiser, so a new element starts at 0. The grid accepts -10000 to 10000.
    ''' </summary>
    Private _startPoint As Integer
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -10000, 10000)>
    Public Property StartPoint() As Integer
        Get
            Return _startPoint
        End Get
        Set(ByVal Value As Integer)
            _startPoint = Value
        End Set
    End Property

    ''' <summary>
    ''' Starts at 5 and is passed to NumberLineItem.Setup as the increment. The grid limits it to 1
    ''' to 1000.
    ''' </summary>
    Private _increment As Integer = 5
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 1000)>
    Public Property Increment() As Integer
        Get
            Return _increment
        End Get
        Set(ByVal Value As Integer)
            _increment = Value
        End Set
    End Property

    Private _showUnitNumbers As Boolean = True
    <Browsable(True), PropertyValueDisplayedAsAttribute("", "")>
    Public Property ShowUnitNumbers() As Boolean
        Get
            Return _showUnitNumbers
        End Get
        Set(ByVal Value As Boolean)
            _showUnitNumbers = Value
        End Set
    End Property


    'Fonts--------------------------------------------------------------
    Private _editLineLabelsFont As String = String.Empty
    ''' <summary>
    ''' Text shown in the grid in place of the Font. It is rebuilt by the LineLabelsFont setter, so
    ''' changing only this text does not change the font.
    ''' </summary>
    Public Property EditLineLabelsFont() As String
        Get
            Return _editLineLabelsFont
        End Get
        Set(ByVal Value As String)
            _editLineLabelsFont = Value
        End Set
    End Property

    Private _lineLabelsFont As Font
    <Browsable(True)>
    Public Property LineLabelsFont() As Font
        Get
            Return _lineLabelsFont
        End Get
        Set(ByVal value As Font)
            _lineLabelsFont = value

            If _lineLabelsFont IsNot Nothing Then
                ' Example: a 10 point regular Arial font gives "Arial, 10, Regular". The size goes
                ' through CStr, so it follows the current culture's number format.
                EditLineLabelsFont = _lineLabelsFont.Name + ", " + CStr(_lineLabelsFont.Size) + ", " + _lineLabelsFont.Style.ToString
            Else
                ' A Nothing font clears the text rather than throwing.
                EditLineLabelsFont = String.Empty
            End If

        End Set
    End Property

    Private _lineLabelsColor As Color = Color.Black
    <Browsable(True), Editor(GetType(EditorColor), GetType(UITypeEditor)), ForceEditor()>
    Public Property LineLabelsColor() As Color
        Get
            Return _lineLabelsColor
        End Get
        Set(ByVal Value As Color)
            _lineLabelsColor = Value
        End Set
    End Property

    'Line--------------------------------------------------------------
    Private _lineColor As Color = Color.Black
    <Browsable(True), Editor(GetType(EditorColor), GetType(UITypeEditor)), ForceEditor()>
    Public Property LineColor() As Color
        Get
            Return _lineColor
        End Get
        Set(ByVal Value As Color)
            _lineColor = Value
        End Set
    End Property

    Private _lineWidth As Integer = 1 ' default to line width of 1
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 4)>
    Public Property LineWidth() As Integer
        Get
            Return _lineWidth
        End Get
        Set(ByVal Value As Integer)
            _lineWidth = Value
        End Set
    End Property

#End Region 'Properties

#Region "Interfaces"

    '-----------------------------------------------------------------------------------
    'These routines add property definitions to the SmartPropertyGrid (the designer's ability to
    'set options for each tag in the template)
    '-----------------------------------------------------------------------------------
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim root, prop As PropertyEnumerator, propLine As PropertyEnumerator
        ' All entries sit under one root category. Padding adds its own entries to the same root
        ' at the end.
        root = propGrid.AppendRootCategory(1, "Element Options")
        root.Property.Tag = PropertyTagEnumeration.Category
        prop = Nothing
        propLine = Nothing

        prop = propGrid.AppendProperty(root, 1, "Units", Me, "Units", "")
        prop.Property.Comment = "Sets the number of units shown on the number line. Valid range: 1 to 20"
        prop.Property.Tag = PropertyTagEnumeration.Refresh

        prop = propGrid.AppendProperty(root, 1, "Start Point", Me, "StartPoint", "")
        prop.Property.Comment = "Sets the first point on the number line. Valid range: -10000 to 10000"
        prop.Property.Tag = PropertyTagEnumeration.Refresh

        prop = propGrid.AppendProperty(root, 1, "Increment", Me, "Increment", "")
        prop.Property.Comment = "Sets the amount by which the number line is incremented. Valid range: 1 to 1000"
        prop.Property.Tag = PropertyTagEnumeration.Refresh

        prop = propGrid.AppendProperty(root, 2, "Show Unit Numbers", Me, "ShowUnitNumbers", "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prop.Property.Value.Look = New PropertyCheckboxLook()
        prop.Property.Tag = PropertyTagEnumeration.Refresh
        prop.Property.Comment = "Sets whether the unit numbers are shown on the number line."

        prop = propGrid.AppendSubCategory(root, 1, "Line Format")

        propLine = propGrid.AppendProperty(prop, 1, "Line Color", Me, "LineColor", "")
        propLine.Property.Tag = PropertyTagEnumeration.Refresh
        propLine.Property.Comment = "The color used to display the line. Press the ellipsis button to display the color selection dialog."

        propLine = propGrid.AppendProperty(prop, 4, "Line Width", Me, "LineWidth", "")
        propLine.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        propLine.Property.Tag = PropertyTagEnumeration.Refresh
        propLine.Property.Comment = "Determines the width of the line. Valid values: 1 to 4."

        ' Bound to the text property, not to the Font. A new font is set through EditFont, and its
        ' assignment to LineLabelsFont refreshes this text.
        propLine = propGrid.AppendProperty(prop, PropertyIdEnumeration.ButtonEditFont, "Line Labels Font", Me, "EditLineLabelsFont", "")
        propLine.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        propLine.Property.Tag = PropertyTagEnumeration.Refresh
        propLine.Property.Comment = "The font used to display the number line units. Press the ellipsis button to display the font selection dialog."

        propLine = propGrid.AppendProperty(prop, 1, "Line Labels Color", Me, "LineLabelsColor", "")
        propLine.Property.Tag = PropertyTagEnumeration.Refresh
        propLine.Property.Comment = "The color used to display the numbers. Press the ellipsis button to display the color selection dialog."

        ' Setup base element properties
        Padding.GetProperties(propGrid, root, "Padding")

    End Sub

#End Region 'Interfaces

#Region "Methods"

    ''' <summary>
    ''' No side padding, so the line can use the full column width. There are 5 above and 5 below,
    ''' and no border. Fonts and colours come from the workspace document settings, so FormWorkspace
    ''' and its AppSettings must exist before an instance is created.
    ''' </summary>
    Public Sub New()
        ElementName = "NumberLineElement"
        Name = "Number Line"

        Padding.Left = 0
        Padding.Right = 0
        Padding.Top = 5
        Padding.Bottom = 5

        Border.LineWidth = 0
        Border.Left = False
        Border.Right = False
        Border.Top = False
        Border.Bottom = False

        LineLabelsFont = FontUtilities.GetFontClone(My.Forms.FormWorkspace.AppSettings.MyDocumentFonts.FontNumberLineLabels)
        LineColor = My.Forms.FormWorkspace.AppSettings.MyDocumentColors.ColorNumberLines
        LineLabelsColor = My.Forms.FormWorkspace.AppSettings.MyDocumentColors.ColorNumberLineLabels
    End Sub

    '-----------------------------------------------------------------------------------
    'This routine creates the display version of the element within the 
    'view column. The view column items directly reference column items so 
    'that when an item within column is selected in the viewer, we can
    'if selected, display the available options to the user.
    'NOTE: We define the controls within the column. We do NOT try to write values 
    'to the controls here - that is done within the SetData and GetData routine. This 
    'function merely defines what controls appear on the column and where.
    '-----------------------------------------------------------------------------------
    Public Overrides Sub AddToDisplayColumn(ByVal column As DisplayColumn)
        Dim paddingOnLeft As Integer = Padding.Left
        Dim paddingOnRight As Integer = Padding.Right
        ' Width passed to the line item. Example: a 500 wide column with padding of 20 and 0 gives
        ' 480; with the default zero padding it stays 500.
        Dim containerWidth As Integer = column.Width - paddingOnLeft - paddingOnRight

        Dim scalePic As DisplayElement = New DisplayElement
        scalePic.DataElementIndex = Index
        scalePic.DataSectionIndex = column.SectionIndex
        scalePic.Width = column.Width 'completely fills the column (has no margins. YES - Set before padding!
        scalePic.Padding = Padding 'YES - Set before border!
        scalePic.Border = Border

        ' The row starts its content at paddingOnLeft, which keeps the line inside the left
        ' padding.
        Dim item As DisplayRow = New DisplayRow(column.Width, paddingOnLeft)
        Dim numberLine As NumberLineItem = New NumberLineItem(LineLabelsColor, LineColor, containerWidth, LineWidth)
        ' References to the column's section and ID (these should have been set before execution of this sub)
        numberLine.ElementIndex = Index
        numberLine.SectionIndex = column.SectionIndex
        ' Setup must run before the height is read below, because the row takes its height from
        ' the item.
        numberLine.Setup(item.CurrentLeft, item.CurrentTop, Units, Me.StartPoint, Increment, ShowUnitNumbers, LineLabelsFont)

        item.Height = numberLine.Height
        item.MyItems.Add(numberLine)

        scalePic.Height += item.Height
        scalePic.Rows.Add(item)
        ' Element height is the row plus top and bottom padding plus a border on each side.
        ' Example: a 30 high row with padding 5 and 5 and border width 1 gives 42.
        scalePic.Height += Padding.Top + Padding.Bottom + (Border.LineWidth * 2)

        ' The column height builds up from the height of every element added to it.
        column.Height += scalePic.Height
        column.Elements.Add(scalePic)

    End Sub

    '-----------------------------------------------------------------------------------
    'This routine is passed the type of font to change and the new font and
    'should copy that information into the appropriate font property.
    '-----------------------------------------------------------------------------------
    Public Overrides Sub ApplyFontChange(ByVal applyChangeTo As FontChangeEnumeration, ByVal newFont As Font)
        ' FractionLineElement answers the same font request, so one change updates the labels of
        ' both line kinds. Any other request is ignored.
        If applyChangeTo = FontChangeEnumeration.DesignElements_NumberFractionLines Then
            LineLabelsFont = FontUtilities.GetFontClone(newFont)
        End If
    End Sub

    '-----------------------------------------------------------------------------------
    'This routine is passed the color change request and the new color value should 
    'be assigned to the appropriate property field.
    '-----------------------------------------------------------------------------------
    Public Overrides Sub ApplyColorChange(ByVal applyChangeTo As ColorChangeEnumeration, ByVal newColor As Color)
        ' The line colour and the label colour have separate requests. Each request changes at
        ' most one colour.
        If applyChangeTo = ColorChangeEnumeration.DesignElements_NumberLines Then
            LineColor = newColor
        End If
        If applyChangeTo = ColorChangeEnumeration.DesignElements_NumberLineLabels Then
            LineLabelsColor = newColor
        End If
    End Sub

    '-----------------------------------------------------------------------------------
    ' This routine should be passed the XMLWriter that is used to write the template
    ' NOTE: This routine is called when the template data is saved but NOT when the options
    ' are saved.
    '-----------------------------------------------------------------------------------
    Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        ' Write this element
        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        ' Write the base element properties
        writer = Padding.WriteProperties(writer)
        'Border is at Design Element level
        writer.WriteEndElement()

        Return writer
    End Function

    '-----------------------------------------------------------------------------------
    'This routine should be passed the XMLWriter that is used to write the options 
    'for each template section.
    '-----------------------------------------------------------------------------------
    Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        ' Save the unique element properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        ' Save the base element properties
        writer = Padding.WriteProperties(writer)
        'Border is at Design Element level

        Return writer
    End Function

    '-----------------------------------------------------------------------------------
    'Should be passed an XPathNodeIterator that points to at least one 
    'NumberLineElement node when read sequentially.
    '-----------------------------------------------------------------------------------
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        ' A Nothing iterator is ignored and the element keeps its current values.
        If iterator IsNot Nothing Then
            ' Read the unique properties first, then the base element properties
            XmlUtilities.ReadProperties(iterator, Me, "General", "MyNumberLineElementProperties")
            Padding.ReadProperties(iterator)
            'Border is at Design Element level
        End If
    End Sub

    '-----------------------------------------------------------------------------------
    'This routine should be passed an XPathNodeIterator that points to at least one 
    'NumberLineElement node when read sequentially. It reads the option
    'information.
    '-----------------------------------------------------------------------------------
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            ' Read the unique properties first, then the base element properties
            XmlUtilities.ReadProperties(iterator, Me, "General", "MyNumberLineElementProperties")
            Padding.ReadProperties(iterator)
            'Border is at Design Element level
        End If
    End Sub

    '-----------------------------------------------------------------------------------
    'Performs a deep copy of the element and returns it to the user.
    '-----------------------------------------------------------------------------------
    Public Overrides Function Clone() As Object
        ' Start with automated shallow-cloning of reference types
        ' All references get copied, value types automatically copied
        Dim newElement As NumberLineElement = CType(Me.MemberwiseClone, NumberLineElement)

        ' apply any custom deep-cloning steps for this class. Copy any reference types that the 
        'programmer added. Do NOT copy reference types if existing code relies on  those types being shared
        'among instances (such as object links to other parts of the template).
        newElement.LineLabelsFont = CType(Me.LineLabelsFont.Clone, Font)
        ' Setting the font through the property also rebuilds EditLineLabelsFont for the copy.
        newElement.Padding = CType(Me.Padding.Clone, PaddingProperties)
        'Border is at Design Element level

        'deep copy of the base class members
        newElement = CType(Clone(newElement), NumberLineElement)
        ' Base members are copied last, onto the already adjusted copy.
        Return newElement
    End Function

    ''' <summary>
    ''' Returns True only when the font was changed. Any other property ID gives False.
    ''' </summary>
    Public Overrides Function EditItem(propertyId As PropertyIdEnumeration) As Boolean
        Select Case propertyId
            Case PropertyIdEnumeration.ButtonEditFont
                Return EditFont()
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Cancelling leaves the font as it was. On OK the dialog's font replaces the current one.
    ''' </summary>
    Private Function EditFont() As Boolean
        Using form As New FormFontDialog
            form.MyFont = LineLabelsFont
            If form.ShowDialog() = DialogResult.OK Then
                LineLabelsFont = form.MyFont
                Return True
            Else
                Return False
            End If
        End Using
    End Function

#End Region 'Methods

#Region " IDisposable Support "

    Private disposedValue As Boolean ' to detect redundant calls   

    ''' <summary>
    ''' disposedValue makes repeated calls skip the font disposal. Finally ensures the base Dispose
    ''' runs even if disposing the font throws.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        Try
            If Not disposedValue Then
                If disposing Then

                    ' Release managed resources
                    _lineLabelsFont.Dispose()

                End If
            End If
            disposedValue = True

        Finally
            ' Call the base class implementation.
            MyBase.Dispose(disposing)
        End Try

    End Sub

#End Region

End Class
End Namespace
