' Keeps the file paths for several data sets the user can choose, such as the small image
' collection, graph data labels, currency collection, epigraphs and number words. The constructor
' sets each path to an empty string, so until a setter or ReadProperties changes them the getters
' return empty strings rather than Nothing. WriteProperties and ReadProperties pass the object to
' XmlUtilities under the element name "FilePaths", and each does nothing when given Nothing.
Imports System.Xml.XPath
Imports System.ComponentModel

Public Class FilePaths
    Public Sub New()
        SmallImageCollectionFilePath = String.Empty
        LineGraphDataLabelsFilePath = String.Empty
        BarGraphDataLabelsFilePath = String.Empty
        CurrentCurrencyCollectionFilePath = String.Empty
        CurrentEpigraphsFilePath = String.Empty
        NumberWordsFilePath = String.Empty
    End Sub


    ''' <summary>
    ''' Setters store the value as given, with no check that the path exists or is non-empty.
    ''' </summary>
    Private _smallImageCollectionFilePath As String
    <Browsable(True)>
    Public Property SmallImageCollectionFilePath() As String
        Get
            Return _smallImageCollectionFilePath
        End Get
        Set(ByVal value As String)
            _smallImageCollectionFilePath = value
        End Set
    End Property

    Private _lineGraphDataLabelsFilePath As String
    <Browsable(True)>
    Public Property LineGraphDataLabelsFilePath() As String
        Get
            Return _lineGraphDataLabelsFilePath
        End Get
        Set(ByVal value As String)
            _lineGraphDataLabelsFilePath = value
        End Set
    End Property

    Private _barGraphDataLabelsFilePath As String
    <Browsable(True)>
    Public Property BarGraphDataLabelsFilePath() As String
        Get
            Return _barGraphDataLabelsFilePath
        End Get
        Set(ByVal value As String)
            _barGraphDataLabelsFilePath = value
        End Set
    End Property


    Private _currentCurrencyCollectionFilePath As String
    <Browsable(True)>
    Public Property CurrentCurrencyCollectionFilePath() As String
        Get
            Return _currentCurrencyCollectionFilePath
        End Get
        Set(ByVal value As String)
            _currentCurrencyCollectionFilePath = value
        End Set
    End Property

    Private _currentEpigraphsFilePath As String
    <Browsable(True)>
    Public Property CurrentEpigraphsFilePath() As String
        Get
            Return _currentEpigraphsFilePath
        End Get
        Set(ByVal value As String)
            _currentEpigraphsFilePath = value
        End Set
    End Property


    Private _numberWordsFilePath As String
    <Browsable(True)>
    Public Property NumberWordsFilePath() As String
        Get
            Return _numberWordsFilePath
        End Get
        Set(ByVal value As String)
            _numberWordsFilePath = value
        End Set
    End Property


    ''' <summary>
    ''' Returns the writer for chaining; when myWriter is Nothing, nothing is written and Nothing is
    ''' returned.
    ''' </summary>
    Public Function WriteProperties(ByVal myWriter As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If (myWriter IsNot Nothing) Then
            myWriter = XmlUtilities.WriteProperties(myWriter, Me, "FilePaths")
        End If
        Return myWriter
    End Function

    ''' <summary>
    ''' When myIterator is Nothing, the paths keep the empty strings from the constructor or
    ''' whatever was set since.
    ''' </summary>
    Public Sub ReadProperties(ByVal myIterator As System.Xml.XPath.XPathNodeIterator)
        If (myIterator IsNot Nothing) Then
            XmlUtilities.ReadProperties(myIterator, Me, "FilePaths", False)
        End If
    End Sub


End Class
