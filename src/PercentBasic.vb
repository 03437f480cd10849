' Builds a worksheet section of basic percent exercises, where each exercise pairs a random number
' from a configurable range with a percent drawn from the Percents setting and hides one of the
' percent, the number or the answer. Generation fills ValueSets first, then SetSolutions and
' SetHiddenValues update each value set, CreateExercises wraps each set in an exercise at the same
' index, and CreateStructure and RefreshStructure lay them out. ValueSets and Items are kept
' parallel by position, which CreateExercises, Shuffle and EditItem rely on. Settings are shown in
' a property grid and written to XML with the value sets, and opening a saved set rebuilds
' exercises from the stored sets instead of drawing new numbers.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Xml
Imports System.Xml.XPath

Imports VisualHint.SmartPropertyGrid

Imports ZallaLor.MathResourceStudio7.DocData
Imports ZallaLor.MathResourceStudio7.Enumerations
Imports ZallaLor.MathResourceStudio7.Items
Imports ZallaLor.MathResourceStudio7.MyCollections
Imports ZallaLor.MathResourceStudio7.MyMath
Imports ZallaLor.MathResourceStudio7.Properties.TypeConverters
Imports ZallaLor.MathResourceStudio7.Properties.Editors

Public Class PercentBasic : Inherits ExerciseSet
  Public Sub New()
    MyBase.New()
    ' ElementName becomes the XML element name in WriteElement, and HasAnswerBank lets EditItem
    ' push edited solutions into the answer bank.
    Me.ElementName = "PercentBasic"
    Me.Name = "Percent - Basic"
    Me.Instructions.Text = "Calculate the given percent of each value."
    Me.Title.Text = Me.Name
    'set properties
    Me.HasAnswerBank = True
  End Sub
#Region " Properties "
  <Browsable(True)> _
  <PropertyValueDisplayedAs("Percent", "Number", "Answer", "Random")> _
  Public Property HiddenValue As PercentBasicHiddenValueType = PercentBasicHiddenValueType.Answer
  <Browsable(True)> _
  <PropertyValueDisplayedAs("Line", "Box", "Blank")> _
  Public Property HiddenValueStyle As HiddenValueDisplayStyleEnumeration = HiddenValueDisplayStyleEnumeration.Line

  ''' <summary>
  ''' Backing field rather than auto-property so Clone can replace it with a copied collection.
  ''' </summary>
  Private _valueSets As New TCollection(Of PercentBasicValueSet)
  Public ReadOnly Property ValueSets() As TCollection(Of PercentBasicValueSet)
    Get
      Return Me._valueSets
    End Get
  End Property

  <Browsable(True)> _
  <TypeConverter(GetType(ConverterGeneric))> _
  <Editor(GetType(EditorPercent), GetType(UITypeEditor))> _
  Public Property Percents() As String = CStr(10)
  <Browsable(True)> _
  <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 999999999)> _
  Public Property RangeHigh() As Int32 = 999
  <Browsable(True)> _
  <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 999999999)> _
  Public Property RangeLow() As Int32 = 1
  <Browsable(True)>
  <PropertyValueDisplayedAs("Normal", "Balanced")>
  Public Property Distribution As DistributionEnumeration = DistributionEnumeration.Balanced
  <Browsable(True)> _
  <PropertyValueDisplayedAs("", "")> _
  Public Property Round As Boolean
  <Browsable(True)> _
  <PropertyValueDisplayedAs("", "")> _
  Public Property Currency As Boolean
#End Region

  ''' <summary>
  ''' Each Tag matches the override that consumes the setting: Update for hidden value, style and
  ''' currency, which ExerciseSetUpdate reapplies, and Generate for percent, range, distribution and
  ''' rounding, which only GenerateNewData reads.
  ''' </summary>
  Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
    If propGrid Is Nothing Then Throw New System.ArgumentNullException("propGrid")
    Dim pc1 As PropertyEnumerator = Nothing
    Dim pc2 As PropertyEnumerator = Nothing
    Dim pc3 As PropertyEnumerator = Nothing

    pc1 = MyBase.GetInitialProperties(propGrid)

    ' Hidden Value
    pc2 = propGrid.AppendProperty(pc1, 1, "Hidden Value", Me, "HiddenValue", "")
    pc2.Property.Feel = propGrid.GetRegisteredFeel("list")
    pc2.Property.Comment = "Sets the hidden values in the questions."
    pc2.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
    ' Hidden Value Style
    pc2 = propGrid.AppendProperty(pc1, 1, "Hidden Value Style", Me, "HiddenValueStyle", "")
    pc2.Property.Feel = propGrid.GetRegisteredFeel("list")
    pc2.Property.Comment = "Sets the display style of the hidden values."
    pc2.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

    ' Percent
    pc2 = propGrid.AppendProperty(pc1, 1, "Percent", Me, "Percents", "")
    pc2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    pc2.Property.Comment = "Sets the percent values."

    ' Formatted with the current culture, so in an English locale the comments read "0 to
    ' 999,999,999".
    Dim range As String = 0.ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & 999999999.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
    pc2 = propGrid.AppendSubCategory(pc1, 1, "Numbers")
    ' Range High
    pc3 = propGrid.AppendProperty(pc2, 1, "Range High", Me, "RangeHigh", "")
    pc3.Property.Comment = "Sets the high end of the value range. Valid values: " & range
    pc3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    ' Range Low
    pc3 = propGrid.AppendProperty(pc2, 1, "Range Low", Me, "RangeLow", "")
    pc3.Property.Comment = "Sets the low end of the value range. Valid values: " & range
    pc3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    ' Distribution
    pc3 = propGrid.AppendProperty(pc2, 3, "Distribution", Me, "Distribution", "")
    pc3.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
    pc3.Property.Value.Look = New PropertyRadioButtonLook
    ' One grid row per radio option: two displayed values give a height multiplier of 2.
    pc3.Property.HeightMultiplier = pc3.Property.Value.GetDisplayedValues.Length
    pc3.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
    pc3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    'Round
    pc3 = propGrid.AppendProperty(pc2, 2, "Round", Me, "Round", "")
    pc3.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
    pc3.Property.Value.Look = New PropertyCheckboxLook
    pc3.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
    pc3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

    ' Currency
    pc3 = propGrid.AppendProperty(pc2, 6, "Currency", Me, "Currency", "")
    pc3.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
    pc3.Property.Value.Look = New PropertyCheckboxLook
    pc3.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
    pc3.Property.Comment = "Determines whether numbers are formatted as currency."

    MyBase.GetFinalProperties(propGrid)

  End Sub

  ''' <summary>
  ''' Order matters: solutions and hidden values need filled value sets, exercises are built from
  ''' those sets, and structure needs the exercises; the base call runs last.
  ''' </summary>
  Public Overrides Sub ExerciseSetGenerate()

    Me.GenerateNewData()
    Me.SetSolutions()
    Me.SetHiddenValues()
    Me.CreateExercises()

    Me.CreateStructure()

    MyBase.ExerciseSetGenerate()

  End Sub
  ''' <summary>
  ''' No GenerateNewData or SetHiddenValues here, so loaded numbers are kept and each read set keeps
  ''' whatever hidden value it carries.
  ''' </summary>
  Public Overrides Sub SetupAfterOpen(ByVal width As Integer)

    Me.SetSolutions()
    Me.CreateExercises()

    Me.CreateStructure()
    Me.RefreshStructure()

    MyBase.SetupAfterOpen(width)

  End Sub
  Public Overrides Sub Refresh()

    MyBase.Refresh()

    Me.RefreshStructure()

  End Sub
  ''' <summary>
  ''' Recomputes solutions and hidden values on the existing sets without drawing new numbers or
  ''' rebuilding exercises.
  ''' </summary>
  Public Overrides Sub ExerciseSetUpdate()

    Me.SetSolutions()
    Me.SetHiddenValues()

    MyBase.ExerciseSetUpdate()

  End Sub
#Region " Generate / Shuffle "
  ''' <summary>
  ''' Draws NumberOfExercises value sets, retrying each one until its number and percent pair
  ''' differs from every earlier set.
  ''' </summary>
  Public Overrides Sub GenerateNewData()
    Dim vs As PercentBasicValueSet

    Dim rFrom As Int32 = Me.RangeLow
    Dim rTo As Int32 = Me.RangeHigh

    'set random list to avoid generating repetitive numbers
    Dim rList As Int32() = Utilities.GetRandomIntegerArray(Me.Percents, 200)

    rFrom = Utilities.CheckMinValue(rFrom, rTo)
    Dim ranges As TCollection(Of DigitRange) = Utilities.SetRanges(rFrom, rTo)

    Dim num1 As Integer
    Dim flag As Boolean

    Dim pNumber As Int32

    Me.ValueSets.Clear()
    Me.DuplicateCount = 0
    For i As Int32 = 0 To Me.NumberOfExercises - 1
      ' New Integer starts at zero, so each exercise gets its own fresh attempt count.
      Dim counter As New Integer

      'check for uniqueness
      Do Until counter > 1000
        ' A rounded number is still rounded before the duplicate check, so rounding narrows the
        ' pool and raises the chance of duplicates.
        num1 = Utilities.GetDistributedRandomInteger(rFrom, rTo, Me.Distribution, ranges)
        If Me.Round Then
          num1 = CInt(Utilities.RoundToHighestValue(num1))
        End If

        ' The percent is picked from the prebuilt pool by a random index rather than drawn fresh.
        pNumber = rList(Utilities.GetRandomCounter200)
        For j As Int32 = 0 To i - 1
          ' A duplicate needs both the same number and the same percent; 50 at 10 and 50 at 20 are
          ' distinct.
          If num1 = Me.ValueSets(j).NumericValue And pNumber = Me.ValueSets(j).Percent Then
            flag = True
            Exit For
          Else : flag = False
          End If
        Next
        If Not flag Then
          vs = New PercentBasicValueSet
          With vs
            .NumericValue = num1
            .Percent = pNumber
          End With
          Me.ValueSets.Add(vs)
          Exit Do
        Else
          'if all results are tried and duplicate is found, add anyway
          If counter = 1000 Then
            vs = New PercentBasicValueSet
            With vs
              .NumericValue = num1
              .Percent = pNumber
            End With
            Me.ValueSets.Add(vs)
            ' A nonzero count makes the method set ShowDuplicates after all exercises are drawn.
            Me.DuplicateCount += 1
          End If
        End If
        counter += 1
      Loop
    Next
    'set duplicate flag
    If Me.DuplicateCount > 0 Then : Me.ShowDuplicates = True : End If

  End Sub
  ''' <summary>
  ''' Copies the set-wide Currency and HiddenValueStyle onto every value set and recomputes its
  ''' solution; used on generate, open and update alike.
  ''' </summary>
  Private Sub SetSolutions()
    For Each vs As PercentBasicValueSet In Me.ValueSets
      vs.Currency = Me.Currency
      vs.CalculateSolution()
      vs.HiddenValueStyle = Me.HiddenValueStyle
    Next
  End Sub
  Private Sub SetHiddenValues()
    For Each vs As PercentBasicValueSet In Me.ValueSets
      If Me.HiddenValue = PercentBasicHiddenValueType.Random Then
        vs.HiddenValue = FormWorkspace.MyRandom.Next(3)
      Else
        vs.HiddenValue = Me.HiddenValue
      End If
    Next
  End Sub
  ''' <summary>
  ''' ExerciseIndex equals the position in ValueSets, which EditItem uses to address the matching
  ''' answer bank entry.
  ''' </summary>
  Public Sub CreateExercises()

    Me.Items.Clear()

    For i As Int32 = 0 To Me.ValueSets.Count - 1
      Dim ex As New PercentBasicExercise(Me.ValueSets(i))
      ex.ExerciseIndex = i
      Me.Items.Add(ex)
    Next

  End Sub
  Public Sub CreateStructure()

    For Each ex As Exercise In Me.Items
      ex.CreateStructure()
    Next ex

  End Sub
  ''' <summary>
  ''' Fonts and colors are applied before label widths are measured and equalized, and
  ''' CalculateDimensions runs only after every width and answer line option has been set.
  ''' </summary>
  Public Sub RefreshStructure()

    Dim diff As Int32 = Me.AcquireCurrencyAlignmentFactor
    For Each ex As PercentBasicExercise In Me.Items
      ex.CurrencyAlignmentFactor = diff
      ex.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
      ex.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
    Next ex

    Me.SetHiddenValueLabelWidths()

    For Each ex As PercentBasicExercise In Me.Items
      ex.SetAnswerLineOptions(Me.Appearance.AnswerLines)
    Next

    For Each ex As PercentBasicExercise In Me.Items
      ex.CalculateDimensions()
    Next ex

  End Sub
  ''' <summary>
  ''' First pass finds the widest percent, number and answer labels across all exercises; second
  ''' pass applies only the width of the label each exercise hides. Example: percent widths 30, 42
  ''' and 35 give 42 to every exercise hiding its percent.
  ''' </summary>
  Public Sub SetHiddenValueLabelWidths()

    Dim pWidth As Int32
    Dim nWidth As Int32
    Dim aWidth As Int32
    Dim width As Int32

    For Each ex As PercentBasicExercise In Me.Items
      'set width for Percent
      width = ex.PercentLabelWidth
      If width > pWidth Then : pWidth = width : End If
      'set width for Number1
      width = ex.NumberLabelWidth
      If width > nWidth Then : nWidth = width : End If
      'set width for Answer
      width = ex.AcquireAnswerLabelWidth
      If width > aWidth Then : aWidth = width : End If
    Next ex

    For Each ex As PercentBasicExercise In Me.Items
      Select Case ex.AcquireHiddenValue
        Case PercentBasicHiddenValueType.Percent
          ex.SetPercentLabelWidth(pWidth)
        Case PercentBasicHiddenValueType.Number
          ex.SetNumberLabelWidth(nWidth)
        Case PercentBasicHiddenValueType.Answer
          ex.SetAnswerLabelWidth(aWidth)
      End Select
    Next ex

  End Sub
  ''' <summary>
  ''' One permutation is applied to both collections so ValueSets(i) and Items(i) stay paired; the
  ''' reordered entries are gathered in temporary collections before the originals are cleared.
  ''' </summary>
  Public Overrides Sub Shuffle()

    Dim newVS As TCollection(Of PercentBasicValueSet)
    newVS = New TCollection(Of PercentBasicValueSet)

    Dim newItems As ItemCollection
    newItems = New ItemCollection

    Dim newIndex As TCollection(Of Integer)
    newIndex = Utilities.GetScrambledIntegers(Me.ValueSets.Count)

    For i As Int32 = 0 To Me.ValueSets.Count - 1
      newVS.Add(Me.ValueSets(newIndex(i)))
      newItems.Add(Me.Items(newIndex(i)))
    Next i

    Me.ValueSets.Clear()
    Me.Items.Clear()

    For Each vs As PercentBasicValueSet In newVS
      Me.ValueSets.Add(vs)
    Next
    For Each ex As Exercise In newItems
      Me.Items.Add(ex)
    Next

  End Sub
#End Region
#Region " Read / Write "
  ''' <summary>
  ''' Writes general properties, then base content, then a ValueSets element holding each set;
  ''' ReadElement expects this same layout.
  ''' </summary>
  Public Overrides Function WriteElement(ByVal writer As XmlWriter) As XmlWriter
    If writer Is Nothing Then Throw New System.ArgumentNullException("writer")

    writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

    writer = XmlUtilities.WriteProperties(writer, Me, "General")
    writer = MyBase.WriteElement(writer)

    writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
    For Each vs As PercentBasicValueSet In Me.ValueSets
      writer = vs.WriteXml(writer)
    Next
    writer.WriteEndElement()

    writer.WriteEndElement()

    Return writer

  End Function
  ''' <summary>
  ''' Writes only settings, without value sets, so options can be reused without carrying generated
  ''' numbers.
  ''' </summary>
  Public Overrides Function WriteOptions(ByVal writer As XmlWriter) As XmlWriter
    If writer Is Nothing Then Throw New System.ArgumentNullException("writer")
    writer = XmlUtilities.WriteProperties(writer, Me, "General")
    writer = MyBase.WriteOptions(writer)
    Return writer
  End Function
  ''' <summary>
  ''' A null iterator is ignored. Value sets are appended to the existing collection, which is not
  ''' cleared first.
  ''' </summary>
  Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
    If iterator Is Nothing Then Exit Sub
    XmlUtilities.ReadProperties(iterator, Me, "General", False)
    MyBase.ReadElement(iterator)
    Dim nodeIterator As XPathNodeIterator

    'import ValueSets
    nodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
    nodeIterator.MoveNext()
    nodeIterator = nodeIterator.Current.SelectChildren(XPathNodeType.Element)
    If nodeIterator.Count > 0 Then
      Dim vs As PercentBasicValueSet
      Do While nodeIterator.MoveNext
        vs = New PercentBasicValueSet
        Dim elementIterator As XPathNodeIterator = nodeIterator.Current.SelectChildren(XPathNodeType.Element)
        vs.ReadXml(elementIterator)
        Me.ValueSets.Add(vs)
      Loop
    End If

  End Sub
  Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
    If iterator Is Nothing Then Exit Sub
    XmlUtilities.ReadProperties(iterator, Me, "General", False)
    MyBase.ReadOptions(iterator)
  End Sub
#End Region

  ''' <summary>
  ''' Returns True only when the item is a PercentBasicExercise and its Edit call succeeds; the
  ''' answer bank entry at its ExerciseIndex then takes the new string solution.
  ''' </summary>
  Public Overrides Function EditItem(ByVal item As Item) As Boolean

    If item Is Nothing Then Return False

    If item.ItemType = ItemTypeEnumeration.Exercise Then

      Dim ex As PercentBasicExercise = TryCast(item, PercentBasicExercise)
      If ex IsNot Nothing Then

        If ex.Edit() Then
          Me.AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, ex.AcquireStringSolution())
          Return True
        End If

      End If

    End If

    Return False

  End Function

  ''' <summary>
  ''' MemberwiseClone copies the set shallowly, so ValueSets is cloned separately to keep the copy
  ''' from sharing the collection, and the result is then passed to the Clone overload that takes
  ''' the object.
  ''' </summary>
  Public Overrides Function Clone() As Object
    Dim wb As PercentBasic = DirectCast(MemberwiseClone(), PercentBasic)
    wb._valueSets = DirectCast(Me.ValueSets.Clone, TCollection(Of PercentBasicValueSet))
    wb = DirectCast(Clone(wb), PercentBasic)
    Return wb
  End Function

End Class
