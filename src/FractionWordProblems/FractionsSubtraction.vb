' Holds three exercise-generation settings (a pipe-separated list of allowed denominators, a
' lowest-terms flag and a nested cardinal-number settings object) and moves them between a
' SmartPropertyGrid editor and XML. GetProperties lays the settings out as one grid subcategory.
' WriteProperties wraps them in an element named by the caller, and ReadProperties finds an
' element of that same name and loads its children back. The nested cardinal-number object
' supplies its own grid rows and XML in each of these paths, and the code uses it without a null
' check, so it must not be Nothing when they run.
Option Strict On

Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Properties
Imports ZallaLor.MathResourceStudio7.Properties.Common
Imports ZallaLor.MathResourceStudio7.Properties.Editors
Imports ZallaLor.MathResourceStudio7.Properties.TypeConverters
Imports VisualHint.SmartPropertyGrid
Imports System.Drawing.Design

Namespace FractionWordProblems
    Public Class FractionsSubtraction
        Implements ICloneable

        '**********************************************************************
        ' Initialization, Destruction, Disposal
        '**********************************************************************
#Region "Initialization, Destruction, Disposal"

        Public Sub New()
        End Sub

        ''' <summary>
        ''' MemberwiseClone is enough for the string and Boolean fields, but it would leave both
        ''' copies sharing one cardinal-number object, so that object is cloned separately and edits
        ''' to one copy stay out of the other.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim copy As FractionsSubtraction = DirectCast(MyBase.MemberwiseClone(), FractionsSubtraction)
            copy._cardinalNumbers = DirectCast(_cardinalNumbers.Clone(), FractionsCardinalNumberProperties)
            Return copy
        End Function

#End Region

        '**********************************************************************
        ' Properties
        '**********************************************************************
#Region "Properties"

        ''' <summary>
        ''' Pipe-separated candidate denominators; the default "3|4|5|6|8" gives five choices.
        ''' </summary>
        <Browsable(True), TypeConverter(GetType(ConverterGeneric)), Editor(GetType(EditorOperationsDenominators), GetType(UITypeEditor))>
        Public Property Denominators() As String
            Get
                Return _denominators
            End Get
            Set(ByVal Value As String)
                _denominators = Value
            End Set
        End Property

        <Browsable(True), PropertyValueDisplayedAs("", "")>
        Public Property LowestTerms() As Boolean
            Get
                Return _lowestTerms
            End Get
            Set(ByVal Value As Boolean)
                _lowestTerms = Value
            End Set
        End Property

        ''' <summary>
        ''' The setter accepts any value, including Nothing, yet GetProperties, WriteProperties and
        ''' ReadProperties all call into this object without checking it.
        ''' </summary>
        Public Property CardinalNumbers() As FractionsCardinalNumberProperties
            Get
                Return _cardinalNumbers
            End Get
            Set(ByVal Value As FractionsCardinalNumberProperties)
                _cardinalNumbers = Value
            End Set
        End Property

#End Region

        '**********************************************************************
        ' Public Methods
        '**********************************************************************
#Region "Public Methods"

        ''' <summary>
        ''' Adds a subcategory under categoryEnum, puts Denominators at position 1 and Lowest Terms
        ''' at position 2, then lets the cardinal-number settings add their rows inside the same
        ''' subcategory. The grid binds each row to a property of Me through the name string, so
        ''' renaming a property means updating that string here.
        ''' </summary>
        Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

            Dim pe0 As PropertyEnumerator = Nothing
            Dim pe1 As PropertyEnumerator = Nothing

            pe0 = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

            pe1 = propGrid.AppendProperty(pe0, 1, "Denominators", Me, "Denominators", "")
            pe1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            pe1.Property.Comment = "Sets the possible denominator values."

            pe1 = propGrid.AppendProperty(pe0, 2, "Lowest Terms", Me, "LowestTerms", "")
            ' The checkbox feel and look make the Boolean display and edit as a checkbox.
            pe1.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            pe1.Property.Value.Look = New PropertyCheckboxLook
            pe1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            pe1.Property.Comment = "Specifies whether fractions are in lowest terms."

            CardinalNumbers.GetProperties(propGrid, pe0, "Cardinal Numbers")
        End Sub

        ''' <summary>
        ''' When writer is Nothing, nothing is written and Nothing is returned. Otherwise one
        ''' element named prefix holds the General-category properties followed by the
        ''' cardinal-number settings, and the writer handed back by the helpers is returned.
        ''' </summary>
        Public Function WriteProperties(ByVal writer As XmlWriter, ByVal prefix As String) As XmlWriter
            If writer IsNot Nothing Then
                writer.WriteStartElement(prefix)
                writer = XmlUtilities.WriteProperties(writer, Me, "General")
                writer = CardinalNumbers.WriteProperties(writer)
                ' Closing the element after both nested writes keeps the cardinal-number output
                ' inside the prefix element.
                writer.WriteEndElement()
            End If
            Return writer
        End Function

        ''' <summary>
        ''' Searches the current node and its whole subtree for elements whose local name is prefix
        ''' in the fixed namespace, and reads only the first match. It returns False when there is
        ''' no match, and the fields keep their current values.
        ''' </summary>
        Public Function ReadProperties(ByVal iterator As XPathNodeIterator, ByVal prefix As String) As Boolean
            Dim iterRoot As XPathNodeIterator = iterator.Current.SelectDescendants(prefix, "http://www.zallalor.com", True)
            If Not iterRoot.MoveNext() Then Return False
            Dim iterator2 As XPathNodeIterator = iterRoot.Current.SelectChildren(XPathNodeType.Element)
            ' A matching element with no child elements still returns True but changes nothing.
            If iterator2.Count > 0 Then
                XmlUtilities.ReadProperties(iterator2, Me, "General", False)
                CardinalNumbers.ReadProperties(iterator2)
            End If
            Return True
        End Function

#End Region

        '**********************************************************************
        ' Class Constants, Variables, and Properties
        '**********************************************************************
#Region "Class Constants, Variables, and Properties"

        Private _denominators As String = "3|4|5|6|8"
        Private _lowestTerms As Boolean
        ''' <summary>
        ''' Created with the object so a fresh instance can be shown, written and read at once.
        ''' </summary>
        Private _cardinalNumbers As FractionsCardinalNumberProperties = New FractionsCardinalNumberProperties

#End Region

    End Class
End Namespace
