Imports System.Drawing
Imports System.ComponentModel

''' <summary>
''' Holds the colour used for each page element. Color is a structure, so each property holds its
''' own copy and nothing is shared between properties or between objects.
''' </summary>
Public Class DocumentColors
    ''' <summary>
    ''' Every element starts black except grid labels (DimGray) and grid lines (Silver), so the grid
    ''' prints lighter than the black graph lines.
    ''' </summary>
    Public Sub New()
        ' The constructor assigns all 22 properties exactly once, through their setters. A
        ' property added later must also be set here, or its backing field keeps the structure's
        ' default, Color.Empty, which is not black.
        ColorExercises = Color.Black
        ColorInstructions = Color.Black
        ColorNumbering = Color.Black
        ColorAnswerBanks = Color.Black

        ColorCumulativeAnswersValues = Color.Black
        ColorCumulativeAnswersNumbering = Color.Black
        ColorCumulativeAnswersTitle = Color.Black
        ColorCumulativeAnswersSubTitles = Color.Black
        ColorTitle = Color.Black
        ColorTitles = Color.Black
        ColorTextBlocks = Color.Black
        ColorEpigraphs = Color.Black

        ' The title group colours share names with ColorTitle, ColorEpigraphs and
        ' ColorInstructions but use their own fields, so changing either one of a pair leaves the
        ' other at its own value.
        ColorTitleGroupFields = Color.Black
        ColorTitleGroupTitle = Color.Black
        ColorTitleGroupEpigraph = Color.Black
        ColorTitleGroupInstructions = Color.Black

        ColorGridLabels = Color.DimGray
        ColorGridLines = Color.Silver
        ColorGraphLines = Color.Black

        ColorNumberLines = Color.Black
        ColorNumberLineLabels = Color.Black
        ColorHeaderFooter = Color.Black

    End Sub

    ''' <summary>
    ''' Every property below follows one pattern: a private field holds the value, and the setter
    ''' stores whatever Color it gets with no check. Color.Empty or a colour with any alpha value is
    ''' kept exactly as given.
    ''' </summary>
    Private _colorExercises As Color
    ''' <summary>
    ''' Browsable(True), from System.ComponentModel, marks the property as one that a property grid
    ''' should list for editing.
    ''' </summary>
    <Browsable(True)>
    Public Property ColorExercises() As Color
        Get
            Return _colorExercises
        End Get
        Set(ByVal value As Color)
            _colorExercises = value
        End Set
    End Property

    ''' <summary>
    ''' ColorInstructions has its own field, separate from ColorTitleGroupInstructions further down,
    ''' so the two can hold different colours.
    ''' </summary>
    Private _colorInstructions As Color
    <Browsable(True)>
    Public Property ColorInstructions() As Color
        Get
            Return _colorInstructions
        End Get
        Set(ByVal value As Color)
            _colorInstructions = value
        End Set
    End Property

    Private _colorNumbering As Color
    <Browsable(True)>
    Public Property ColorNumbering() As Color
        Get
            Return _colorNumbering
        End Get
        Set(ByVal value As Color)
            _colorNumbering = value
        End Set
    End Property

    Private _colorAnswerBanks As Color
    <Browsable(True)>
    Public Property ColorAnswerBanks() As Color
        Get
            Return _colorAnswerBanks
        End Get
        Set(ByVal value As Color)
            _colorAnswerBanks = value
        End Set
    End Property


    ''' <summary>
    ''' The four ColorCumulativeAnswers properties are a group that the constructor sets together,
    ''' all to black, but each one can then be changed on its own.
    ''' </summary>
    Private _colorCumulativeAnswersValues As Color
    <Browsable(True)>
    Public Property ColorCumulativeAnswersValues() As Color
        Get
            Return _colorCumulativeAnswersValues
        End Get
        Set(ByVal value As Color)
            _colorCumulativeAnswersValues = value
        End Set
    End Property

    ''' <summary>
    ''' This is kept apart from ColorNumbering, so the two numbering colours can differ. Setting one
    ''' never touches the other.
    ''' </summary>
    Private _colorCumulativeAnswersNumbering As Color
    <Browsable(True)>
    Public Property ColorCumulativeAnswersNumbering() As Color
        Get
            Return _colorCumulativeAnswersNumbering
        End Get
        Set(ByVal value As Color)
            _colorCumulativeAnswersNumbering = value
        End Set
    End Property

    Private _colorCumulativeAnswersTitle As Color
    <Browsable(True)>
    Public Property ColorCumulativeAnswersTitle() As Color
        Get
            Return _colorCumulativeAnswersTitle
        End Get
        Set(ByVal value As Color)
            _colorCumulativeAnswersTitle = value
        End Set
    End Property

    Private _colorCumulativeAnswersSubTitles As Color
    <Browsable(True)>
    Public Property ColorCumulativeAnswersSubTitles() As Color
        Get
            Return _colorCumulativeAnswersSubTitles
        End Get
        Set(ByVal value As Color)
            _colorCumulativeAnswersSubTitles = value
        End Set
    End Property


    ''' <summary>
    ''' ColorTitle and ColorTitles are separate settings, matching FontTitle and FontTitles in
    ''' DocumentFonts.
    ''' </summary>
    Private _colorTitle As Color
    <Browsable(True)>
    Public Property ColorTitle() As Color
        Get
            Return _colorTitle
        End Get
        Set(ByVal value As Color)
            _colorTitle = value
        End Set
    End Property

    ''' <summary>
    ''' ColorTitles is the plural counterpart of ColorTitle. Both start black, but they are separate
    ''' fields, so setting one leaves the other unchanged.
    ''' </summary>
    Private _colorTitles As Color
    <Browsable(True)>
    Public Property ColorTitles() As Color
        Get
            Return _colorTitles
        End Get
        Set(ByVal value As Color)
            _colorTitles = value
        End Set
    End Property


    Private _colorTextBlocks As Color
    <Browsable(True)>
    Public Property ColorTextBlocks() As Color
        Get
            Return _colorTextBlocks
        End Get
        Set(ByVal value As Color)
            _colorTextBlocks = value
        End Set
    End Property

    ''' <summary>
    ''' ColorEpigraphs is plural and ColorTitleGroupEpigraph is singular. They are two separate
    ''' settings, and code that reads one gets nothing from the other.
    ''' </summary>
    Private _colorEpigraphs As Color
    <Browsable(True)>
    Public Property ColorEpigraphs() As Color
        Get
            Return _colorEpigraphs
        End Get
        Set(ByVal value As Color)
            _colorEpigraphs = value
        End Set
    End Property

#Region "Title Group - Area at Top of Page"

    ''' <summary>
    ''' The region only groups these four properties in the editor. It does not change how they are
    ''' stored, written or read.
    ''' </summary>
    Private _colorTitleGroupFields As Color
    <Browsable(True)>
    Public Property ColorTitleGroupFields() As Color
        Get
            Return _colorTitleGroupFields
        End Get
        Set(ByVal value As Color)
            _colorTitleGroupFields = value
        End Set
    End Property

    ''' <summary>
    ''' ColorTitleGroupTitle is separate from ColorTitle and ColorTitles, so a title in the title
    ''' group can take a colour of its own.
    ''' </summary>
    Private _colorTitleGroupTitle As Color
    <Browsable(True)>
    Public Property ColorTitleGroupTitle() As Color
        Get
            Return _colorTitleGroupTitle
        End Get
        Set(ByVal value As Color)
            _colorTitleGroupTitle = value
        End Set
    End Property

    Private _colorTitleGroupEpigraph As Color
    <Browsable(True)>
    Public Property ColorTitleGroupEpigraph() As Color
        Get
            Return _colorTitleGroupEpigraph
        End Get
        Set(ByVal value As Color)
            _colorTitleGroupEpigraph = value
        End Set
    End Property

    Private _colorTitleGroupInstructions As Color
    <Browsable(True)>
    Public Property ColorTitleGroupInstructions() As Color
        Get
            Return _colorTitleGroupInstructions
        End Get
        Set(ByVal value As Color)
            _colorTitleGroupInstructions = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Grid labels, grid lines and graph lines are three independent settings, so the grid can be
    ''' recoloured without changing the graph lines.
    ''' </summary>
    Private _colorGridLabels As Color
    <Browsable(True)>
    Public Property ColorGridLabels() As Color
        Get
            Return _colorGridLabels
        End Get
        Set(ByVal value As Color)
            _colorGridLabels = value
        End Set
    End Property

    Private _colorGridLines As Color
    <Browsable(True)>
    Public Property ColorGridLines() As Color
        Get
            Return _colorGridLines
        End Get
        Set(ByVal value As Color)
            _colorGridLines = value
        End Set
    End Property

    ''' <summary>
    ''' Declared with the qualified name, but it is the same System.Drawing.Color type as the other
    ''' properties.
    ''' </summary>
    Private _colorGraphLines As System.Drawing.Color
    <Browsable(True)>
    Public Property ColorGraphLines() As Drawing.Color
        Get
            Return _colorGraphLines
        End Get
        Set(ByVal value As Drawing.Color)
            _colorGraphLines = value
        End Set
    End Property

    ''' <summary>
    ''' Number lines and their labels are split like the grid settings, so the labels can be
    ''' coloured apart from the lines.
    ''' </summary>
    Private _colorNumberLines As Color
    <Browsable(True)>
    Public Property ColorNumberLines() As Color
        Get
            Return _colorNumberLines
        End Get
        Set(ByVal value As Color)
            _colorNumberLines = value
        End Set
    End Property

    Private _colorNumberLineLabels As Color
    <Browsable(True)>
    Public Property ColorNumberLineLabels() As Color
        Get
            Return _colorNumberLineLabels
        End Get
        Set(ByVal value As Color)
            _colorNumberLineLabels = value
        End Set
    End Property

    ''' <summary>
    ''' One colour serves both the header and the footer. No property here sets either of them
    ''' alone.
    ''' </summary>
    Private _colorHeaderFooter As Color
    <Browsable(True)>
    Public Property ColorHeaderFooter() As Color
        Get
            Return _colorHeaderFooter
        End Get
        Set(ByVal value As Color)
            _colorHeaderFooter = value
        End Set
    End Property

    ''' <summary>
    ''' The XML element is named DefaultColors, not DocumentColors. ReadProperties uses the same
    ''' name, and changing it in only one place would stop saved colours from loading.
    ''' </summary>
    Public Function WriteProperties(ByVal myWriter As System.Xml.XmlWriter) As System.Xml.XmlWriter
        ' The instance is passed as Me together with the element name, and whatever
        ' XmlUtilities.WriteProperties returns replaces the local writer reference.
        If (myWriter IsNot Nothing) Then
            ' A Nothing writer is returned unchanged and nothing is written.
            myWriter = XmlUtilities.WriteProperties(myWriter, Me, "DefaultColors")
        End If
        ' The writer is returned so that a caller can pass it straight on to the next object that
        ' writes itself. The caller gets the helper's return value when writing happened, and its
        ' own Nothing otherwise.
        Return myWriter
    End Function

    ''' <summary>
    ''' A Nothing iterator keeps the colours set by the constructor or by an earlier read.
    ''' </summary>
    Public Sub ReadProperties(ByVal myIterator As System.Xml.XPath.XPathNodeIterator)
        ' The guard makes sure that XmlUtilities.ReadProperties is only called with an iterator
        ' that exists.
        If (myIterator IsNot Nothing) Then
            ' Values are read into this same instance rather than into a new object, so any code
            ' already holding a reference to it sees the loaded colours without reassigning
            ' anything.
            XmlUtilities.ReadProperties(myIterator, Me, "DefaultColors", False)
        End If
    End Sub

End Class
