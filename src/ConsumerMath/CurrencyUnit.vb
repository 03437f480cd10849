' Represents a currency piece with a value and two pictures, obverse and reverse. DisplaySide
' chooses which picture Draw renders. The unit's Left/Top are pushed onto both pictures, and its
' Width/Height cover the larger of the two scaled pictures, so switching sides keeps the same box.
' WriteXml and ReadXml persist the value, active flag, side and both images as base64.
' CompareUnitByValue orders units by Value for sorting.
Imports System.Xml
Imports System.Xml.XPath

Namespace ConsumerMath
Public Class CurrencyUnit
    Implements ICloneable
    Implements IWriteRead

    Private _name As String
    ''' <summary>
    ''' DisplaySide 0 makes Draw render the obverse picture; any other value renders the reverse.
    ''' </summary>
    Private _displaySide As Integer
    Private _isActive As Boolean = True
    Private _value As Decimal

    ''' <summary>
    ''' Both pictures are created with the unit, so the methods below can use them without a Nothing
    ''' check unless a caller sets the property to Nothing.
    ''' </summary>
    Private _obverseImage As New Components.HqPicture
    Private _reverseImage As New Components.HqPicture

    Private _width As Integer
    Private _height As Integer
    Private _left As Integer
    Private _top As Integer

#Region " Properties "

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    Public Property DisplaySide() As Integer
        Get
            Return _displaySide
        End Get
        Set(ByVal value As Integer)
            _displaySide = value
        End Set
    End Property

    Public Property IsActive() As Boolean
        Get
            Return _isActive
        End Get
        Set(ByVal value As Boolean)
            _isActive = value
        End Set
    End Property

    Public Property Value() As Decimal
        Get
            Return _value
        End Get
        Set(ByVal value As Decimal)
            _value = value
        End Set
    End Property

    Friend Property ObverseImage() As Components.HqPicture
        Get
            Return _obverseImage
        End Get
        Set(ByVal value As Components.HqPicture)
            _obverseImage = value
        End Set
    End Property

    Friend Property ReverseImage() As Components.HqPicture
        Get
            Return _reverseImage
        End Get
        Set(ByVal value As Components.HqPicture)
            _reverseImage = value
        End Set
    End Property

    Public Property Width() As Integer
        Get
            Return _width
        End Get
        Set(ByVal value As Integer)
            _width = value
        End Set
    End Property

    Public Property Height() As Integer
        Get
            Return _height
        End Get
        Set(ByVal value As Integer)
            _height = value
        End Set
    End Property

    Public Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal value As Integer)
            _left = value
        End Set
    End Property

    Public Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal value As Integer)
            _top = value
        End Set
    End Property
#End Region

#Region " Methods "

    ''' <summary>
    ''' factor is a percentage: ratio = factor × 0.01. For example, factor 50 on a display width of
    ''' 200 gives 100. CInt rounds half to even, so 101 at 50% gives 50.5, which becomes 50. Display
    ''' dimensions are refreshed first and the percentage is applied to the values that leaves. A
    ''' picture with no Image is not scaled.
    ''' </summary>
    Public Sub SetDimensions(factor As Integer)
        ObverseImage.SetImageDisplayDimensions()
        ReverseImage.SetImageDisplayDimensions()

        Dim ratio As Double = factor * 0.01

        If Not ObverseImage.Image Is Nothing Then
            ObverseImage.DisplayWidth = CInt(ObverseImage.DisplayWidth * ratio)
            ObverseImage.DisplayHeight = CInt(ObverseImage.DisplayHeight * ratio)
        End If

        If Not ReverseImage.Image Is Nothing Then
            ReverseImage.DisplayWidth = CInt(ReverseImage.DisplayWidth * ratio)
            ReverseImage.DisplayHeight = CInt(ReverseImage.DisplayHeight * ratio)
        End If

        ' Width and Height take the larger value from each side, so the unit's box fits whichever
        ' side is displayed.
        If ObverseImage.DisplayWidth > ReverseImage.DisplayWidth Then
            Me.Width = ObverseImage.DisplayWidth
        Else
            Me.Width = ReverseImage.DisplayWidth
        End If

        If ObverseImage.DisplayHeight > ReverseImage.DisplayHeight Then
            Me.Height = ObverseImage.DisplayHeight
        Else
            Me.Height = ReverseImage.DisplayHeight
        End If
    End Sub

    ''' <summary>
    ''' The unit and both pictures get the same position, so Draw places either side in the same
    ''' spot.
    ''' </summary>
    Public Sub SetLocationLeft(left As Integer)
        Me.Left = left
        Me.ObverseImage.Left = left
        Me.ReverseImage.Left = left
    End Sub

    Public Sub SetLocationTop(top As Integer)
        Me.Top = top
        Me.ObverseImage.Top = top
        Me.ReverseImage.Top = top
    End Sub

    ''' <summary>
    ''' Shifts by a delta and keeps the unit and both pictures aligned.
    ''' </summary>
    Public Sub AdjustLocationLeft(leftAdjustment As Integer)
        Me.Left += leftAdjustment
        Me.ObverseImage.Left += leftAdjustment
        Me.ReverseImage.Left += leftAdjustment
    End Sub

    Public Sub AdjustLocationTop(topAdjustment As Integer)
        Me.Top += topAdjustment
        Me.ObverseImage.Top += topAdjustment
        Me.ReverseImage.Top += topAdjustment
    End Sub

    Public Sub Draw(graphics As Graphics, zoom As Single, offsetLeft As Integer, offsetTop As Integer)
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

        If Me.DisplaySide = 0 Then
            Me.ObverseImage.Draw(graphics, zoom, offsetLeft, offsetTop)
        Else
            Me.ReverseImage.Draw(graphics, zoom, offsetLeft, offsetTop)
        End If
    End Sub

#End Region

#Region " IWriteRead Implementations "

    ''' <summary>
    ''' Writes Value, IsActive, DisplaySide and both images. Name and the size and position fields
    ''' are not part of the element. If the writer is Nothing, nothing is written and Nothing is
    ''' returned; otherwise the same writer is returned.
    ''' </summary>
    Public Function WriteXml(myWriter As XmlWriter) As XmlWriter Implements IWriteRead.WriteXml
        If Not myWriter Is Nothing Then
            myWriter.WriteStartElement("CurrencyUnit")
            myWriter.WriteElementString("Value", Me.Value)
            myWriter.WriteElementString("IsActive", Me.IsActive)
            myWriter.WriteElementString("DisplaySide", Me.DisplaySide)
            If Not Me.ObverseImage Is Nothing Then
                myWriter.WriteElementString("ObverseImage", ImageUtilities.ImageToBase64String(Me.ObverseImage.Image))
            End If
            If Not Me.ReverseImage Is Nothing Then
                myWriter.WriteElementString("ReverseImage", ImageUtilities.ImageToBase64String(Me.ReverseImage.Image))
            End If
            myWriter.WriteEndElement()
        End If
        Return myWriter
    End Function

    Public Sub ReadXml(myIterator As XPathNodeIterator) Implements IWriteRead.ReadXml
        If Not myIterator Is Nothing Then
            ' Reads the child elements of the iterator's current node. Names are compared by
            ' lowercasing both sides, unknown elements are ignored, and a missing element leaves
            ' its property unchanged.
            Dim myIteratorChildren As XPathNodeIterator = myIterator.Current.SelectChildren(XPathNodeType.Element)

            If myIteratorChildren.Count > 0 Then
                Do While myIteratorChildren.MoveNext
                    Select Case myIteratorChildren.Current.Name.ToLowerInvariant
                        Case "Value".ToLowerInvariant
                            Me.Value = Utilities.DecimalStringToInvariantDecimal(myIteratorChildren.Current.Value)
                        Case "IsActive".ToLowerInvariant
                            ' The element text goes through VB's implicit conversion, so "True"
                            ' gives True and "1" gives 1 for DisplaySide. Text that cannot convert
                            ' throws InvalidCastException.
                            Me.IsActive = myIteratorChildren.Current.Value
                        Case "DisplaySide".ToLowerInvariant
                            Me.DisplaySide = myIteratorChildren.Current.Value
                        Case "ObverseImage".ToLowerInvariant
                            Me.ObverseImage.Image = ImageUtilities.ImageFromBase64String(myIteratorChildren.Current.Value)
                            Me.ObverseImage.SetImageDisplayDimensions()
                        Case "ReverseImage".ToLowerInvariant
                            Me.ReverseImage.Image = ImageUtilities.ImageFromBase64String(myIteratorChildren.Current.Value)
                            Me.ReverseImage.SetImageDisplayDimensions()
                    End Select
                Loop
            End If
        End If
    End Sub

#End Region

#Region " ICloneable Implementations "

    Public Function Clone() As Object Implements ICloneable.Clone
        ' MemberwiseClone copies the scalar fields. Each picture is then replaced with the result
        ' of its own Clone, so the copy does not hold the picture references that MemberwiseClone
        ' shared.
        Dim unit As CurrencyUnit = DirectCast(Me.MemberwiseClone(), CurrencyUnit)
        unit.ObverseImage = DirectCast(Me.ObverseImage.Clone(), Components.HqPicture)
        unit.ReverseImage = DirectCast(Me.ReverseImage.Clone(), Components.HqPicture)
        Return unit
    End Function

#End Region

End Class

#Region " Comparer Classes "

''' <summary>
''' Sorts currency units by Value. The constructor flag chooses ascending or descending order.
''' </summary>
Public Class CompareUnitByValue
    Implements IComparer(Of ConsumerMath.CurrencyUnit)

    Private _ascending As Boolean

    Public Sub New(ascending As Boolean)
        _ascending = ascending
    End Sub

    Public Function Compare(x As ConsumerMath.CurrencyUnit, y As ConsumerMath.CurrencyUnit) As Integer Implements IComparer(Of ConsumerMath.CurrencyUnit).Compare
        If x Is Nothing AndAlso y Is Nothing Then
            Return 0
        ElseIf x Is Nothing And Not y Is Nothing Then
            Return 1
        ElseIf Not x Is Nothing And y Is Nothing Then
            Return -1
        Else
            Dim one, two As ConsumerMath.CurrencyUnit
            ' Descending order swaps the operands instead of negating the result. For example,
            ' with 0.25 and 1.00, ascending puts 0.25 first and descending puts 1.00 first.
            If _ascending Then
                one = x
                two = y
            Else
                one = y
                two = x
            End If

            Return one.Value.CompareTo(two.Value)
        End If
    End Function
End Class

#End Region
End Namespace
