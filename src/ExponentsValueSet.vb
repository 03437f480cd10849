''' <summary>
''' Holds one base-and-exponent pair, computes its power as display strings, and reads or writes the
''' pair as a valueSet XML element. Callers set Base, Exponent and EncloseNegativeValues, then call
''' CalculateSolution, which fills WholeNumber, Numerator and Denominator. Only Base and Exponent
''' pass through WriteXml and ReadXml, so the result strings stay as they were until
''' CalculateSolution runs again after a read.
''' </summary>
Public Class ExponentsValueSet
    Implements ICloneable

    ''' <summary>
    ''' Base and Exponent start at 0 and EncloseNegativeValues at False; the result strings start
    ''' empty rather than Nothing.
    ''' </summary>
    Public Sub New()
        'set defaults
        Me._numerator = String.Empty
        Me._denominator = String.Empty
        Me._wholeNumber = String.Empty
    End Sub

    Private _base As Integer
    Public Property [Base]() As Integer
        Get
            Return Me._base
        End Get
        Set(ByVal value As Integer)
            Me._base = value
        End Set
    End Property

    Private _exponent As Integer
    Public Property Exponent() As Integer
        Get
            Return Me._exponent
        End Get
        Set(ByVal value As Integer)
            Me._exponent = value
        End Set
    End Property

    Private _numerator As String
    Public Property Numerator() As String
        Get
            Return Me._numerator
        End Get
        Set(ByVal value As String)
            Me._numerator = value
        End Set
    End Property

    Private _denominator As String
    Public Property Denominator() As String
        Get
            Return Me._denominator
        End Get
        Set(ByVal value As String)
            Me._denominator = value
        End Set
    End Property

    Private _wholeNumber As String
    Public Property WholeNumber() As String
        Get
            Return Me._wholeNumber
        End Get
        Set(ByVal value As String)
            Me._wholeNumber = value
        End Set
    End Property

    ''' <summary>
    ''' When True, a negative base is treated as parenthesised, so the sign follows the exponent;
    ''' when False the minus is applied after the power, so -2^2 gives -4.
    ''' </summary>
    Private _encloseNegativeValues As Boolean
    Public Property EncloseNegativeValues() As Boolean
        Get
            Return Me._encloseNegativeValues
        End Get
        Set(ByVal value As Boolean)
            Me._encloseNegativeValues = value
        End Set
    End Property

    Public Sub CalculateSolution()
        Dim w As Double
        ' Any base to the power 0 gives 1, including 0. A negative base without parentheses
        ' gives -1, since the minus is applied after the power: -2^0 gives -1.
        If Me.Exponent = 0 Then
            Me.WholeNumber = If(Me.Base < 0 AndAlso Not Me.EncloseNegativeValues, CStr(-1), CStr(1))
            Me.Numerator = CStr(0)
            Me.Denominator = CStr(0)
        Else
            If Me.Exponent < 0 Then
                'negative exponents result in very small decimal numbers
                If Me.Base < 0 Then
                    If Me.EncloseNegativeValues Then
                        ' For an enclosed negative base, an even exponent drops the sign, (-2)^-2
                        ' giving 4, and an odd one keeps it, (-2)^-3 giving -8.
                        If MyMath.Utilities.IsEven(Me.Exponent) Then
                            w = Math.Pow(Math.Abs(Me.Base), Math.Abs(Me.Exponent))
                        Else
                            w = -1 * Math.Pow(Math.Abs(Me.Base), Math.Abs(Me.Exponent))
                        End If
                    Else
                        w = -1 * Math.Pow(Math.Abs(Me.Base), Math.Abs(Me.Exponent))
                    End If

                Else
                    w = Math.Pow(Me.Base, Math.Abs(Me.Exponent))
                End If
                ' The result is stored as 1/w, with F0 writing w without group separators: 2^-3
                ' gives WholeNumber 0, Numerator 1, Denominator 8.
                Me.Denominator = w.ToString("F0", System.Globalization.CultureInfo.InvariantCulture)
                ' A value of 1, as 1^-4 or (-1)^-2, becomes the whole number 1 with zeroed
                ' fraction parts; a Denominator of "-1" does not match and stays a fraction.
                If Me.Denominator = CStr(1) Then
                    Me.WholeNumber = CStr(1)
                    Me.Denominator = CStr(0)
                    Me.Numerator = CStr(0)
                Else
                    Me.WholeNumber = CStr(0)
                    Me.Numerator = CStr(1)
                End If
            Else
                'positive exponent
                '0^0 = 1 is handled above
                If Me.Base < 0 Then
                    If Me.EncloseNegativeValues Then
                        If MyMath.Utilities.IsEven(Me.Exponent) Then
                            w = Math.Pow(Math.Abs(Me.Base), Math.Abs(Me.Exponent))
                        Else
                            w = -1 * Math.Pow(Math.Abs(Me.Base), Math.Abs(Me.Exponent))
                        End If
                    Else
                        w = -1 * Math.Pow(Math.Abs(Me.Base), Math.Abs(Me.Exponent))
                    End If

                Else
                    w = Math.Pow(Me.Base, Me.Exponent)
                End If
                ' The n0 format adds invariant group separators, so 10^6 gives 1,000,000; zero
                ' Numerator and Denominator mark that there is no fraction part.
                Me.WholeNumber = w.ToString("n0", System.Globalization.CultureInfo.InvariantCulture)
                Me.Denominator = CStr(0)
                Me.Numerator = CStr(0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes nothing when writer is Nothing and returns the same writer so calls can be chained;
    ''' the base attribute is written before the exponent.
    ''' </summary>
    Public Function WriteXml(ByVal writer As Xml.XmlWriter) As Xml.XmlWriter
        If writer Is Nothing = False Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("base", Me.Base.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("exponent", Me.Exponent.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing = False Then

            ' Attributes are read by position, not by name: the first is taken as the base and the
            ' next as the exponent, matching the order WriteXml writes them.
            iterator.Current.MoveToFirstAttribute()
            Me.Base = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Me.Exponent = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        End If
    End Sub

#Region "ICloneable Members"

    ''' <summary>
    ''' Every field is an Integer, Boolean or immutable String, so the shallow copy shares no
    ''' changeable state with the original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone
    End Function

#End Region

End Class
