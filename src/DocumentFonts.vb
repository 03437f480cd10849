' Holds the fonts a document uses for each kind of element (exercise parts, assignment parts,
' title groups, grids, number lines, headers and footers), plus a separate font for editing. The
' constructor derives every element font from one sans-serif default, so DefaultFont has to exist
' before the others are built. WriteProperties and ReadProperties pass the whole object to
' XmlUtilities under the element name "DocumentFonts". Clone gives a second DocumentFonts that
' shares its Font instances with the original.
Imports System.Drawing
Imports System.ComponentModel

''' <summary>
''' Implements ICloneable so callers can take a copy; see Clone for how far that copy goes.
''' </summary>
Public Class DocumentFonts 'document font settings
    Implements ICloneable

#Region "Font properties"

    ''' <summary>
    ''' Backing fields keep whatever Font reference they are given; the setters neither copy the new
    ''' font nor dispose the one they replace, so the caller decides what happens to the old
    ''' instance.
    ''' </summary>
    Private _defaultFont As Font
    ''' <summary>
    ''' Browsable(True) keeps each font visible when the object is shown in a PropertyGrid or a
    ''' similar designer surface.
    ''' </summary>
    <Browsable(True)>
    Public Property DefaultFont() As Font
        Get
            Return _defaultFont
        End Get
        Set(ByVal value As Font)
            _defaultFont = value
        End Set
    End Property

    ''' <summary>
    ''' Font for editing controls, kept apart from DefaultFont; the constructor builds it at 9.75
    ''' points from the system message box font rather than from DefaultFont.
    ''' </summary>
    Private _defaultEditorFont As Font
    <Browsable(True)>
    Public Property DefaultEditorFont() As Font
        Get
            Return _defaultEditorFont
        End Get
        Set(ByVal value As Font)
            _defaultEditorFont = value
        End Set
    End Property

#Region "Exercise Elements"

    ''' <summary>
    ''' Exercise-element fonts start as copies of DefaultFont, except FontTitle, which the
    ''' constructor makes 14-point bold.
    ''' </summary>
    Private _fontExercises As Font
    <Browsable(True)>
    Public Property FontExercises() As Font
        Get
            Return _fontExercises
        End Get
        Set(ByVal value As Font)
            _fontExercises = value
        End Set
    End Property

    Private _fontInstructions As Font
    <Browsable(True)>
    Public Property FontInstructions() As Font
        Get
            Return _fontInstructions
        End Get
        Set(ByVal value As Font)
            _fontInstructions = value
        End Set
    End Property

    Private _fontTitle As Font
    <Browsable(True)>
    Public Property FontTitle() As Font
        Get
            Return _fontTitle
        End Get
        Set(ByVal value As Font)
            _fontTitle = value
        End Set
    End Property

    Private _fontNumbering As Font
    <Browsable(True)>
    Public Property FontNumbering() As Font
        Get
            Return _fontNumbering
        End Get
        Set(ByVal value As Font)
            _fontNumbering = value
        End Set
    End Property

    Private _fontAnswerBanks As Font
    <Browsable(True)>
    Public Property FontAnswerBanks() As Font
        Get
            Return _fontAnswerBanks
        End Get
        Set(ByVal value As Font)
            _fontAnswerBanks = value
        End Set
    End Property

#End Region

#Region "Assignment Elements"

    ''' <summary>
    ''' Assignment-element fonts; the constructor enlarges FontCumulativeAnswersTitle and FontTitles
    ''' to 18 points and makes FontCumulativeAnswersSubTitles bold at the default size.
    ''' </summary>
    Private _fontCumulativeAnswersValues As Font
    <Browsable(True)>
    Public Property FontCumulativeAnswersValues() As Font
        Get
            Return _fontCumulativeAnswersValues
        End Get
        Set(ByVal value As Font)
            _fontCumulativeAnswersValues = value
        End Set
    End Property

    Private _fontCumulativeAnswersNumbering As Font
    <Browsable(True)>
    Public Property FontCumulativeAnswersNumbering() As Font
        Get
            Return _fontCumulativeAnswersNumbering
        End Get
        Set(ByVal value As Font)
            _fontCumulativeAnswersNumbering = value
        End Set
    End Property

    Private _fontCumulativeAnswersTitle As Font
    <Browsable(True)>
    Public Property FontCumulativeAnswersTitle() As Font
        Get
            Return _fontCumulativeAnswersTitle
        End Get
        Set(ByVal value As Font)
            _fontCumulativeAnswersTitle = value
        End Set
    End Property

    Private _fontCumulativeAnswersSubTitles As Font
    <Browsable(True)>
    Public Property FontCumulativeAnswersSubTitles() As Font
        Get
            Return _fontCumulativeAnswersSubTitles
        End Get
        Set(ByVal value As Font)
            _fontCumulativeAnswersSubTitles = value
        End Set
    End Property

    Private _fontTitles As Font
    <Browsable(True)>
    Public Property FontTitles() As Font
        Get
            Return _fontTitles
        End Get
        Set(ByVal value As Font)
            _fontTitles = value
        End Set
    End Property

    Private _fontTextBlocks As Font
    <Browsable(True)>
    Public Property FontTextBlocks() As Font
        Get
            Return _fontTextBlocks
        End Get
        Set(ByVal value As Font)
            _fontTextBlocks = value
        End Set
    End Property

    Private _fontEpigraphs As Font
    <Browsable(True)>
    Public Property FontEpigraphs() As Font
        Get
            Return _fontEpigraphs
        End Get
        Set(ByVal value As Font)
            _fontEpigraphs = value
        End Set
    End Property

#End Region

#Region "Title Group Elements"

    ''' <summary>
    ''' FontTitleGroupTitle starts at 24 points; the other title group fonts start as plain copies
    ''' of DefaultFont.
    ''' </summary>
    Private _fontTitleGroupFields As Font
    <Browsable(True)>
    Public Property FontTitleGroupFields() As Font
        Get
            Return _fontTitleGroupFields
        End Get
        Set(ByVal value As Font)
            _fontTitleGroupFields = value
        End Set
    End Property

    Private _fontTitleGroupTitle As Font
    <Browsable(True)>
    Public Property FontTitleGroupTitle() As Font
        Get
            Return _fontTitleGroupTitle
        End Get
        Set(ByVal value As Font)
            _fontTitleGroupTitle = value
        End Set
    End Property

    Private _fontTitleGroupEpigraph As Font
    <Browsable(True)>
    Public Property FontTitleGroupEpigraph() As Font
        Get
            Return _fontTitleGroupEpigraph
        End Get
        Set(ByVal value As Font)
            _fontTitleGroupEpigraph = value
        End Set
    End Property

    Private _fontTitleGroupInstructions As Font
    <Browsable(True)>
    Public Property FontTitleGroupInstructions() As Font
        Get
            Return _fontTitleGroupInstructions
        End Get
        Set(ByVal value As Font)
            _fontTitleGroupInstructions = value
        End Set
    End Property

#End Region

#Region "Grid"

    ''' <summary>
    ''' Grid labels start at 8 points, smaller than the default, in the default family and style.
    ''' </summary>
    Private _fontGridLabels As Font
    <Browsable(True)>
    Public Property FontGridLabels() As Font
        Get
            Return _fontGridLabels
        End Get
        Set(ByVal value As Font)
            _fontGridLabels = value
        End Set
    End Property

#End Region

#Region "Number Line"

    ''' <summary>
    ''' Number line labels start at 9 points in the default family and style.
    ''' </summary>
    Private _fontNumberLineLabels As Font
    <Browsable(True)>
    Public Property FontNumberLineLabels() As Font
        Get
            Return _fontNumberLineLabels
        End Get
        Set(ByVal value As Font)
            _fontNumberLineLabels = value
        End Set
    End Property

#End Region

#Region "Header and Footer"

    ''' <summary>
    ''' Header and footer text starts at 10 points in the default family and style.
    ''' </summary>
    Private _fontHeaderFooter As Font
    <Browsable(True)>
    Public Property FontHeaderFooter() As Font
        Get
            Return _fontHeaderFooter
        End Get
        Set(ByVal value As Font)
            _fontHeaderFooter = value
        End Set
    End Property

#End Region

#End Region

    ''' <summary>
    ''' Builds each element font as its own Font instance, so replacing or disposing one property's
    ''' font leaves the others usable; each takes DefaultFont's family name and, unless overridden
    ''' below, its size and style.
    ''' </summary>
    Sub New()
        'editor font
        Using editorFont As Font = Drawing.SystemFonts.MessageBoxFont()
            DefaultEditorFont = New Font(editorFont.Name, 9.75F, editorFont.Style)
        End Using

        ' DefaultFont must be assigned here, before the lines below, because each of them reads
        ' DefaultFont.Name, Size and Style.
        DefaultFont = FontUtilities.GetFullStyleSansSerifFont(12.0F)

        'copy defaults to the rest
        FontExercises = New Font(DefaultFont.Name, DefaultFont.Size, DefaultFont.Style)
        FontNumbering = New Font(DefaultFont.Name, DefaultFont.Size, DefaultFont.Style)
        FontAnswerBanks = New Font(DefaultFont.Name, DefaultFont.Size, DefaultFont.Style)
        FontEpigraphs = New Font(DefaultFont.Name, DefaultFont.Size, DefaultFont.Style)

        FontCumulativeAnswersValues = New Font(DefaultFont.Name, DefaultFont.Size, DefaultFont.Style)
        FontCumulativeAnswersNumbering = New Font(DefaultFont.Name, DefaultFont.Size, DefaultFont.Style)
        ' Example: with a 12-point regular default, this gives an 18-point regular font of the
        ' same family, while the subtitles on the next line stay at 12 points but bold.
        FontCumulativeAnswersTitle = New Font(DefaultFont.Name, 18.0F, DefaultFont.Style)
        FontCumulativeAnswersSubTitles = New Font(DefaultFont.Name, DefaultFont.Size, FontStyle.Bold)
        FontTitles = New Font(DefaultFont.Name, 18.0F, DefaultFont.Style)
        FontTextBlocks = New Font(DefaultFont.Name, DefaultFont.Size, DefaultFont.Style)

        FontInstructions = New Font(DefaultFont.Name, DefaultFont.Size, DefaultFont.Style)
        ' FontTitle ignores DefaultFont's style and is forced bold at 14 points.
        FontTitle = New Font(DefaultFont.Name, 14.0F, FontStyle.Bold)

        FontTitleGroupFields = New Font(DefaultFont.Name, DefaultFont.Size, DefaultFont.Style)
        FontTitleGroupTitle = New Font(DefaultFont.Name, 24.0F, DefaultFont.Style)
        FontTitleGroupEpigraph = New Font(DefaultFont.Name, DefaultFont.Size, DefaultFont.Style)
        FontTitleGroupInstructions = New Font(DefaultFont.Name, DefaultFont.Size, DefaultFont.Style)

        FontGridLabels = New Font(DefaultFont.Name, 8.0F, DefaultFont.Style)
        FontNumberLineLabels = New Font(DefaultFont.Name, 9.0F, DefaultFont.Style)
        FontHeaderFooter = New Font(DefaultFont.Name, 10.0F, DefaultFont.Style)

    End Sub

    ''' <summary>
    ''' Returns the writer so calls can be chained; when writer is Nothing, nothing is written and
    ''' Nothing is returned.
    ''' </summary>
    Public Function WriteProperties(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If writer IsNot Nothing Then
            writer = XmlUtilities.WriteProperties(writer, Me, "DocumentFonts")
        End If
        Return writer
    End Function

    ''' <summary>
    ''' When iterator is Nothing, every font keeps the value set by the constructor or by earlier
    ''' calls.
    ''' </summary>
    Public Sub ReadProperties(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "DocumentFonts", False)
        End If
    End Sub

    ''' <summary>
    ''' MemberwiseClone already copies every field reference, so the clone's fonts are the same Font
    ''' instances as this object's, and the assignments below store those same references again.
    ''' Assigning a new font on either object leaves the other unchanged, but disposing a shared
    ''' Font affects both.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim retDocumentFonts As DocumentFonts = CType(Me.MemberwiseClone(), DocumentFonts)

        retDocumentFonts.FontExercises = Me.FontExercises
        retDocumentFonts.FontAnswerBanks = Me.FontAnswerBanks
        retDocumentFonts.FontEpigraphs = Me.FontEpigraphs
        retDocumentFonts.FontInstructions = Me.FontInstructions
        retDocumentFonts.FontNumbering = Me.FontNumbering
        retDocumentFonts.FontTextBlocks = Me.FontTextBlocks
        retDocumentFonts.FontTitles = Me.FontTitles

        retDocumentFonts.FontGridLabels = Me.FontGridLabels
        retDocumentFonts.FontNumberLineLabels = Me.FontNumberLineLabels

        retDocumentFonts.FontTitleGroupFields = Me.FontTitleGroupFields
        retDocumentFonts.FontTitleGroupTitle = Me.FontTitleGroupTitle
        retDocumentFonts.FontTitleGroupEpigraph = Me.FontTitleGroupEpigraph
        retDocumentFonts.FontTitleGroupInstructions = Me.FontTitleGroupInstructions
        Return retDocumentFonts
    End Function

End Class
