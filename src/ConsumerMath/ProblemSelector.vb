' Lets the user switch shopping problems on or off in a grid, and models the priced items those
' problems use. The constructor copies the given problems into grid rows with an active flag, text
' and index. Pressing OK rebuilds a fresh collection from the rows. Closing with OK is cancelled
' unless some row is active, and a select checkbox sets every row's flag at once. ShoppingItem
' picks a random rounded unit price within its range, builds a quantity phrase, and saves and
' loads its fields as attributes of one XML element, in a fixed order.
Imports System.ComponentModel
Imports DevComponents.DotNetBar.SuperGrid
Imports ZallaLor.MathResourceStudio7.MyCollections

Namespace ConsumerMath

''' <summary>
''' ProblemSelector class. An instance of this class allows the user to choose the problems to be activated for a supermarket or other shopping scenario.
''' </summary>
Public Class ProblemSelector
  ''' <summary>
  ''' Replaced rather than edited: until OK is clicked it is the caller's collection, and after that
  ''' it is a newly built one.
  ''' </summary>
  Private _problems As TCollection(Of ShoppingProblem)

  Public ReadOnly Property Problems() As TCollection(Of ShoppingProblem)
    Get
      Return _problems
    End Get
  End Property
  Public Sub New(ByVal problems As TCollection(Of ShoppingProblem))
    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    Dim fontMessageBox As Font = SystemFonts.MessageBoxFont
    ' Keeps the message box font's family and style but fixes the size at 9 points.
    Me.Font = New Font(fontMessageBox.Name, 9, fontMessageBox.Style)
    Utilities.PrepareGrid(Me.SuperGridControl1)
    Me.BackColor = My.Forms.FormWorkspace.MetroColors.CanvasColorShadeLighter

    ' Must be stored before CollectionToGrid runs, since that method reads the rows through
    ' Problems.
    Me._problems = problems
    CollectionToGrid()
  End Sub

  Private Sub ProblemSelector_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
  End Sub

  Private Sub ProblemSelector_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
    ' Validation applies only to an OK close, so Cancel or the close box always closes.
    If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
      If Not IsAtLeastOneActive() Then
        Utilities.ShowWarningMessage("At least one problem must be active.")
        e.Cancel = True
      End If
    End If
  End Sub

  Private Sub CollectionToGrid()
    ' Clearing first stops rows from being duplicated if the grid is filled again.
    Me.SuperGridControl1.PrimaryGrid.Rows.Clear()

    Dim row As GridRow
    Dim index As Integer
    Dim problem As ShoppingProblem
    For index = 0 To Me.Problems.Count - 1
      problem = Me.Problems(index)
      row = Me.SuperGridControl1.PrimaryGrid.NewRow()
      row.Cells("GridColumnActive").Value = problem.Active
      row.Cells("GridColumnProblems").Value = problem.Value
      ' The cell names must match the grid's column names; the index is carried so
      ' GridToCollection can restore each problem's Index.
      row.Cells("GridColumnIndex").Value = problem.Index
      Me.SuperGridControl1.PrimaryGrid.Rows.Add(row)
    Next
  End Sub

  Private Sub GridToCollection()
    Dim row As GridRow
    Dim index As Integer
    ' Each row becomes a new ShoppingProblem with only Active, Value and Index set, kept in grid
    ' row order.
    Dim items As New TCollection(Of ShoppingProblem)
    Dim problem As ShoppingProblem
    For index = 0 To Me.SuperGridControl1.PrimaryGrid.Rows.Count - 1
      row = DirectCast(Me.SuperGridControl1.PrimaryGrid.Rows(index), GridRow)
      problem = New ShoppingProblem()
      problem.Active = CBool(row.Cells("GridColumnActive").Value)
      problem.Value = CStr(row.Cells("GridColumnProblems").Value)
      problem.Index = CInt(row.Cells("GridColumnIndex").Value)
      items.Add(problem)
    Next

    Me._problems = items
  End Sub

  Private Sub ButtonOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOk.Click
    GridToCollection()
  End Sub

  Private Sub CheckBoxSelect_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) _
      Handles CheckBoxSelect.CheckedChanged
    Dim bChecked As Boolean = Me.CheckBoxSelect.Checked
    ' Every row gets the checkbox state, overwriting any single-row choices.
    For Each row As GridRow In Me.SuperGridControl1.PrimaryGrid.Rows
      row.Cells("GridColumnActive").Value = bChecked
    Next
  End Sub

  ''' <summary>
  ''' Returns at the first checked row; an empty grid gives False.
  ''' </summary>
  Private Function IsAtLeastOneActive() As Boolean
    Dim row As GridRow
    Dim index As Integer
    For index = 0 To Me.SuperGridControl1.PrimaryGrid.Rows.Count - 1
      row = DirectCast(Me.SuperGridControl1.PrimaryGrid.Rows(index), GridRow)
      If CBool(row.Cells("GridColumnActive").Value) Then
        Return True
      End If
    Next
    Return False
  End Function
End Class

''' <summary>
''' A ShoppingItem object aggregates information required to use or set an item that's used in either of the shopping problems; the check to past due accounts or the supermarket shopping problem.
''' </summary>
Public Class ShoppingItem
  Implements ICloneable

  Private _singular As String = String.Empty
  Property Singular() As String
    Get
      Return _singular
    End Get
    Set(ByVal value As String)
      _singular = value
    End Set
  End Property

  Private _plural As String = String.Empty
  Property Plural() As String
    Get
      Return _plural
    End Get
    Set(ByVal value As String)
      _plural = value
    End Set
  End Property

  Private _lowPrice As Decimal
  Property LowPrice() As Decimal
    Get
      Return _lowPrice
    End Get
    Set(ByVal value As Decimal)
      _lowPrice = value
    End Set
  End Property

  Private _highPrice As Decimal
  Property HighPrice() As Decimal
    Get
      Return _highPrice
    End Get
    Set(ByVal value As Decimal)
      _highPrice = value
    End Set
  End Property

  Private _unitPrice As Decimal
  Property UnitPrice() As Decimal
    Get
      Return _unitPrice
    End Get
    Set(ByVal value As Decimal)
      _unitPrice = value
    End Set
  End Property

  Private _active As Boolean
  Property Active() As Boolean
    Get
      Return _active
    End Get
    Set(ByVal value As Boolean)
      _active = value
    End Set
  End Property

  Private _quantity As Integer
  Property Quantity() As Integer
    Get
      Return _quantity
    End Get
    Set(ByVal value As Integer)
      _quantity = value
    End Set
  End Property

  Private _itemString As String = String.Empty
  Property ItemString() As String
    Get
      Return _itemString
    End Get
    Set(ByVal value As String)
      _itemString = value
    End Set
  End Property

  ''' <summary>
  ''' Works in cents: with roundTo "0.25", LowPrice 1.10 and HighPrice 2.00, accuracy is 25 and the
  ''' limits are 110 and 200; a draw of 187 gives 7 steps, 175, so 1.75. roundTo must be at least
  ''' 0.01, or accuracy is zero and the integer division throws.
  ''' </summary>
  Public Sub SetUnitPrice(ByVal roundTo As String)
    Dim accuracy, lowLimit, highLimit, index As Integer
    accuracy = Convert.ToInt32(Decimal.Parse(roundTo, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture) * 100)
    lowLimit = Convert.ToInt32(Me.LowPrice * 100)
    highLimit = Convert.ToInt32(Me.HighPrice * 100)

    ' An inverted range collapses onto HighPrice instead of passing the limits reversed.
    If lowLimit > highLimit Then lowLimit = highLimit
    index = MyMath.Utilities.GetRandomInteger(lowLimit, highLimit + 1)
    ' Integer division rounds down to a multiple of accuracy, so the price can fall below
    ' LowPrice: a draw of 110 with accuracy 25 gives 100, so 1.00.
    Dim steps As Integer = index \ accuracy
    index = accuracy * steps
    Me.UnitPrice = Convert.ToDecimal(index * 0.01)
  End Sub

  ''' <summary>
  ''' A quantity of 1 gives an article plus the singular name; any other value, 0 included, gives
  ''' the number in words plus the plural name.
  ''' </summary>
  Public Sub SetQuantity(ByVal quantity As Integer)
    Me.Quantity = quantity
    If quantity = 1 Then
      Me.ItemString = ShoppingUtilities.GetArticle(Me.Singular) & " " & Me.Singular
    Else
      Me.ItemString = ShoppingUtilities.NumberToWords(quantity) & " " & Me.Plural
    End If
  End Sub

  ''' <summary>
  ''' Every field is a value type or a string, so the copy shares no mutable state with the
  ''' original.
  ''' </summary>
  Public Function Clone() As Object Implements System.ICloneable.Clone
    Return Me.MemberwiseClone()
  End Function

  ''' <summary>
  ''' Writes item values of instance to <paramref name="writer">xml writer</paramref>.
  ''' </summary>
  ''' <param name="writer">Xml writer stream.</param>
  Public Function WriteXml(ByVal writer As System.Xml.XmlWriter) As System.Xml.XmlWriter
    ' A Nothing writer is returned unchanged and nothing is written.
    If writer IsNot Nothing Then
      writer.WriteStartElement("shoppingItem")
      writer.WriteAttributeString("singular", Me.Singular)
      writer.WriteAttributeString("plural", Me.Plural)
      ' Invariant culture keeps the decimal separator the same on any locale, so ReadXml can parse
      ' it back. Quantity and ItemString are not written.
      writer.WriteAttributeString("lowRange", Me.LowPrice.ToString(System.Globalization.CultureInfo.InvariantCulture))
      writer.WriteAttributeString("highRange", Me.HighPrice.ToString(System.Globalization.CultureInfo.InvariantCulture))
      writer.WriteAttributeString("unitPrice", Me.UnitPrice.ToString(System.Globalization.CultureInfo.InvariantCulture))
      ' CStr gives "True" or "False", which CBool in ReadXml converts back.
      writer.WriteAttributeString("active", CStr(Me.Active))
      writer.WriteEndElement()
    End If
    Return writer
  End Function

  ''' <summary>
  ''' Reads object values from XpathNodeIterator.
  ''' </summary>
  ''' <param name="iterator">XpathNodeIterator used to parse xml.</param>
  Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
    ' Attributes are read by position, not by name, so their order must match the order WriteXml
    ' writes them in.
    If iterator IsNot Nothing Then
      ' singular
      iterator.Current.MoveToFirstAttribute()
      Me.Singular = iterator.Current.Value

      ' plural
      iterator.Current.MoveToNextAttribute()
      Me.Plural = iterator.Current.Value

      ' lowRange
      iterator.Current.MoveToNextAttribute()
      Try
        ' If parsing fails, the defaults are 1 for LowPrice and 5 for both HighPrice and
        ' UnitPrice.
        Me.LowPrice = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
      Catch ex As ArgumentNullException
        Me.LowPrice = 1
      Catch ex As OverflowException
        Me.LowPrice = 1
      Catch ex As FormatException
        Me.LowPrice = 1
      Catch ex As ArgumentException
        Me.LowPrice = 1
      End Try

      ' highRange
      iterator.Current.MoveToNextAttribute()
      Try
        Me.HighPrice = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
      Catch ex As ArgumentNullException
        Me.HighPrice = 5
      Catch ex As OverflowException
        Me.HighPrice = 5
      Catch ex As FormatException
        Me.HighPrice = 5
      Catch ex As ArgumentException
        Me.HighPrice = 5
      End Try

      ' unitPrice
      iterator.Current.MoveToNextAttribute()
      Try
        Me.UnitPrice = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
      Catch ex As ArgumentNullException
        Me.UnitPrice = 5
      Catch ex As OverflowException
        Me.UnitPrice = 5
      Catch ex As FormatException
        Me.UnitPrice = 5
      Catch ex As ArgumentException
        Me.UnitPrice = 5
      End Try

      ' active
      iterator.Current.MoveToNextAttribute()
      ' No fallback here: a value CBool cannot convert throws InvalidCastException to the caller.
      Me.Active = CBool(iterator.Current.Value)
    End If
  End Sub
End Class
End Namespace
