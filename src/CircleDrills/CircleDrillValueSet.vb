' Holds one circle drill's target and its input values, and turns them into ring values and
' solutions for the chosen operation. Values enter through AddValues or ReadXml. CalculateSolution
' derives MyRingValues and MySolutions from them, and the Acquire functions format single entries
' for display. Only the target and MyValues are written to XML, so after ReadXml the derived lists
' keep their old contents until CalculateSolution runs again.
Namespace CircleDrills
    Partial Public Class CircleDrillValueSet
        Implements ICloneable

        ''' <summary>
        ''' Input values: the source that CalculateSolution copies from and that WriteXml stores.
        ''' </summary>
        Public MyValues As New List(Of Decimal)
        ''' <summary>
        ''' Numbers shown on the ring. Each CalculateSolution call rebuilds them, and they match
        ''' MySolutions by index.
        ''' </summary>
        Public MyRingValues As New List(Of Decimal)
        Public MySolutions As New List(Of Decimal)

        Private _target As Decimal
        Public Property Target() As Decimal
            Get
                Return _target
            End Get
            Set(ByVal value As Decimal)
                _target = value
            End Set
        End Property

        Private _subtractionDirection As Integer
        Public Property SubtractionDirection() As Integer
            Get
                Return _subtractionDirection
            End Get
            Set(ByVal value As Integer)
                _subtractionDirection = value
            End Set
        End Property

        Private _operation As Integer
        Public Property Operation() As Integer
            Get
                Return _operation
            End Get
            Set(ByVal value As Integer)
                _operation = value
            End Set
        End Property

        Public Sub AddValues(values As List(Of Decimal))
            ' Copies the list, so later changes the caller makes to its own list do not reach this
            ' value set.
            MyValues = New List(Of Decimal)(values)
        End Sub

        ''' <summary>
        ''' Each call first resets MyRingValues to a copy of MyValues and empties MySolutions, so
        ''' repeated calls do not pile up results. An Operation value that matches no case leaves
        ''' MySolutions empty. With Target 7 and values 3 and 5, addition gives 10 and 12, and
        ''' multiplication gives 21 and 35.
        ''' </summary>
        Public Sub CalculateSolution()
            'copy MyValues
            MyRingValues = New List(Of Decimal)(MyValues)
            'clear MySolutions
            MySolutions.Clear()
            Select Case Operation
                Case CircleDrillNumOperation.Addition 'addition version
                    'loop through myValues, performing math operation
                    'and storing result in mySolution
                    Dim i As Integer
                    For i = 0 To MyRingValues.Count - 1
                        MySolutions.Add(Target + MyRingValues(i))
                    Next
                Case CircleDrillNumOperation.Subtraction 'subtraction version
                    Dim i As Integer
                    ' SubtractFromTarget gives Target minus each value (7 - 3 = 4, 7 - 5 = 2). Any
                    ' other direction gives each value minus Target (-4, -2).
                    If SubtractionDirection = CircleDrillSubtraction.SubtractionDirectionEnumeration.SubtractFromTarget Then
                        For i = 0 To MyRingValues.Count - 1
                            MySolutions.Add(Target - MyRingValues(i))
                        Next
                    Else
                        For i = 0 To MyRingValues.Count - 1
                            MySolutions.Add(MyRingValues(i) - Target)
                        Next
                    End If
                Case CircleDrillNumOperation.Multiplication 'multiplication version
                    'loop through myValues, performing math operation
                    'and storing result in mySolution
                    Dim i As Integer
                    For i = 0 To MyRingValues.Count - 1
                        MySolutions.Add(Target * MyRingValues(i))
                    Next
                Case CircleDrillNumOperation.Division 'division version
                    'values become the solutions; ring values are the products with the target
                    Dim i As Integer
                    ' Division is built backwards: the values become the answers and the ring
                    ' shows their products with the target. With Target 7 and values 3 and 5,
                    ' solutions are 3 and 5 and the ring shows 21 and 35, read as 21 / 7 = 3.
                    For i = 0 To MyRingValues.Count - 1
                        MySolutions.Add(MyRingValues(i))
                    Next
                    ' Cleared only after the loop above has copied the values out of MyRingValues
                    ' into MySolutions.
                    MyRingValues.Clear()
                    For i = 0 To MySolutions.Count - 1
                        MyRingValues.Add(MySolutions(i) * Target)
                    Next
            End Select
        End Sub

        Public Function AcquireTarget() As String
            AcquireTarget = MyMath.Utilities.NumberToCurrentCultureFormat(Target)
        End Function

        ''' <summary>
        ''' index must lie within MySolutions, which only CalculateSolution fills; AcquireValue has
        ''' the same rule for MyRingValues.
        ''' </summary>
        Public Function AcquireSolution(ByVal index As Integer) As String
            AcquireSolution = MyMath.Utilities.NumberToCurrentCultureFormat(MySolutions(index))
        End Function

        Public Function AcquireValue(ByVal index As Integer) As String
            AcquireValue = MyMath.Utilities.NumberToCurrentCultureFormat(MyRingValues(index))
        End Function

        ''' <summary>
        ''' Uses invariant culture, so the saved numbers read back the same under any locale. Ring
        ''' values and solutions are not written. A null writer is returned unchanged with nothing
        ''' written.
        ''' </summary>
        Public Function WriteXml(ByVal writer As Xml.XmlWriter) As Xml.XmlWriter
            If writer IsNot Nothing Then
                writer.WriteStartElement("valueSet")
                writer.WriteAttributeString("target", Target.ToString(System.Globalization.CultureInfo.InvariantCulture))
                For i As Integer = 0 To MyValues.Count - 1
                    writer.WriteElementString("value", MyValues(i).ToString(System.Globalization.CultureInfo.InvariantCulture))
                Next
                writer.WriteEndElement()
            End If
            Return writer
        End Function

        ''' <summary>
        ''' Expects the iterator on the valueSet element, with the target as its first attribute.
        ''' Moving back to the parent returns to the element before its child value elements are
        ''' read. Values are appended to MyValues, not swapped in.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As Xml.XPath.XPathNodeIterator)
            If iterator IsNot Nothing Then
                iterator.Current.MoveToFirstAttribute()
                Target = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
                iterator.Current.MoveToParent()
                Dim MyValue As Decimal
                Dim iterChild As Xml.XPath.XPathNodeIterator
                iterChild = iterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                Do While iterChild.MoveNext()
                    MyValue = MyMath.Utilities.DecimalStringToInvariantDecimal(iterChild.Current.Value)
                    MyValues.Add(MyValue)
                Loop
            End If
        End Sub

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim myClone As CircleDrillValueSet
            myClone = DirectCast(MemberwiseClone(), CircleDrillValueSet)
            ' MemberwiseClone copies only the list references, so each list is replaced with a
            ' copy to keep the clone's changes away from this instance.
            myClone.MyValues = New List(Of Decimal)(MyValues)
            myClone.MyRingValues = New List(Of Decimal)(MyRingValues)
            myClone.MySolutions = New List(Of Decimal)(MySolutions)
            Return myClone
        End Function

    End Class
End Namespace
