' Holds the editable settings for three text blocks of an exercise document: an epigraph and
' instructions shown in a title group, and a set title. Each class keeps a visibility flag, text
' capped at a maximum length, a font mirrored as an editable text string, and a color.
' GetProperties binds these to property grid rows by property name, so the grid reads and writes
' them through the public setters. Constructors take font and color from the workspace's
' application settings, and Clone gives each copy its own font. SetTitle also lays its text out
' into a display row as wrapped lines and saves and loads its properties as XML.
Option Strict On
Option Explicit On
Imports System.ComponentModel
Imports System.Drawing.Design
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.Properties
Imports ZallaLor.MathResourceStudio7.Properties.Editors
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Namespace DocData
''' <summary>
''' Settings for the epigraph block. It is visible by default, starts with a preset quotation as its
''' text, and has a bottom padding of 15 in the hundredths of an inch that the grid text names.
''' </summary>
Public Class TitleGroupEpigraph : Implements ICloneable

    Private _visible As Boolean = True
    Private _myText As String = "You have brains in your head. You have feet in your shoes. You can steer yourself any direction you choose. - Dr. Seuss, ""Oh, the Places You'll Go!"""
    ''' <summary>
    ''' Text form "Name, Size, Style" of _myFont, which is what the grid shows and edits.
    ''' </summary>
    Private _editMyFont As String = String.Empty
    ''' <summary>
    ''' Set only through MyFont or EditMyFont, which keep this field and _editMyFont in step. It
    ''' stays Nothing until the constructor assigns it.
    ''' </summary>
    Private _myFont As Font
    Private _myColor As Color = Color.Black
    Private _bottomPadding As Integer = 15
    ''' <summary>
    ''' MemberwiseClone copies fields shallowly, so the font is replaced with a copy and the clone
    ''' does not share the Font object. Assigning through MyFont also rebuilds the clone's
    ''' EditMyFont text. The strings, color and integers need no extra copy.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim myClone As TitleGroupEpigraph = DirectCast(Me.MemberwiseClone(), TitleGroupEpigraph)
        myClone.MyFont = DirectCast(Me.MyFont.Clone, Font)
        Return myClone
    End Function
    <Browsable(True), PropertyValueDisplayedAs("", "")> _
    Public Property Visible() As Boolean
        Get
            Return _visible
        End Get
        Set(ByVal Value As Boolean)
            _visible = Value
        End Set
    End Property
    <Browsable(True)> _
    Public Property MyText() As String
        Get
            Return _myText
        End Get
        Set(ByVal Value As String)
            ' Nothing is ignored and the previous text is kept. Longer input is cut, so 1500
            ' characters keep the first 1000.
            If Value Is Nothing Then Exit Property
            If Value.Length > 1000 Then
                _myText = Value.Substring(0, 1000)
            Else
                _myText = Value
            End If
        End Set
    End Property
    Public Property EditMyFont() As String
        Get
            Return _editMyFont
        End Get
        Set(ByVal Value As String)
            ' Only a changed string is parsed. On success the text and the font are both replaced.
            ' On failure the text is rebuilt from the current font, or emptied if there is none,
            ' so a bad grid entry reverts to the font still in use.
            If _editMyFont <> Value Then
                'parse string value into font
                Dim font As Font = FontUtilities.GetFontFromPropertyString(Value)
                If font IsNot Nothing Then
                    _editMyFont = Value
                    _myFont = font
                Else
                    If _myFont IsNot Nothing Then
                        ' Style.ToString gives flag names, so 12-point Arial in Bold yields
                        ' "Arial, 12, Bold", and combined styles add further commas, as in "Bold,
                        ' Italic".
                        _editMyFont = _myFont.Name & ", " & _myFont.Size & ", " & _myFont.Style.ToString
                    Else
                        _editMyFont = String.Empty
                    End If
                End If
            End If
        End Set
    End Property
    <Browsable(True)> _
    Public Property MyFont() As Font
        Get
            Return _myFont
        End Get
        Set(ByVal Value As Font)
            ' Stores the font first, then routes its "Name, Size, Style" text through EditMyFont.
            ' If that text differs from the current one, EditMyFont parses it and _myFont becomes
            ' the parsed font rather than Value itself. An unchanged text leaves Value in place.
            _myFont = Value
            If _myFont IsNot Nothing Then
                EditMyFont = _myFont.Name & ", " & _myFont.Size & ", " & _myFont.Style.ToString
            Else
                EditMyFont = String.Empty
            End If
        End Set
    End Property
    <Browsable(True), Editor(GetType(EditorColor), GetType(UITypeEditor)), ForceEditor()> _
    Public Property MyColor() As Color
        Get
            Return _myColor
        End Get
        Set(ByVal Value As Color)
            _myColor = Value
        End Set
    End Property
    ''' <summary>
    ''' The setter does not clamp. The 0 to 100 range lives only in this validator attribute, so
    ''' code that assigns the property directly can store any integer.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 100)> _
    Public Property BottomPadding() As Integer
        Get
            Return _bottomPadding
        End Get
        Set(ByVal Value As Integer)
            _bottomPadding = Value
        End Set
    End Property

    ''' <summary>
    ''' Adds an "Epigraph" subcategory under categoryEnum and one row per setting, each tagged
    ''' Refresh. Each row is bound to this instance by the property name string passed in, so
    ''' renaming a property means changing the matching string here. The font row is bound to
    ''' EditMyFont, so grid edits go through its parse-or-revert logic rather than through MyFont.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim propEnum, tempEnum As PropertyEnumerator
        propEnum = propGrid.AppendSubCategory(categoryEnum, 1, "Epigraph")
        tempEnum = propGrid.AppendProperty(propEnum, 2, "Visible", Me, "Visible", "")
        tempEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        tempEnum.Property.Value.Look = New PropertyCheckboxLook
        tempEnum.Property.Tag = PropertyTagEnumeration.Refresh
        tempEnum.Property.Comment = "Determine whether the epigraph is displayed in the title group."
        tempEnum = propGrid.AppendProperty(propEnum, PropertyIdEnumeration.ButtonEditElement2, "Epigraph", Me, "MyText", "")
        tempEnum.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        tempEnum.Property.Tag = PropertyTagEnumeration.Refresh
        tempEnum.Property.ImageIndex = 0
        tempEnum.Property.Comment = "Set the epigraph text. Maximum length is 1000 characters. Press the ellipsis button to display the epigraph selector."
        tempEnum = propGrid.AppendProperty(propEnum, PropertyIdEnumeration.ButtonEditTitleGroupEpigraphFont, "Font", Me, "EditMyFont", "")
        tempEnum.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        tempEnum.Property.Tag = PropertyTagEnumeration.Refresh
        tempEnum.Property.Comment = "The font used to display the epigraph. Press the ellipsis button to display the font selection dialog. Maximum font size is 144 points."
        tempEnum = propGrid.AppendProperty(propEnum, 1, "Color", Me, "MyColor", "")
        tempEnum.Property.Tag = PropertyTagEnumeration.Refresh
        tempEnum.Property.Comment = "Specify the color used to display the epigraph. Press the ellipsis button to display the color selection dialog."
        tempEnum = propGrid.AppendProperty(propEnum, 5, "Bottom Padding", Me, "BottomPadding", "")
        tempEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        tempEnum.Property.Tag = PropertyTagEnumeration.Refresh
        tempEnum.Property.Comment = "Set the padding below the epigraph in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range: 0 to 100."
    End Sub

    ''' <summary>
    ''' Uses the MyFont and MyColor setters so EditMyFont is filled at once. The settings font is
    ''' cloned so this object never holds the same Font instance as the shared default.
    ''' </summary>
    Public Sub New()
        MyFont = DirectCast(FormWorkspace.AppSettings.MyDocumentFonts.FontTitleGroupEpigraph.Clone, Font)
        MyColor = FormWorkspace.AppSettings.MyDocumentColors.ColorTitleGroupEpigraph
    End Sub

End Class
''' <summary>
''' Settings for the instructions block. It is hidden by default and has multiline text capped at
''' 1000 characters, but no padding setting.
''' </summary>
Public Class TitleGroupInstructions : Implements ICloneable

    Private _visible As Boolean
    Private _myText As String = "Complete all the activities."
    Private _editMyFont As String = String.Empty
    Private _myFont As Font
    Private _myColor As Color = Color.Black

    ''' <summary>
    ''' Same shallow copy as the epigraph, with the font replaced by a copy.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim myClone As TitleGroupInstructions = DirectCast(Me.MemberwiseClone(), TitleGroupInstructions)
        myClone.MyFont = DirectCast(Me.MyFont.Clone, Font)
        Return myClone
    End Function
    <Browsable(True), PropertyValueDisplayedAs("", "")> _
    Public Property Visible() As Boolean
        Get
            Return _visible
        End Get
        Set(ByVal Value As Boolean)
            _visible = Value
        End Set
    End Property
    <Browsable(True)> _
    Public Property MyText() As String
        Get
            Return _myText
        End Get
        Set(ByVal Value As String)
            ' Nothing keeps the old text, and anything over 1000 characters is cut to its first
            ' 1000.
            If Value Is Nothing Then Exit Property
            If Value.Length > 1000 Then
                _myText = Value.Substring(0, 1000)
            Else
                _myText = Value
            End If
        End Set
    End Property
    Public Property EditMyFont() As String
        Get
            Return _editMyFont
        End Get
        Set(ByVal Value As String)
            ' Same parse-or-revert rule as the epigraph's EditMyFont: a string that fails to parse
            ' is replaced by the current font's text.
            If _editMyFont <> Value Then
                'parse string value into font
                Dim font As Font = FontUtilities.GetFontFromPropertyString(Value)
                If font IsNot Nothing Then
                    _editMyFont = Value
                    _myFont = font
                Else
                    If _myFont IsNot Nothing Then
                        _editMyFont = _myFont.Name & ", " & _myFont.Size & ", " & _myFont.Style.ToString
                    Else
                        _editMyFont = String.Empty
                    End If
                End If
            End If
        End Set
    End Property
    <Browsable(True)> _
    Public Property MyFont() As Font
        Get
            Return _myFont
        End Get
        Set(ByVal Value As Font)
            _myFont = Value
            If _myFont IsNot Nothing Then
                ' Builds the same "Name, Size, Style" text with String.Format instead of
                ' concatenation. The result feeds EditMyFont, which may swap _myFont for the
                ' parsed font.
                EditMyFont = String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0}, {1}, {2}", _myFont.Name, CStr(_myFont.Size), _myFont.Style)
            Else
                EditMyFont = String.Empty
            End If
        End Set
    End Property
    <Browsable(True), Editor(GetType(EditorColor), GetType(UITypeEditor)), ForceEditor()> _
    Public Property MyColor() As Color
        Get
            Return _myColor
        End Get
        Set(ByVal Value As Color)
            _myColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Adds the same rows as the epigraph under an "Instructions" subcategory, but shows the text
    ''' as a four-line multiline editor and has no padding row.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim propEnum, tempEnum As PropertyEnumerator
        propEnum = propGrid.AppendSubCategory(categoryEnum, 1, "Instructions")
        tempEnum = propGrid.AppendProperty(propEnum, 2, "Visible", Me, "Visible", "")
        tempEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        tempEnum.Property.Value.Look = New PropertyCheckboxLook
        tempEnum.Property.Tag = PropertyTagEnumeration.Refresh
        tempEnum.Property.Comment = "Determine whether the instructions are visible."
        tempEnum = propGrid.AppendProperty(propEnum, 1, "Instructions", Me, "MyText", "")
        tempEnum.Property.Feel = propGrid.GetRegisteredFeel("multilineedit")
        tempEnum.Property.HeightMultiplier = 4
        tempEnum.Property.Look = New PropertyMultilineEditLook()
        tempEnum.Property.Tag = PropertyTagEnumeration.Refresh
        tempEnum.Property.Comment = "Set the text for the instructions. Maximum length is 1000 characters."
        tempEnum = propGrid.AppendProperty(propEnum, PropertyIdEnumeration.ButtonEditInstructionsFont, "Font", Me, "EditMyFont", "")
        tempEnum.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        tempEnum.Property.Tag = PropertyTagEnumeration.Refresh
        tempEnum.Property.Comment = "The font used to display the instructions. Press the ellipsis button to display the font selection dialog. Maximum font size is 144 points."
        tempEnum = propGrid.AppendProperty(propEnum, 1, "Color", Me, "MyColor", "")
        tempEnum.Property.Tag = PropertyTagEnumeration.Refresh
        tempEnum.Property.Comment = "The color used to display the instructions. Press the ellipsis button to display the color selection dialog."
    End Sub

    ''' <summary>
    ''' Same constructor pattern, taking the instructions font and color from application settings.
    ''' </summary>
    Public Sub New()
        MyFont = DirectCast(FormWorkspace.AppSettings.MyDocumentFonts.FontTitleGroupInstructions.Clone, Font)
        MyColor = FormWorkspace.AppSettings.MyDocumentColors.ColorTitleGroupInstructions
    End Sub

End Class
''' <summary>
''' Settings and layout for the title shown above an exercise set. Besides the grid-editable block,
''' it carries a label, a numbering letter and placement values. It lays itself out into a
''' DisplayRow and reads and writes its properties as XML.
''' </summary>
Public Class SetTitle : Implements ICloneable

    Private _visible As Boolean
    Private _text As String = String.Empty
    Private _editMyFont As String = String.Empty
    Private _myFont As Font
    Private _myColor As Color = Color.Black
    ''' <summary>
    ''' Gap that AddToDisplayRow adds below the title, 10 by default, shown in the grid as "Bottom
    ''' Padding".
    ''' </summary>
    Private _spacing As Integer = 10
    Private _label As New XLabel
    ''' <summary>
    ''' When empty, no number is drawn even if numbering is on.
    ''' </summary>
    Private _numberingLetter As String = String.Empty

#Region "PropertyGrid"
    <Browsable(True), PropertyValueDisplayedAs("", "")>
    Public Property Visible() As Boolean
        Get
            Return _visible
        End Get
        Set(ByVal Value As Boolean)
            _visible = Value
        End Set
    End Property
    <Browsable(True)>
    Public Property Text() As String
        Get
            Return _text
        End Get
        Set(ByVal Value As String)
            ' Nothing keeps the old title, and input over 500 characters is cut to its first 500.
            If Value Is Nothing Then Exit Property
            If Value.Length > 500 Then
                _text = Value.Substring(0, 500)
            Else
                _text = Value
            End If
        End Set
    End Property
    Public Property EditMyFont() As String
        Get
            Return _editMyFont
        End Get
        Set(ByVal Value As String)
            ' Same parse-or-revert rule as the other classes.
            If _editMyFont <> Value Then
                'parse string value into font
                Dim font As Font = FontUtilities.GetFontFromPropertyString(Value)
                If font IsNot Nothing Then
                    _editMyFont = Value
                    _myFont = font
                Else
                    If _myFont IsNot Nothing Then
                        _editMyFont = _myFont.Name & ", " & _myFont.Size & ", " & _myFont.Style.ToString
                    Else
                        _editMyFont = String.Empty
                    End If
                End If
            End If
        End Set
    End Property
    <Browsable(True)>
    Public Property MyFont() As Font
        Get
            Return _myFont
        End Get
        Set(ByVal Value As Font)
            ' As in the other classes, the text sent to EditMyFont can replace _myFont with the
            ' parsed font.
            _myFont = Value
            If _myFont IsNot Nothing Then
                EditMyFont = _myFont.Name & ", " & _myFont.Size & ", " & _myFont.Style.ToString
            Else
                EditMyFont = String.Empty
            End If
        End Set
    End Property
    <Browsable(True), Editor(GetType(EditorColor), GetType(UITypeEditor)), ForceEditor()>
    Public Property MyColor() As Color
        Get
            Return _myColor
        End Get
        Set(ByVal Value As Color)
            _myColor = Value
        End Set
    End Property
    ''' <summary>
    ''' Not clamped by the setter. It is also added during layout when the title is hidden.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 100)>
    Public Property Spacing() As Integer
        Get
            Return _spacing
        End Get
        Set(ByVal Value As Integer)
            _spacing = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other classes, this adds its own root category "Title", tagged Category, instead
    ''' of a subcategory under a given parent. The title text gets a two-line multiline editor.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim propEnum, tempEnum As PropertyEnumerator
        propEnum = propGrid.AppendRootCategory(1, "Title")
        propEnum.Property.Tag = PropertyTagEnumeration.Category
        tempEnum = propGrid.AppendProperty(propEnum, 2, "Show Title", Me, "Visible", "")
        tempEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        tempEnum.Property.Value.Look = New PropertyCheckboxLook
        tempEnum.Property.Tag = PropertyTagEnumeration.Refresh
        tempEnum.Property.Comment = "Determines whether a title is displayed above the exercise set."
        tempEnum = propGrid.AppendProperty(propEnum, 1, "Title Text", Me, "Text", "")
        tempEnum.Property.Feel = propGrid.GetRegisteredFeel("multilineedit")
        tempEnum.Property.HeightMultiplier = 2
        tempEnum.Property.Look = New PropertyMultilineEditLook()
        tempEnum.Property.Tag = PropertyTagEnumeration.Refresh
        tempEnum.Property.Comment = "Specifies the text for the exercise set title. Maximum length is 500 characters."
        tempEnum = propGrid.AppendProperty(propEnum, PropertyIdEnumeration.ButtonEditSetTitleFont, "Font", Me, "EditMyFont", "")
        tempEnum.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        tempEnum.Property.Tag = PropertyTagEnumeration.Refresh
        tempEnum.Property.Comment = "The font used to display the set title. Press the ellipsis button to display the font selection dialog. Maximum font size is 144 points."
        tempEnum = propGrid.AppendProperty(propEnum, 1, "Color", Me, "MyColor", "")
        tempEnum.Property.Tag = PropertyTagEnumeration.Refresh
        tempEnum.Property.Comment = "The color used to display the set title. Press the ellipsis button to display the color selection dialog."
        tempEnum = propGrid.AppendProperty(propEnum, 5, "Bottom Padding", Me, "Spacing", "")
        tempEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        tempEnum.Property.Tag = PropertyTagEnumeration.Refresh
        tempEnum.Property.Comment = "Specifies the padding between the set title and the instructions or first exercises in the set in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range: 0 to 100."
    End Sub

#End Region

#Region "Miscellaneous"
    ''' <summary>
    ''' Starts as a new XLabel. Clone gives each copy its own label.
    ''' </summary>
    Public Property Label() As XLabel
        Get
            Return _label
        End Get
        Set(ByVal Value As XLabel)
            _label = Value
        End Set
    End Property
    Public Property NumberingLetter() As String
        Get
            Return _numberingLetter
        End Get
        Set(ByVal Value As String)
            _numberingLetter = Value
        End Set
    End Property
    ''' <summary>
    ''' Plain storage. AddToDisplayRow takes its element index as an argument and does not read this
    ''' field.
    ''' </summary>
    Private _elementIndex As Integer
    Public Property ElementIndex() As Integer
        Get
            Return _elementIndex
        End Get
        Set(ByVal Value As Integer)
            _elementIndex = Value
        End Set
    End Property
    ''' <summary>
    ''' Plain storage, not set by any code in this class.
    ''' </summary>
    Private _height As Integer
    Public Property Height() As Integer
        Get
            Return _height
        End Get
        Set(ByVal Value As Integer)
            _height = Value
        End Set
    End Property
    ''' <summary>
    ''' Plain storage, not set by any code in this class.
    ''' </summary>
    Private _pageStart As Integer
    Public Property PageStart() As Integer
        Get
            Return _pageStart
        End Get
        Set(ByVal Value As Integer)
            _pageStart = Value
        End Set
    End Property

    ''' <summary>
    ''' The font is copied through FontUtilities.GetFontClone. The color comes from the instructions
    ''' color setting.
    ''' </summary>
    Public Sub New()
        MyFont = FontUtilities.GetFontClone(FormWorkspace.AppSettings.MyDocumentFonts.FontTitle)
        MyColor = FormWorkspace.AppSettings.MyDocumentColors.ColorInstructions
    End Sub

    ''' <summary>
    ''' Appends this title's items to displayRow and advances its CurrentTop and Height by the space
    ''' used. A Nothing row does nothing. leftIndent stays 0 when no number is drawn.
    ''' </summary>
    Public Sub AddToDisplayRow(displayRow As DisplayRow, elementIndex As Integer, numberingFont As Font, numberingColor As Color, showNumbering As Boolean)
        If displayRow Is Nothing Then Exit Sub
        Dim leftIndent As Integer
        If showNumbering Then
            If NumberingLetter <> String.Empty Then
                ' The number uses the title font while the title is shown, and a copy of
                ' numberingFont when it is hidden.
                Dim numFont As Font = MyFont
                If Visible = False Then numFont = DirectCast(numberingFont.Clone, Font)
                Dim numberItem As New TextItem(NumberingLetter, numFont, numberingColor) With {
                    .ElementIndex = elementIndex,
                    .SectionIndex = displayRow.SectionIndex}
                ' Placed at the current top before any title line is added, so it lines up with
                ' the first line.
                numberItem.SetLocationLeft(displayRow.CurrentLeft, 0)
                numberItem.SetLocationTop(displayRow.CurrentTop)
                ' Title text starts 5 units past the number's width, so a number 20 wide gives a
                ' leftIndent of 25.
                leftIndent = numberItem.Width + 5
                displayRow.MyItems.Add(numberItem)
            End If
        End If
        Dim heightOfLine As Integer = FontUtilities.GetFontHeight(MyFont)
        If Visible = True Then
            ' The wrap width is 94 percent of the width left after the indent. With Width 600 and
            ' leftIndent 25 this gives 540.5, passed as a Decimal to GetTextLines. CInt of the
            ' same value, used for TextLineItem, rounds half to even and gives 540.
            Dim textLines As ArrayList = Utilities.GetTextLines(Text, CDec(((displayRow.Width - leftIndent) * 0.94)), MyFont)
            For i As Integer = 0 To textLines.Count - 1
                Dim titleItem As New TextLineItem(CStr(textLines.Item(i)), MyFont, MyColor, CInt((displayRow.Width - leftIndent) * 0.94), AlignmentEnumeration.Left) With {
                    .ItemType = ItemTypeEnumeration.Instructions,
                    .ElementIndex = elementIndex,
                    .SectionIndex = displayRow.SectionIndex}
                titleItem.SetLocationLeft(displayRow.CurrentLeft + leftIndent, 0)
                titleItem.SetLocationTop(displayRow.CurrentTop)
                ' Every line gets the fixed font height, so lines stack evenly. CurrentTop and
                ' Height grow by that amount per line.
                titleItem.Height = heightOfLine
                displayRow.MyItems.Add(titleItem)
                displayRow.CurrentTop += heightOfLine
                displayRow.Height += heightOfLine
            Next
        Else
            ' When the title is hidden but numbering is on, one line of title-font height is still
            ' reserved. This happens even when NumberingLetter is empty and no number was drawn.
            If showNumbering Then
                displayRow.CurrentTop += heightOfLine
                displayRow.Height += heightOfLine
            End If
        End If
        ' Spacing is added in every case, including when nothing was drawn.
        displayRow.CurrentTop += Spacing
        displayRow.Height += Spacing
    End Sub
#End Region

#Region "Serialization"
    ''' <summary>
    ''' Writes this object's properties under the name "Title" through XmlUtilities and returns the
    ''' same writer for chaining. A Nothing writer is returned untouched.
    ''' </summary>
    Public Function WriteProperties(writer As XmlWriter) As XmlWriter
        If writer IsNot Nothing Then XmlUtilities.WriteProperties(writer, Me, "Title")
        Return writer
    End Function
    ''' <summary>
    ''' Reads properties saved under "Title". A Nothing iterator leaves every value as it is.
    ''' </summary>
    Public Sub ReadProperties(iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then XmlUtilities.ReadProperties(iterator, Me, "Title", False)
    End Sub

#End Region


    ''' <summary>
    ''' Shallow copy with the font and label replaced by copies, so the clone shares neither. The
    ''' integers and NumberingLetter are copied as they stand.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim myClone As SetTitle = DirectCast(Me.MemberwiseClone(), SetTitle)
        myClone.MyFont = DirectCast(Me.MyFont.Clone, Font)
        Dim newLabel As XLabel = DirectCast(Me.Label.Clone, XLabel)
        myClone.Label = newLabel
        Return myClone
    End Function
End Class
End Namespace
