' Sets up an exercise that adds two fractions and shows the sum, plus two matching classes that
' hold the settings for each addend. The exercise takes a fraction group, shows its values through
' UpdateValues, and computes the answer in CalculateSolution according to the answer settings.
' Edit opens a modal editor, and on OK it replaces the group, refreshes the shown values and
' recalculates. RefreshStructureFormat restyles the fractions, the plus and equals labels and the
' separator lines. Each addend class stores a denominator list, a lowest-terms flag and
' cardinal-number settings, shows them in a property grid and saves or loads them under its own
' XML element.
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio7.Components

Public Class FractionsAdditionExercise
    Inherits FractionExercise

    ''' <summary>
    ''' The group is stored before UpdateValues runs, so later calls to CalculateSolution and Edit
    ''' read the same group that was shown.
    ''' </summary>
    Public Sub New(fractionValueGroup As Fractions.FractionGroup)
        MyBase.new()

        Me.FractionValueGroup = fractionValueGroup

        Me.UpdateValues(fractionValueGroup)
    End Sub

    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, reducedFont As Font, ByVal color As Color, ByVal keyColor As Color)
        ' Update;
        Me.Fraction1.Update(font, reducedFont, color, keyColor)
        Me.Fraction2.Update(font, reducedFont, color, keyColor)
        ' The solution gets keyColor for both its normal and key colour, so it is drawn entirely
        ' in the key colour while the addends use the normal colour.
        Me.Solution.Update(font, reducedFont, keyColor, keyColor)

        ' Plus sign;
        Me.Labels("operand").Text = My.Resources.SymbolAddition
        Me.Labels("operand").Font = font
        Me.Labels("operand").Color = color

        ' Alignment;
        If Me.Orientation = Enumerations.OrientationEnumeration.Horizontal Then
            Me.Labels("operand").Alignment = StringAlignment.Center
        Else
            Me.Labels("operand").Alignment = StringAlignment.Near
        End If

        ' Equals sign;
        If Me.Orientation = Enumerations.OrientationEnumeration.Horizontal Then
            Me.Labels("equals").Text = My.Resources.SymbolEquivalent
            Me.Labels("equals").Font = font
            Me.Labels("equals").Color = color
            Me.Labels("equals").Alignment = StringAlignment.Center
        End If

        ' Separator Lines;
        For Each line As XLine In Me.Lines
            line.Color = color
        Next
    End Sub
    ''' <summary>
    ''' Reads only the first two fractions of the group, so the group must hold at least two or
    ''' indexing fails.
    ''' </summary>
    Public Overrides Sub CalculateSolution()
        Dim f1 As Fractions.Fraction = Me.FractionValueGroup.Fractions(0)
        Dim f2 As Fractions.Fraction = Me.FractionValueGroup.Fractions(1)

        Dim sum As Fractions.Fraction = f1 + f2

        ' Use Settings;
        If Me.AnswerInLowestTerms = True Then sum.ToLowestTerms()
        ' One branch always runs: when AnswerAsMixedNumber is false the sum is forced to an
        ' improper fraction rather than left in whatever form the addition produced.
        If Me.AnswerAsMixedNumber = True Then sum.ToMixedNumber() Else sum.ToImproperFraction()

        ' Solution;
        Me.Solution.SetValues(sum.Numerator, sum.Denominator, sum.CardinalNumber)
    End Sub

    Public Overrides Function Edit() As Boolean
        ' The Using block disposes the dialog on both return paths.
        Using editor As New FractionsAdditionEditor
        editor.GroupBox1.Text = Me.ExerciseNumber.Text
        editor.Setup(FractionValueGroup)

        Dim result As DialogResult = editor.ShowDialog()

        ' Any result other than OK, such as Cancel, leaves the group untouched and returns False,
        ' so the caller can tell whether anything changed.
        If result = DialogResult.OK Then
            FractionValueGroup = editor.AcquireEditedValues

            ' Values are pushed to the display before the solution is recalculated from the new
            ' group.
            UpdateValues(FractionValueGroup)

            Me.CalculateSolution()

            Return True
        Else
            Return False
        End If
        End Using
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone makes a shallow copy; it is then passed to the Clone overload that takes
        ' an object, and that overload's result is what is returned.
        Dim obj As FractionsAdditionExercise = CType(Me.MemberwiseClone, FractionsAdditionExercise)
        obj = CType(Me.Clone(obj), FractionsAdditionExercise)

        Return obj
    End Function
End Class

#Region " FRACTIONS ADDITION ADDEND 1 "
Public Class FractionsAdditionAddend1
    Implements ICloneable

#Region " Instance Variables "
    ''' <summary>
    ''' A pipe-separated list of denominator values, used as the default until the property grid or
    ''' loaded XML sets another list.
    ''' </summary>
    Private _denominators As String = "3|4|5|6|8"
    Private _lowestTerms As Boolean

    ''' <summary>
    ''' Created with the object so that GetProperties, WriteProperties and ReadProperties can call
    ''' into it without a null check.
    ''' </summary>
    Private _cardinalNumbers As New FractionsCardinalNumberProperties
#End Region

#Region " Public Interface "

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' MemberwiseClone is shallow, so the copy is given its own CardinalNumbers object.
        Dim copy As FractionsAdditionAddend1 = CType(Me.MemberwiseClone, FractionsAdditionAddend1)
        copy._cardinalNumbers = CType(_cardinalNumbers.Clone, FractionsCardinalNumberProperties)
        Return copy
    End Function

    <Browsable(True)> _
    <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
    <Editor(GetType(Properties.Editors.EditorOperationsDenominators), GetType(Drawing.Design.UITypeEditor))> _
    Public Property Denominators() As String
        Get
            Return _denominators
        End Get
        Set(ByVal Value As String)
            _denominators = Value
        End Set
    End Property

    <Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs(New String() {"", ""})> _
    Public Property LowestTerms() As Boolean
        Get
            Return Me._lowestTerms
        End Get
        Set(ByVal Value As Boolean)
            Me._lowestTerms = Value
        End Set
    End Property

    Public Property CardinalNumbers() As FractionsCardinalNumberProperties
        Get
            Return Me._cardinalNumbers
        End Get
        Set(ByVal Value As FractionsCardinalNumberProperties)
            Me._cardinalNumbers = Value
        End Set
    End Property

    ''' <summary>
    ''' Adds one subcategory under the given category, with Denominators in first place and Lowest
    ''' Terms in second, and then nests the cardinal-number settings in that same subcategory.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)
        ' Set Reference;
        If propGrid Is Nothing Then Throw New System.ArgumentNullException("propGrid")

        Dim subcatEnum As PropertyEnumerator = Nothing
        Dim propertyEnum As PropertyEnumerator = Nothing

        subcatEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

            propertyEnum = propGrid.AppendProperty(subcatEnum, 1, "Denominators", Me, "Denominators", "")
            ' Both properties get the ExerciseSetGenerate tag, which marks them apart from
            ' properties that carry other tags.
            propertyEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            propertyEnum.Property.Comment = "Sets the possible denominator values."

            propertyEnum = propGrid.AppendProperty(subcatEnum, 2, "Lowest Terms", Me, "LowestTerms", "")
            ' The grid's registered checkbox feel and a checkbox look make the Boolean show as a
            ' checkbox.
            propertyEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propertyEnum.Property.Value.Look = New PropertyCheckboxLook
            propertyEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            propertyEnum.Property.Comment = "Specifies whether fractions are in lowest terms."

        Me.CardinalNumbers.GetProperties(propGrid, subcatEnum, "Cardinal Numbers")
    End Sub

    ''' <summary>
    ''' A null writer is returned as it is and nothing is written; otherwise the general properties
    ''' and then the cardinal numbers are wrapped in one Addend1 element.
    ''' </summary>
    Public Function WriteProperties(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If Not writer Is Nothing Then
            writer.WriteStartElement("Addend1")

            ' Each helper returns the writer it used, and that writer is kept for the next call so
            ' the chain stays on one writer.
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = Me.CardinalNumbers.WriteProperties(writer)

            writer.WriteEndElement()
        End If

        Return writer
    End Function

    Public Function ReadProperties(ByVal iterator As System.Xml.XPath.XPathNodeIterator) As Boolean
        Dim XPather As System.Xml.XPath.XPathNodeIterator

        ' The True argument lets the current node itself match, and MoveNext moves to the first
        ' Addend1 found in the namespace.
        XPather = iterator.Current.SelectDescendants("Addend1", "http://www.zallalor.com", True)
        XPather.MoveNext()
        XPather = XPather.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

        ' Properties are read only when the element has child elements; otherwise the current
        ' values and defaults stay in place.
        If XPather.Count > 0 Then
            XmlUtilities.ReadProperties(XPather, Me, "General", False)

            Me.CardinalNumbers.ReadProperties(XPather)
        End If

        ' Always returns True, whether or not anything was read.
        Return True
    End Function
#End Region
End Class
#End Region

#Region " FRACTIONS ADDITION ADDEND 2 "
''' <summary>
''' Has the same members and defaults as the first addend; only the XML element name differs, so
''' both addends can be saved under one parent and found separately.
''' </summary>
Public Class FractionsAdditionAddend2
    Implements ICloneable

#Region " Instance Variables "
    Private _denominators As String = "3|4|5|6|8"
    Private _lowestTerms As Boolean

    Private _cardinalNumbers As New FractionsCardinalNumberProperties
#End Region

#Region " Public Interface "

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim copy As FractionsAdditionAddend2 = CType(Me.MemberwiseClone, FractionsAdditionAddend2)
        ' Like the first addend, the copy gets its own cardinal-number settings, so editing one
        ' copy's settings does not change the other's.
        copy._cardinalNumbers = CType(_cardinalNumbers.Clone, FractionsCardinalNumberProperties)
        Return copy
    End Function

    <Browsable(True)> _
    <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
    <Editor(GetType(Properties.Editors.EditorOperationsDenominators), GetType(Drawing.Design.UITypeEditor))> _
    Public Property Denominators() As String
        Get
            Return _denominators
        End Get
        Set(ByVal Value As String)
            _denominators = Value
        End Set
    End Property

    <Browsable(True)> _
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs(New String() {"", ""})> _
    Public Property LowestTerms() As Boolean
        Get
            Return Me._lowestTerms
        End Get
        Set(ByVal Value As Boolean)
            Me._lowestTerms = Value
        End Set
    End Property

    Public Property CardinalNumbers() As FractionsCardinalNumberProperties
        Get
            Return Me._cardinalNumbers
        End Get
        Set(ByVal Value As FractionsCardinalNumberProperties)
            Me._cardinalNumbers = Value
        End Set
    End Property

    Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)
        ' Set Reference;
        If propGrid Is Nothing Then Throw New System.ArgumentNullException("propGrid")

        Dim subcatEnum As PropertyEnumerator = Nothing
        Dim propertyEnum As PropertyEnumerator = Nothing

        subcatEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

            propertyEnum = propGrid.AppendProperty(subcatEnum, 1, "Denominators", Me, "Denominators", "")
            propertyEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            propertyEnum.Property.Comment = "Sets the possible denominator values."

            propertyEnum = propGrid.AppendProperty(subcatEnum, 2, "Lowest Terms", Me, "LowestTerms", "")
            propertyEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propertyEnum.Property.Value.Look = New PropertyCheckboxLook
            propertyEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            propertyEnum.Property.Comment = "Specifies whether fractions are in lowest terms."

        Me.CardinalNumbers.GetProperties(propGrid, subcatEnum, "Cardinal Numbers")
    End Sub

    Public Function WriteProperties(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
        If Not writer Is Nothing Then
            ' The Addend2 element name must match the name searched for in ReadProperties, or
            ' saved settings will not load.
            writer.WriteStartElement("Addend2")

            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = Me.CardinalNumbers.WriteProperties(writer)

            writer.WriteEndElement()
        End If

        Return writer
    End Function

    Public Function ReadProperties(ByVal iterator As System.Xml.XPath.XPathNodeIterator) As Boolean
        Dim XPather As System.Xml.XPath.XPathNodeIterator

        ' Finds the first Addend2 element, including the current node itself, so an Addend1
        ' element in the same document is not read by mistake.
        XPather = iterator.Current.SelectDescendants("Addend2", "http://www.zallalor.com", True)
        XPather.MoveNext()
        XPather = XPather.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)

        ' With no child elements nothing is read, and the method still returns True.
        If XPather.Count > 0 Then
            XmlUtilities.ReadProperties(XPather, Me, "General", False)

            Me.CardinalNumbers.ReadProperties(XPather)
        End If

        Return True
    End Function
#End Region

End Class
#End Region
