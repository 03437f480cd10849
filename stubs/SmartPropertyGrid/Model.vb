' Stands in for VisualHint.SmartPropertyGrid (the property grid library): rows, their values, enumerators, feels, looks and event data.
Imports System.ComponentModel
Imports System.Reflection

Namespace Global.VisualHint.SmartPropertyGrid

    ''' <summary>One row of the grid: a root category, a sub-category or a property bound to target.propertyName.</summary>
    Public Class [Property]

        Friend Kind As RowKind
        Friend ReadOnly Children As New List(Of [Property])
        Friend Siblings As List(Of [Property])
        Friend ParentProperty As [Property]
        Friend Enabled As Boolean = True
        Friend Target As Object
        Friend Descriptor As PropertyDescriptor
        Friend Info As PropertyInfo
        Private ReadOnly _grid As PropertyGrid

        Friend Sub New(grid As PropertyGrid, kind As RowKind, id As Integer, label As String)
            _grid = grid
            Me.Kind = kind
            Me.Id = id
            DisplayName = label
        End Sub

        Public ReadOnly Property Id As Integer
        Public ReadOnly Property DisplayName As String
        Public Property Name As String
        Public Property Expanded As Boolean = True
        Public Property Feel As PropertyFeel
        Public Property Look As PropertyLook
        Public Property HeightMultiplier As Integer = 1
        Public Property Tag As Object
        Public Property Comment As String = String.Empty
        Public Property ImageIndex As Integer = -1
        Public Property Value As PropertyValue

        Public ReadOnly Property BackColor As Color
            Get
                Return _grid.PropertyLabelBackColor
            End Get
        End Property

        Public ReadOnly Property ForeColor As Color
            Get
                Return If(IsEnabled, _grid.GridForeColor, SystemColors.GrayText)
            End Get
        End Property

        Public ReadOnly Property ParentGrid As PropertyGrid
            Get
                Return _grid
            End Get
        End Property

        Public ReadOnly Property Selected As Boolean
            Get
                Return _grid.SelectedRow Is Me
            End Get
        End Property

        Public ReadOnly Property InPlaceCtrlInAction As Control
            Get
                Return If(Selected, _grid.InPlaceCtrl, Nothing)
            End Get
        End Property

        Public Function GetLabelColumnRect(itemRect As Rectangle, enumSelf As PropertyEnumerator) As Rectangle
            Return New Rectangle(itemRect.X, itemRect.Y, _grid.LabelColumnWidth, itemRect.Height)
        End Function

        Public Function GetLabelTextRect(labelRect As Rectangle, enumSelf As PropertyEnumerator) As Rectangle
            Dim x As Integer = _grid.TextLeft(Me)
            Return New Rectangle(x, labelRect.Y, Math.Max(0, labelRect.Right - x), labelRect.Height)
        End Function

        Public Function GetSignRect(itemRect As Rectangle, enumSelf As PropertyEnumerator) As Rectangle
            If Children.Count = 0 Then Return Rectangle.Empty
            Dim x As Integer = _grid.Indent(Me)
            Return New Rectangle(x + 2, itemRect.Y + (_grid.RowHeight - 9) \ 2, 9, 9)
        End Function

        Friend ReadOnly Property Depth As Integer
            Get
                Return If(ParentProperty Is Nothing, 0, ParentProperty.Depth + 1)
            End Get
        End Property

        Friend ReadOnly Property IsEnabled As Boolean
            Get
                Return Enabled AndAlso (ParentProperty Is Nothing OrElse ParentProperty.IsEnabled)
            End Get
        End Property

        Friend ReadOnly Property FeelName As String
            Get
                Return If(Feel Is Nothing, String.Empty, Feel.Name)
            End Get
        End Property

        Friend Function GetEnumerator() As PropertyEnumerator
            Return New PropertyEnumerator(Siblings, Siblings.IndexOf(Me))
        End Function

        Friend Function GetAttribute(Of T As Attribute)() As T
            If Descriptor IsNot Nothing Then Return TryCast(Descriptor.Attributes(GetType(T)), T)
            If Info IsNot Nothing Then Return DirectCast(Attribute.GetCustomAttribute(Info, GetType(T)), T)
            Return Nothing
        End Function

        Friend Function GetValidators() As IEnumerable(Of PropertyValidatorAttribute)
            If Descriptor IsNot Nothing Then Return Descriptor.Attributes.OfType(Of PropertyValidatorAttribute)()
            If Info IsNot Nothing Then Return Info.GetCustomAttributes(GetType(PropertyValidatorAttribute), True).Cast(Of PropertyValidatorAttribute)()
            Return Enumerable.Empty(Of PropertyValidatorAttribute)()
        End Function

    End Class

    Friend Enum RowKind
        RootCategory
        SubCategory
        Item
    End Enum

    ''' <summary>The value of a property row, read from and written to its target object.</summary>
    Public Class PropertyValue

        Public Enum DrawValueIn
            Grid
            InPlaceCtrl
        End Enum

        Private ReadOnly _owner As [Property]

        Friend Sub New(owner As [Property])
            _owner = owner
        End Sub

        Public Property Look As PropertyLook
        Public Property ForeColor As Color = Color.Empty

        Friend ReadOnly Property ValueType As Type
            Get
                If _owner.Descriptor IsNot Nothing Then Return _owner.Descriptor.PropertyType
                If _owner.Info IsNot Nothing Then Return _owner.Info.PropertyType
                Return GetType(Object)
            End Get
        End Property

        ''' <summary>A Flags enum: its check box row shows one box a flag.</summary>
        Friend ReadOnly Property IsFlags As Boolean
            Get
                Return ValueType.IsEnum AndAlso ValueType.IsDefined(GetType(FlagsAttribute), False)
            End Get
        End Property

        Friend ReadOnly Property IsReadOnly As Boolean
            Get
                If _owner.Descriptor IsNot Nothing Then Return _owner.Descriptor.IsReadOnly
                Return _owner.Info Is Nothing OrElse Not _owner.Info.CanWrite
            End Get
        End Property

        Friend ReadOnly Property Converter As TypeConverter
            Get
                If _owner.Descriptor IsNot Nothing Then Return _owner.Descriptor.Converter
                Return TypeDescriptor.GetConverter(ValueType)
            End Get
        End Property

        Friend ReadOnly Property Context As EditContext
            Get
                Return New EditContext(_owner)
            End Get
        End Property

        Public Function GetValue() As Object
            If _owner.Descriptor IsNot Nothing Then Return _owner.Descriptor.GetValue(_owner.Target)
            If _owner.Info IsNot Nothing Then Return _owner.Info.GetValue(_owner.Target, Nothing)
            Return Nothing
        End Function

        Friend Sub SetValue(value As Object)
            If _owner.Descriptor IsNot Nothing Then
                _owner.Descriptor.SetValue(_owner.Target, value)
            Else
                _owner.Info.SetValue(_owner.Target, value, Nothing)
            End If
        End Sub

        ''' <summary>The texts of the possible values: the displayed-as strings, else enum names, True/False or the converter's standard values.</summary>
        Public Function GetDisplayedValues() As String()
            Dim shown = _owner.GetAttribute(Of PropertyValueDisplayedAsAttribute)()
            If shown IsNot Nothing AndAlso shown.Strings.Length > 0 Then Return shown.Strings
            Dim values = GetPossibleValues()
            If values Is Nothing Then Return New String() {}
            Return values.Select(Function(v) Converter.ConvertToString(Context, Globalization.CultureInfo.CurrentCulture, v)).ToArray()
        End Function

        ''' <summary>The values that GetDisplayedValues names, in the same order; Nothing when the value is free.</summary>
        Friend Function GetPossibleValues() As Object()
            Dim t As Type = ValueType
            Dim shown = _owner.GetAttribute(Of PropertyValueDisplayedAsAttribute)()
            Dim texts As String() = If(shown Is Nothing, Nothing, shown.Strings)
            If t.IsEnum Then
                Return t.GetFields(BindingFlags.Public Or BindingFlags.Static).Select(Function(f) f.GetValue(Nothing)).ToArray()
            ElseIf t Is GetType(Boolean) Then
                If texts IsNot Nothing AndAlso texts.Length = 2 Then Return New Object() {BooleanOf(texts(0), False), BooleanOf(texts(1), True)}
                Return New Object() {True, False}
            ElseIf texts IsNot Nothing AndAlso texts.Length > 0 Then
                Return texts.Select(Function(s) FromText(s)).ToArray()
            End If
            Dim conv = Converter
            Dim ctx = Context
            If conv IsNot Nothing AndAlso conv.GetStandardValuesSupported(ctx) AndAlso conv.GetStandardValuesExclusive(ctx) Then
                Dim std = conv.GetStandardValues(ctx)
                If std IsNot Nothing Then Return std.Cast(Of Object)().ToArray()
            End If
            Return Nothing
        End Function

        ' A caption that names a truth value maps to it; otherwise the first caption is False and the second True.
        Private Shared Function BooleanOf(text As String, position As Boolean) As Boolean
            Select Case text.Trim().ToLowerInvariant()
                Case "true", "yes", "show", "on" : Return True
                Case "false", "no", "hide", "off" : Return False
            End Select
            Return position
        End Function

        Private Function FromText(s As String) As Object
            If ValueType Is GetType(String) OrElse ValueType Is GetType(Object) Then Return s
            Try
                Return Converter.ConvertFromString(Context, Globalization.CultureInfo.CurrentCulture, s)
            Catch ex As Exception
                Return s
            End Try
        End Function

        ''' <summary>The text the grid shows for the current value.</summary>
        Friend Function GetDisplayedText() As String
            Dim v As Object
            Try
                v = GetValue()
            Catch ex As Exception
                Return String.Empty
            End Try
            Dim index = IndexOfValue(v)
            If index >= 0 Then
                Dim texts = GetDisplayedValues()
                If index < texts.Length Then Return texts(index)
            End If
            If v Is Nothing Then Return String.Empty
            Try
                Return Converter.ConvertToString(Context, Globalization.CultureInfo.CurrentCulture, v)
            Catch ex As Exception
                Return v.ToString()
            End Try
        End Function

        Friend Function IndexOfValue(v As Object) As Integer
            Dim values = GetPossibleValues()
            If values Is Nothing Then Return -1
            For i = 0 To values.Length - 1
                If Object.Equals(values(i), v) Then Return i
            Next
            Return -1
        End Function

        ''' <summary>Turns typed text into a value; False when the text names no value of the type.</summary>
        Friend Function TryParse(text As String, ByRef result As Object) As Boolean
            Dim texts = GetDisplayedValues()
            Dim values = GetPossibleValues()
            If values IsNot Nothing Then
                For i = 0 To Math.Min(texts.Length, values.Length) - 1
                    If String.Equals(texts(i), text, StringComparison.CurrentCultureIgnoreCase) Then
                        result = values(i)
                        Return True
                    End If
                Next
            End If
            If ValueType Is GetType(String) AndAlso Converter.GetType() Is GetType(StringConverter) Then
                result = text
                Return True
            End If
            Try
                result = Converter.ConvertFromString(Context, Globalization.CultureInfo.CurrentCulture, text)
                Return result IsNot Nothing OrElse Not ValueType.IsValueType
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Class

    ''' <summary>Walks a list of sibling rows; RightBound is the position past the last one.</summary>
    Public Class PropertyEnumerator

        Friend ReadOnly List As List(Of [Property])
        Friend Index As Integer

        Friend Sub New(list As List(Of [Property]), index As Integer)
            Me.List = list
            Me.Index = index
        End Sub

        Public ReadOnly Property [Property] As [Property]
            Get
                Return If(Index >= 0 AndAlso Index < List.Count, List(Index), Nothing)
            End Get
        End Property

        Public ReadOnly Property Children As PropertyEnumerator
            Get
                Dim p = [Property]
                Return New PropertyEnumerator(If(p Is Nothing, New List(Of [Property]), p.Children), 0)
            End Get
        End Property

        ''' <summary>Returns this enumerator itself once it stands past the last sibling, so callers can compare with Is.</summary>
        Public ReadOnly Property RightBound As PropertyEnumerator
            Get
                If Index >= List.Count Then Return Me
                Return New PropertyEnumerator(List, List.Count)
            End Get
        End Property

        Public Function GetSiblingEnumerator() As PropertyEnumerator
            Return New PropertyEnumerator(List, Index)
        End Function

        Public Function MoveNext() As Boolean
            If Index < List.Count Then Index += 1
            Return Index < List.Count
        End Function

    End Class

    ''' <summary>
    ''' In this stub the class adds nothing to PropertyEnumerator, so MoveNext only steps along one
    ''' list of siblings. The library's visible deep enumerator, unlike this stub, also steps into
    ''' the children of expanded rows.
    ''' </summary>
    Public Class PropertyVisibleDeepEnumerator
        Inherits PropertyEnumerator

        Friend Sub New(list As List(Of [Property]), index As Integer)
            MyBase.New(list, index)
        End Sub
    End Class

    ''' <summary>The kind of in-place editor of a row, registered under a name.</summary>
    Public Class PropertyFeel
        Friend ReadOnly Name As String

        Friend Sub New(name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class PropertyLook
    End Class

    Public Class PropertyCheckboxLook
        Inherits PropertyLook
    End Class

    Public Class PropertyRadioButtonLook
        Inherits PropertyLook
    End Class

    Public Class PropertyMultilineEditLook
        Inherits PropertyLook
    End Class

    Public Class PropertyEnumEventArgs
        Inherits EventArgs

        Friend Sub New(propEnum As PropertyEnumerator)
            Me.PropertyEnum = propEnum
        End Sub

        Public ReadOnly Property PropertyEnum As PropertyEnumerator
    End Class

    Public Class PropertyChangedEventArgs
        Inherits PropertyEnumEventArgs
        Friend Sub New(propEnum As PropertyEnumerator)
            MyBase.New(propEnum)
        End Sub
    End Class

    Public Class PropertyButtonClickedEventArgs
        Inherits PropertyEnumEventArgs
        Friend Sub New(propEnum As PropertyEnumerator)
            MyBase.New(propEnum)
        End Sub
    End Class

    Public Class PropertyExpandedEventArgs
        Inherits PropertyEnumEventArgs
        Friend Sub New(propEnum As PropertyEnumerator)
            MyBase.New(propEnum)
        End Sub
    End Class

    Public Class PropertySelectedEventArgs
        Inherits PropertyEnumEventArgs
        Friend Sub New(propEnum As PropertyEnumerator)
            MyBase.New(propEnum)
        End Sub
    End Class

    Public Class InPlaceCtrlVisibleEventArgs
        Inherits PropertyEnumEventArgs
        Friend Sub New(propEnum As PropertyEnumerator, ctrl As Control)
            MyBase.New(propEnum)
            InPlaceCtrl = ctrl
        End Sub

        Public ReadOnly Property InPlaceCtrl As Control
    End Class

    Public Class PropertyUpDownEventArgs
        Inherits PropertyEnumEventArgs

        Public Enum UpDownButtons
            Up
            Down
        End Enum

        Friend Sub New(propEnum As PropertyEnumerator, button As UpDownButtons, value As String)
            MyBase.New(propEnum)
            ButtonPressed = button
            Me.Value = value
        End Sub

        Public ReadOnly Property ButtonPressed As UpDownButtons
        Public Property Value As String
    End Class

End Namespace
