Imports System.Reflection
Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.DocData
Imports VisualHint.SmartPropertyGrid

''' <summary>What the check of the grid's editors by use found and mended.</summary>
Public Class GridDropDownTests

    Private Const Hidden As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic

    ''' <summary>
    ''' A text block's Text drop-down: the text typed there and Escape close it and reach the element
    ''' (the drop-down's loop never saw Escape or a click outside, so it stayed open for good).
    ''' </summary>
    <Fact>
    Public Sub EscapeClosesAGridDropDownAndKeepsItsText()
        Dim workspace = ZallaLor.MathResourceStudio7.My.MyProject.Forms.FormWorkspace
        workspace.Show()
        workspace.NewDocument()
        Application.DoEvents()
        Dim document As UDocumentView = workspace.ActiveDocument
        document.AddDesignElement("Text Block")
        Dim grid = document.MyPropertyGrid1
        Dim row = grid.FirstProperty.Children.Property
        Assert.Equal("Text", row.DisplayName)
        GetType(PropertyGrid).GetMethod("SelectRow", Hidden).Invoke(grid, {row, False})
        Dim editor = DirectCast(GetType(PropertyGrid).GetProperty("InPlaceCtrl", Hidden).GetValue(grid), Control)

        Dim forced = False
        Dim ticks = 0
        Using timer As New Timer With {.Interval = 300}
            AddHandler timer.Tick, Sub()
                                       ticks += 1
                                       Dim filters = DirectCast(GetType(Application).GetField("message_filters", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing), ArrayList)
                                       For Each dropDown In filters.OfType(Of ToolStripDropDown)().ToList()
                                           DirectCast(dropDown.Items(0), ToolStripControlHost).Control.Text = "Typed text"
                                           DirectCast(dropDown, IMessageFilter).PreFilterMessage(Message.Create(IntPtr.Zero, &H100, New IntPtr(Keys.Escape), IntPtr.Zero))
                                       Next
                                       If ticks = 8 Then
                                           forced = True
                                           GetType(ToolStripManager).GetMethod("FireAppClicked", BindingFlags.Static Or BindingFlags.NonPublic).Invoke(Nothing, Nothing)
                                       End If
                                   End Sub
            timer.Start()
            editor.Controls.OfType(Of Button)().Single().PerformClick()
        End Using

        workspace.Hide()
        Assert.False(forced)
        Assert.Equal("Typed text", DirectCast(document.AcquireActiveDataSection().AcquireActiveDataElement(), TextElement).Text)
    End Sub

End Class
