''' <summary>
''' The preferences: the application settings in a grid. OK keeps the edits; Cancel puts back the
''' values the dialog opened with.
''' </summary>
Public Class FormPreferences

    Private ReadOnly m_oldValues As New List(Of KeyValuePair(Of GridItem, Object))
    Private ReadOnly m_openedValues As New Dictionary(Of String, Object)

    ''' <summary>
    ''' With showSpelling True the spelling dictionary setting is selected.
    ''' </summary>
    Public Sub New(settings As MyApplicationSettings, showSpelling As Boolean)
        InitializeComponent()
        PropertyGridSettings.SelectedObject = settings
        For Each setting As ComponentModel.PropertyDescriptor In ComponentModel.TypeDescriptor.GetProperties(settings)
            m_openedValues(setting.Name) = setting.GetValue(settings)
        Next
        If showSpelling Then SelectSetting("SpellingDictionaryName")
    End Sub

    Private Sub SelectSetting(name As String)
        Dim root = PropertyGridSettings.SelectedGridItem
        While root IsNot Nothing AndAlso root.Parent IsNot Nothing
            root = root.Parent
        End While
        If root Is Nothing Then Exit Sub
        For Each category As GridItem In root.GridItems
            For Each item As GridItem In category.GridItems
                If item.PropertyDescriptor IsNot Nothing AndAlso item.PropertyDescriptor.Name = name Then
                    PropertyGridSettings.SelectedGridItem = item
                End If
            Next
        Next
    End Sub

    Private Sub PropertyGridSettings_PropertyValueChanged(s As Object, e As PropertyValueChangedEventArgs) Handles PropertyGridSettings.PropertyValueChanged
        ' Not e.OldValue: Mono's PropertyGrid gives the new value there.
        m_oldValues.Add(New KeyValuePair(Of GridItem, Object)(e.ChangedItem, m_openedValues(e.ChangedItem.PropertyDescriptor.Name)))
    End Sub

    Private Sub FormPreferences_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If DialogResult = DialogResult.OK Then Exit Sub
        For i As Integer = m_oldValues.Count - 1 To 0 Step -1
            Dim item = m_oldValues(i).Key
            item.PropertyDescriptor.SetValue(PropertyGridSettings.SelectedObject, m_oldValues(i).Value)
        Next
    End Sub

End Class
