Imports System.Globalization
Imports System.Xml
Imports ZallaLor.MathResourceStudio7.MyMath

''' <summary>
''' Holds the numbers for one item. Value1 to Value3 are the left side and Value4 to Value6 the
''' right; Answer1, Answer2, Operation and the two parenthesis settings are codes read by
''' AssociativePropertyExercise.
''' </summary>
Public Class AssociativePropertyValueSet
    Implements ICloneable
#Region "Fields"
    ''' <summary>
    ''' Parens1Visible and Parens2Visible draw parentheses only at 0 or 1; any other number shows
    ''' that side without them.
    ''' </summary>
    Private _value1, _value2, _value3, _value4, _value5, _value6, _answer1, _answer2, _operation, _parens1Visible, _parens2Visible As Integer
#End Region

#Region "Properties"
    ''' <summary>
    ''' The value to list first in the exercise.
    ''' </summary>
    Public Property Value1() As Integer
        Get
            Return _value1
        End Get
        Set(ByVal value As Integer)
            _value1 = value
        End Set
    End Property
    ''' <summary>
    ''' The value to list second in the exercise.
    ''' </summary>
    Public Property Value2() As Integer
        Get
            Return _value2
        End Get
        Set(ByVal value As Integer)
            _value2 = value
        End Set
    End Property
    ''' <summary>
    ''' The value to list third in the exercise.
    ''' </summary>
    Public Property Value3() As Integer
        Get
            Return _value3
        End Get
        Set(ByVal value As Integer)
            _value3 = value
        End Set
    End Property
    ''' <summary>
    ''' The value to list fourth in the exercise.
    ''' </summary>
    Public Property Value4() As Integer
        Get
            Return _value4
        End Get
        Set(ByVal value As Integer)
            _value4 = value
        End Set
    End Property
    ''' <summary>
    ''' The value to list fifth in the exercise.
    ''' </summary>
    Public Property Value5() As Integer
        Get
            Return _value5
        End Get
        Set(ByVal value As Integer)
            _value5 = value
        End Set
    End Property
    ''' <summary>
    ''' The value to list last in the exercise.
    ''' </summary>
    Public Property Value6() As Integer
        Get
            Return _value6
        End Get
        Set(ByVal value As Integer)
            _value6 = value
        End Set
    End Property
    ''' <summary>
    ''' The number of the first answer (0 to 2); denotes which of the first three values is the answer and, as a result, where the answer line will be
    ''' </summary>
    Public Property Answer1() As Integer
        Get
            Return _answer1
        End Get
        Set(ByVal value As Integer)
            _answer1 = value
        End Set
    End Property
    ''' <summary>
    ''' The number of the second answer (3 to 5); denotes which of the last three values is the answer and, as a result, where the answer line will be
    ''' </summary>
    Public Property Answer2() As Integer
        Get
            Return _answer2
        End Get
        Set(ByVal value As Integer)
            _answer2 = value
        End Set
    End Property
    ''' <summary>
    ''' The number of the operation; 0 is addition, any other value is multiplication
    ''' </summary>
    Public Property Operation() As Integer
        Get
            Return _operation
        End Get
        Set(ByVal value As Integer)
            _operation = value
        End Set
    End Property
    ''' <summary>
    ''' The position of the parentheses on the left side; 0 groups the first two values, 1 groups the last two
    ''' </summary>
    Public Property Parens1Visible() As Integer
        Get
            Return _parens1Visible
        End Get
        Set(ByVal value As Integer)
            _parens1Visible = value
        End Set
    End Property
    ''' <summary>
    ''' The position of the parentheses on the right side; 0 groups the first two values, 1 groups the last two
    ''' </summary>
    Public Property Parens2Visible() As Integer
        Get
            Return _parens2Visible
        End Get
        Set(ByVal value As Integer)
            _parens2Visible = value
        End Set
    End Property
#End Region

#Region "Proceedures"
    ''' <summary>
    ''' Creates an XML *text* representation of the object from its existing property values.
    ''' </summary>
    ''' <param name="writer">The Xml text writer to be used.</param>
    ''' <returns>The Xml writer following completion.</returns>
    Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
        ' A null writer is returned as is, with nothing written.
        If Not writer Is Nothing Then
            writer.WriteStartElement("valueSet") 'start valueSetting
            ' InvariantCulture keeps the saved digits the same on every locale. The attribute
            ' order here is the order ReadXml reads back, so both lists must change together.
            writer.WriteAttributeString("value1", Value1.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("value2", Value2.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("value3", Value3.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("value4", Value4.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("value5", Value5.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("value6", Value6.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("answer1", Answer1.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("answer2", Answer2.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("operation", Operation.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("parens1", Parens1Visible.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("parens2", Parens2Visible.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement() 'end valueSetting
        End If

        Return writer
    End Function
    ''' <summary>
    ''' Sets the values of the object's properties from an already existing Xml text reader.
    ''' </summary>
    ''' <param name="iterator">The Xml iterator used to assign values.</param>
    Public Sub ReadXml(ByVal iterator As XPath.XPathNodeIterator)
        ' A null iterator leaves every property unchanged.
        If Not iterator Is Nothing Then
            ' Attributes are read by position, not by name, so iterator.Current must sit on the
            ' valueSet element and its attributes must be in WriteXml order. If an attribute is
            ' missing, MoveToNextAttribute returns False without moving, and the next property
            ' gets the previous attribute's value again.
            iterator.Current.MoveToFirstAttribute()
            Value1 = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Value2 = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Value3 = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Value4 = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Value5 = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Value6 = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Answer1 = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Answer2 = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Operation = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Parens1Visible = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Parens2Visible = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        End If
    End Sub
#End Region

#Region "Interfaces"
    Public Function Clone() As Object Implements ICloneable.Clone
        ' All fields are Integer, so the memberwise copy is fully independent of the original.
        Dim newobj As AssociativePropertyValueSet = DirectCast(MyClass.MemberwiseClone(), AssociativePropertyValueSet)
        Return newobj
    End Function

#End Region

End Class
