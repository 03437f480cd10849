' Holds a diamond math puzzle's two operands with the sum and product that CalculateSolutions
' derives, and stores all five values as attributes of one valueSet XML element, which ReadXml
' reads back by position.
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports AYTRichTextBoxPrintControl

Namespace Puzzles

  Public Class DiamondMathValueSet
    Implements ICloneable
    Public Sub New()
      MyBase.New()
      Task = DiamondMathTaskType.AddendsFactorsToSumProduct
    End Sub
    Public Property Task As DiamondMathTaskType
    Public Property FirstValue As Decimal
    Public Property SecondValue As Decimal

    Public Property Sum As Decimal
    Public Property Product As Decimal

    ''' <summary>
    ''' Sum and Product are not refreshed when the operands change, so call this after setting them;
    ''' for example, 3 and 4 give Sum 7 and Product 12.
    ''' </summary>
    Public Sub CalculateSolutions()
      Sum = FirstValue + SecondValue
      Product = FirstValue * SecondValue
    End Sub

    ''' <summary>
    ''' A Nothing writer is returned with nothing written; the invariant culture keeps 2.5 as "2.5"
    ''' in every locale.
    ''' </summary>
    Public Function WriteXml(writer As XmlWriter) As XmlWriter
      If writer IsNot Nothing Then
        writer.WriteStartElement("valueSet")
        writer.WriteAttributeString("task", CInt(Task))
        writer.WriteAttributeString("firstValue", FirstValue.ToString(CultureInfo.InvariantCulture))
        writer.WriteAttributeString("secondValue", SecondValue.ToString(CultureInfo.InvariantCulture))
        writer.WriteAttributeString("sum", Sum.ToString(CultureInfo.InvariantCulture))
        writer.WriteAttributeString("product", Product.ToString(CultureInfo.InvariantCulture))
        writer.WriteEndElement()
      End If

      Return writer
    End Function

    Public Sub ReadXml(iterator As XPathNodeIterator)
      If iterator IsNot Nothing Then

        ' Attributes are read by position, so this order must match WriteXml, and the iterator
        ' must already sit on the valueSet element.
        iterator.Current.MoveToFirstAttribute()
        Task = iterator.Current.Value
        iterator.Current.MoveToNextAttribute()
        FirstValue = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute()
        SecondValue = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute()
        Sum = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute()
        Product = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
      End If
    End Sub

    ''' <summary>
    ''' Every property is a value type, so the copy shares no state.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
      Return MemberwiseClone()
    End Function
  End Class

End Namespace
