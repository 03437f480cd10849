' Holds the numbers for one right-triangle problem: the drawn width and height, a scale factor
' that turns them into side lengths, a unit name, a shape-type index and the index of the side to
' hide. Update rerolls only the shape type and the hidden side. WriteXml writes everything except
' the unit as attributes of one valueSet element, and ReadXml reads those attributes back by their
' lower-cased names, so the two methods must keep the same attribute names. Every field is a value
' type or a string, so the memberwise Clone gives an independent copy.
Imports ZallaLor.MathResourceStudio7.MyMath.Utilities
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Namespace Geometry.Pythagorean

    ''' <summary>   Value set for Pythagorean Theorem problems.    </summary>
    Partial Public Class PythagoreanTheoremValueSet
        Implements ICloneable

        Private _shapeType As Integer
        Private _shapeWidth As Integer
        Private _shapeHeight As Integer
        ''' <summary>
        ''' The shapes' SetValues multiplies ShapeWidth and ShapeHeight by this to get the leg
        ''' lengths; for example, 60 times 0.05 gives 3.
        ''' </summary>
        Private _valuesAdjustment As Decimal
        ''' <summary>
        ''' Starts as an empty string, so the property returns Nothing only if it is set to Nothing;
        ''' WriteXml and ReadXml leave it out.
        ''' </summary>
        Private _measurementUnit As String = String.Empty
        ''' <summary>
        ''' The shape classes read 0 as the base, 1 as the vertical side and 2 as the hypotenuse;
        ''' any other value hides no side.
        ''' </summary>
        Private _missingSide As Integer

        ''' <summary>   type of shape.  </summary>
        Public Property ShapeType() As Integer
            Get
                Return _shapeType
            End Get
            Set(ByVal value As Integer)
                _shapeType = value
            End Set
        End Property

        ''' <summary>
        ''' value for side of shape (corresponds to width of shape).</summary>
        Public Property ShapeWidth() As Integer
            Get
                Return _shapeWidth
            End Get
            Set(ByVal value As Integer)
                _shapeWidth = value
            End Set
        End Property

        ''' <summary>
        ''' value for other side of shape (corresponds to height of shape).</summary>
        Public Property ShapeHeight() As Integer
            Get
                Return _shapeHeight
            End Get
            Set(ByVal value As Integer)
                _shapeHeight = value
            End Set
        End Property

        ''' <summary>   determines absolute length of sides.  </summary>
        Public Property ValuesAdjustment() As Decimal
            Get
                Return _valuesAdjustment
            End Get
            Set(ByVal value As Decimal)
                _valuesAdjustment = value
            End Set
        End Property

        ''' <summary>   Measurement Unit name.  </summary>
        Public Property MeasurementUnit() As String
            Get
                Return _measurementUnit
            End Get
            Set(ByVal value As String)
                _measurementUnit = value
            End Set
        End Property

        ''' <summary>   index of the side whose value is missing.  </summary>
        Public Property MissingSide() As Integer
            Get
                Return _missingSide
            End Get
            Set(ByVal value As Integer)
                _missingSide = value
            End Set
        End Property

        ''' <summary>   Choose missing side and shape type at random.  </summary>
        Public Sub Update()
            ' Width, height, adjustment and unit keep their values, so the same triangle can come
            ' back with a different side hidden or a different shape type.
            MissingSide = GetRandomInteger(0, 3)
            ShapeType = GetRandomInteger(0, 2)
        End Sub

        ''' <summary>
        ''' Serialize valueSet to xmlwriter.</summary>
        Public Function WriteXml(ByVal writer As XmlWriter) As XmlWriter
            ' When writer is Nothing, nothing is written and Nothing is returned; otherwise the
            ' same writer is returned, so calls can be chained.
            If writer IsNot Nothing Then
                writer.WriteStartElement("valueSet")
                ' These attribute names must stay in step with the lower-cased names that ReadXml
                ' matches.
                writer.WriteAttributeString("shapeWidth", Me.ShapeWidth.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("shapeHeight", Me.ShapeHeight.ToString(CultureInfo.InvariantCulture))
                ' With the invariant culture the decimal separator is the same on every machine,
                ' so ReadXml, which parses with the same culture, reads back exactly what was
                ' written whatever the locale.
                writer.WriteAttributeString("valuesAdjustment", Me.ValuesAdjustment.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("missingSide", Me.MissingSide.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("shapeType", Me.ShapeType.ToString(CultureInfo.InvariantCulture))
                writer.WriteEndElement()
            End If
            Return writer
        End Function

        ''' <summary>
        ''' Deserialize valueSet from xmliterator.</summary>
        Public Sub ReadXml(ByVal myIterator As Xml.XPath.XPathNodeIterator)
            ' The iterator must be positioned on a valueSet element; unknown attributes are
            ' ignored, and any property with no attribute keeps its current value.
            If myIterator IsNot Nothing Then
                ' The first attribute is handled before the loop because MoveToNextAttribute only
                ' moves on from an attribute. If the element has no attributes, the navigator
                ' stays on the element, whose name matches no case, and the loop ends at once.
                myIterator.Current.MoveToFirstAttribute()
                ' Lower-casing makes the match case-insensitive, so shapeWidth and SHAPEWIDTH both
                ' land in the same case.
                Select Case myIterator.Current.Name.ToLowerInvariant
                    Case Is = "shapewidth"
                        ' The string is assigned to an Integer through Visual Basic's implicit
                        ' conversion, which throws InvalidCastException for text that is not
                        ' numeric.
                        Me.ShapeWidth = myIterator.Current.Value
                    Case Is = "shapeheight"
                        Me.ShapeHeight = myIterator.Current.Value
                    Case Is = "valuesadjustment"
                        Try
                            Me.ValuesAdjustment = Decimal.Parse(myIterator.Current.Value, CultureInfo.InvariantCulture)
                        Catch ex As InvalidCastException

                        End Try
                    Case Is = "missingside"
                        Me.MissingSide = myIterator.Current.Value
                    Case Is = "shapetype"
                        Me.ShapeType = myIterator.Current.Value
                End Select
                ' Walks the remaining attributes; the body repeats the first Select, so every
                ' attribute, first or later, is applied the same way.
                While myIterator.Current.MoveToNextAttribute
                    Select Case myIterator.Current.Name.ToLowerInvariant
                        Case Is = "shapewidth"
                            Me.ShapeWidth = myIterator.Current.Value
                        Case Is = "shapeheight"
                            Me.ShapeHeight = myIterator.Current.Value
                        Case Is = "valuesadjustment"
                            Try
                                Me.ValuesAdjustment = Decimal.Parse(myIterator.Current.Value, CultureInfo.InvariantCulture)
                            Catch ex As InvalidCastException

                            End Try
                        Case Is = "missingside"
                            Me.MissingSide = myIterator.Current.Value
                        Case Is = "shapetype"
                            Me.ShapeType = myIterator.Current.Value
                    End Select
                End While

            End If
        End Sub

        ''' <summary>   Creates a new object that is a copy of the current instance.</summary>
        ''' <returns>   A new object that is a copy of this instance.</returns>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return MyBase.MemberwiseClone()
        End Function

    End Class

End Namespace
