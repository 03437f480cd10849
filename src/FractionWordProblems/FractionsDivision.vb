Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio7.Components
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Factorizations
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.Fractions

Namespace FractionWordProblems
''' <summary>
''' Settings for fraction division problems: the denominator list, the reduction and lowest-terms
''' flags, and the whole-number options, which are shown in the property grid and saved to XML.
''' </summary>
Public Class FractionsDivision
    Implements ICloneable


#Region "Construction and Destruction"
    ''' <summary>
    ''' Public sub constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

    End Sub
#End Region


#Region "ICloneable implementation"

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim result As FractionsDivision

        ' MemberwiseClone copies fields shallowly, so the clone is given its own CardinalNumbers
        ' instance.
        result = CType(Me.MemberwiseClone, FractionsDivision)
        result._cardinalNumbers = CType(_cardinalNumbers.Clone, FractionsCardinalNumberProperties)
        Return result
    End Function

#End Region


#Region "Variables and Properties"
    ' declare member for denominators for factor table creation
    Private _denominators As String = "3|4|5|6|8"
    ' declare member for lowest terms option
    Private _lowestTerms As Boolean

    ''' <summary>
    ''' List or range of whole numbers that are divisors for all denominators in the operation
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Browsable(True), TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)), Editor(GetType(Properties.Editors.EditorOperationsDenominators), GetType(Drawing.Design.UITypeEditor))> _
    Public Property Denominators() As String
        Get
            ' A pipe-separated list, "3|4|5|6|8" by default. It is returned exactly as stored.
            Return _denominators
        End Get
        Set(ByVal value As String)
            ' Stored as given. No parsing or range check happens here, so an empty or malformed
            ' list is kept until it is used.
            _denominators = value
        End Set
    End Property


    ''' <summary>
    ''' Restricts factor choices to lowest terms
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute("", "")> _
    Public Property LowestTerms() As Boolean
        Get
            Return _lowestTerms
        End Get
        Set(ByVal value As Boolean)
            ' Stored independently of Reducible. Setting one flag never clears the other.
            _lowestTerms = value
        End Set
    End Property

    ' declare member for reducible factors
    Private _reducible As Boolean


    ''' <summary>
    ''' Allows factors that can be reduced. Where necessary gcf's are modified to allow reduction
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Browsable(True), VisualHint.SmartPropertyGrid.PropertyValueDisplayedAsAttribute("", "")> _
    Public Property Reducible() As Boolean
        Get
            Return _reducible
        End Get
        Set(ByVal value As Boolean)
            _reducible = value
        End Set
    End Property

    ' declare member for cardinal number properties
    Private _cardinalNumbers As FractionsCardinalNumberProperties = New FractionsCardinalNumberProperties

    ''' <summary>
    ''' Access to cardinal numbers properties for whole number problems
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CardinalNumbers() As FractionsCardinalNumberProperties
        Get
            Return _cardinalNumbers
        End Get
        Set(ByVal value As FractionsCardinalNumberProperties)
            _cardinalNumbers = value
        End Set
    End Property

#End Region


#Region "Methods"
    Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, _
       ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, _
       ByVal subcategoryName As String)

        ' Only propGrid is checked. A Nothing categoryEnum is passed straight to
        ' AppendSubCategory.
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim fractionCategory As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim topLevelEnumerator As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

        ' get category enumerator for exercise generation properties
        fractionCategory = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        ' get properties enumerator
        topLevelEnumerator = propGrid.AppendProperty(fractionCategory, 1, _
            "Denominators", Me, _
            "Denominators", "")
        topLevelEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        topLevelEnumerator.Property.Comment = "Sets the possible denominator values."

        ' get properties enumerator
        topLevelEnumerator = propGrid.AppendProperty(fractionCategory, 2, _
            "Favor Reducible", Me, _
            "Reducible", "")
        ' The checkbox feel and look make the Boolean editable by clicking instead of picking from
        ' a list.
        topLevelEnumerator.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        topLevelEnumerator.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        topLevelEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        ' The precedence described here is not applied by these properties; both flags keep
        ' whatever values they are given.
        topLevelEnumerator.Property.Comment = "Where possible fractions are generated that can be reduced. " & _
            "Select denominators compatible with reduction: i.e. 4,10,12 and not 7,11,13. " & _
            "Selecting Lowest Terms option negates this option."

        ' get properties enumerator
        topLevelEnumerator = propGrid.AppendProperty(fractionCategory, 2, _
            "Lowest Terms", Me, _
            "LowestTerms", "")
        topLevelEnumerator.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        topLevelEnumerator.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
        topLevelEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        topLevelEnumerator.Property.Comment = "Specifies whether fractions are in lowest terms."


        ' get cardinal number properties
        Me.CardinalNumbers.GetProperties(propGrid, fractionCategory, "Cardinal Numbers")

    End Sub

    ''' <summary>
    ''' Allows FractionsSettings to write it's own property loadout
    ''' </summary>
    ''' <param name="writer">Xmlwriter object to persist the values.</param>
    ''' <returns>XmlWriter</returns>
    ''' <remarks>Values are persisted from structure member values and property loadout</remarks>
    Public Function WriteProperties(ByVal writer As System.Xml.XmlWriter, ByVal prefix As String) As System.Xml.XmlWriter

        ' When writer is Nothing, nothing is written and Nothing is returned.
        If Not writer Is Nothing Then

            ' Everything in this module is nested under one element named by prefix.
            ' ReadProperties locates the module by that same name.
            writer.WriteStartElement(prefix)


            ' write properties for this settings module
            writer = XmlUtilities.WriteProperties(writer, Me, "General")


            ' write cardinal number properties
            writer = Me.CardinalNumbers.WriteProperties(writer)


            ' Closes the prefix element only after the cardinal number properties are written, so
            ' they stay inside the module element.
            writer.WriteEndElement()

        End If

        ' Returns the writer produced by the utility calls, which callers should keep using.
        Return writer

    End Function

    ''' <summary>
    ''' Determines if element properties can be acquired from reader
    ''' </summary>
    ''' <param name="iterator">XPathNodeIterator object that is used to select node required for property retrieval</param>
    ''' <param name="prefix">String that defines namespace for root element of module</param>
    ''' <returns>Boolean</returns>
    ''' <remarks>Returns false if root element not found, true if found. Populates structure 
    ''' members from property loadout without validation. Polymorphic read operation is thereby created.</remarks>
    Public Function ReadProperties(ByVal iterator As System.Xml.XPath.XPathNodeIterator, ByVal prefix As String) As Boolean

        ' declare local variables
        Dim subIterator As System.Xml.XPath.XPathNodeIterator


        ' Searches the current node and its descendants for an element with the local name prefix
        ' in the module namespace.
        subIterator = iterator.Current.SelectDescendants(prefix, "http://www.zallalor.com", True)
        If Not subIterator.MoveNext() Then Return False
        ' Only the direct child elements of the module element are read.
        subIterator = subIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

        ' With no child elements both reads are skipped, and the current property values stay
        ' unchanged.
        If subIterator.Count > 0 Then
            ' get non-cardinal number properties
            XmlUtilities.ReadProperties(subIterator, Me, "General", False)

            ' get cardinal number properties
            Me.CardinalNumbers.ReadProperties(subIterator)
        End If

        ' True once the module element is found, whether or not any child element was read.
        Return True

    End Function

#End Region

End Class
End Namespace
