' A property grid that fills its container, uses a light colour scheme and republishes user
' actions as its own events. Any property change raises OnRefresh. A property's button click
' raises OnEdit with that property's Id, cast to PropertyIdEnumeration, and its name. Spin buttons
' step integer values. Header and footer property objects fill the grid through their own
' GetProperties, called with this grid by the two Load methods.
Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio7.Enumerations

Public Class HeaderFooterPropertyGridCollection
    Inherits VisualHint.SmartPropertyGrid.PropertyGrid

#Region " EVENTS"
    Public Shadows Event OnEdit As EventHandler(Of EditEventArgsExtended)
    Public Shadows Event OnRefresh As EventHandler(Of MyEventArgs)

    Public Sub DoRefresh()
        RaiseEvent OnRefresh(Me, New MyEventArgs())
    End Sub
#End Region

    Public Sub New()
        UseWaitCursor = False

        ' set up my own custom initialisations
        '--------Set docking style------'

        Dock = DockStyle.Fill

        PropertyVerticalMargin = 4
        Font = FontUtilities.GetSafeFont("Segoe UI", 9.75F, FontStyle.Regular)

        '--------Set colors--------'
        '/////////////////////////
        '///// LIGHT THEME /////////
        '///////////////////////////
        HighlightedTextColor = Color.White
        GridBackColor = Color.White
        BackColor = Color.White
        GridForeColor = Color.FromArgb(255, 60, 60, 60)
        GridColor = Color.WhiteSmoke
        SelectedBackColor = Color.LightSteelBlue
        SelectedNotFocusedBackColor = Color.Gainsboro

        '-------No long behavior icons are needed anymore-------'
        ValueNotValidBehaviorMode = ValueNotValidBehaviorModes.None

        ' show tooltips on both the labels and the values
        ToolTipMode = ToolTipModes.ToolTipsOnLabels Or ToolTipModes.ToolTipsOnValues
        BorderStyle = BorderStyle.None
        ShowAdditionalIndentation = True
        CommentsVisibility = True
        CommentsHeight = 100

    End Sub

    Friend Sub LoadHeaderProperties(properties As HeaderProperties)
        properties.GetProperties(Me)
    End Sub

    Friend Sub LoadFooterProperties(properties As FooterProperties)
        properties.GetProperties(Me)
    End Sub

    Protected Overrides Sub OnPropertyChanged(e As VisualHint.SmartPropertyGrid.PropertyChangedEventArgs)
        If e Is Nothing Then
            Throw New System.ArgumentNullException(NameOf(e), "e cannot be nothing")
        End If
        ' OnRefresh is raised before the base handling runs, so listeners are told about the
        ' change before the grid's own PropertyChanged processing.
        DoRefresh()
        MyBase.OnPropertyChanged(e)
    End Sub

    Protected Overrides Sub OnPropertyButtonClicked(ByVal e As VisualHint.SmartPropertyGrid.PropertyButtonClickedEventArgs)
        If e Is Nothing Then
            Throw New System.ArgumentNullException(NameOf(e), "e cannot be nothing")
        End If
        ' handle the file browse for a picture into the picture site
        ' so re-raise this event with a new fileset action included

        RaiseEvent OnEdit(Me, New EditEventArgsExtended(CType(e.PropertyEnum.Property.Id, Enumerations.PropertyIdEnumeration), e.PropertyEnum.Property.Name))
        MyBase.OnPropertyButtonClicked(e)
    End Sub

    Protected Overrides Sub OnPropertyUpDown(ByVal e As VisualHint.SmartPropertyGrid.PropertyUpDownEventArgs)
        If e Is Nothing Then
            Throw New System.ArgumentNullException(NameOf(e), "e cannot be nothing")
        End If

        '====================================================================
        ' handle the accept up/down input requirement for 
        ' the width and height of resource properties
        '====================================================================

        ' store the change direction
        Dim change As Integer

        ' Property Id 4 steps by 1 and Id 5 steps by 5. Any other Id leaves change at 0, so its
        ' value is parsed and written back unchanged.
        Select Case e.PropertyEnum.Property.Id
            Case 4, 5
                If e.ButtonPressed = VisualHint.SmartPropertyGrid.PropertyUpDownEventArgs.UpDownButtons.Up Then
                    change = If(e.PropertyEnum.Property.Id = 4, 1, 5)
                Else
                    change = If(e.PropertyEnum.Property.Id = 4, -1, -5)
                End If
        End Select

        Dim n As Integer

        ' Text that is not an integer is left as it was. No range limit is applied here. For
        ' example, Id 5 holding "20" with Down pressed becomes "15", and Id 4 holding "0" with
        ' Down becomes "-1".
        If Integer.TryParse(e.Value, n) Then
            Dim i As Integer = n + change
            e.Value = CStr(i)
        End If
        MyBase.OnPropertyUpDown(e)
    End Sub

End Class
