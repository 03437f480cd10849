Imports System.Reflection
Imports ZallaLor.MathResourceStudio7
Imports ZallaLor.MathResourceStudio7.DocData
Imports VisualHint.SmartPropertyGrid

''' <summary>The option grid's drop-down editors as a user works them.</summary>
Public Class GridDropDownTests

    Private Const Hidden As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic

    ''' <summary>
    ''' A text block's Text drop-down: the text typed there and Escape close it and reach the element
    ''' (should Escape leave it open, the test clicks outside it after eight ticks and fails).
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

    ''' <summary>Mean, Median, Mode's Numbers drop-down: every box unticked, then the drop-down opened again.</summary>
    <Fact>
    Public Sub TheNumbersDropDownOpensAgainAfterEveryBoxIsUnticked()
        Dim numbers As String
        Using editor As New Properties.Editors.EditorNumbersControl With {.Numbers = "6"}
            editor.Setup()
            editor.CheckBox1.Checked = False
            numbers = editor.Numbers
        End Using
        Using editor As New Properties.Editors.EditorNumbersControl With {.Numbers = numbers}
            editor.Setup()
            Assert.False(editor.CheckBox1.Checked)
        End Using
    End Sub

    ''' <summary>Counting Money's Number of Units drop-down: the boxes stand in ascending rows, the two buttons side by side below them.</summary>
    <Fact>
    Public Sub TheMoneyUnitsDropDownShowsItsBoxesInOrderAboveItsButtons()
        Using editor As New Properties.Editors.EditorMoneyUnitsControl
            editor.CreateControl()
            editor.PerformLayout()
            Dim boxes = editor.TableLayoutPanel1.Controls.OfType(Of CheckBox)().OrderBy(Function(b) b.Top).ThenBy(Function(b) b.Left).ToList()
            Assert.Equal({3, 4, 5, 6, 7, 8, 9, 10, 12, 14, 16, 20}, boxes.Select(Function(b) CInt(b.Text)).ToArray())
            Assert.True(editor.ButtonSelectAll.Top >= boxes.Last().Bottom)
            Assert.Equal(editor.ButtonSelectAll.Top, editor.ButtonClear.Top)
            Assert.True(editor.ButtonClear.Left >= editor.ButtonSelectAll.Right)
        End Using
    End Sub

    ''' <summary>Quick Facts' drop-down: Clear All unticks box 0 too.</summary>
    <Fact>
    Public Sub TheQuickFactsClearButtonUnticksBoxZero()
        Using editor As New Properties.Editors.EditorQuickFactsControl With {.Values = "0|5"}
            editor.Setup()
            editor.ButtonClear.PerformClick()
            Assert.False(editor.CheckBox0.Checked)
        End Using
    End Sub

    ''' <summary>The Decimal Places drop-down shows its six toggle buttons in the order 0 to 5.</summary>
    <Fact>
    Public Sub TheDecimalsDropDownShowsItsButtonsInOrder()
        Using editor As New Properties.Editors.EditorDecimalsControl
            editor.PerformLayout()
            Dim lefts = {editor.chk0, editor.chk1, editor.chk2, editor.chk3, editor.chk4, editor.chk5}.Select(Function(c) c.Left).ToList()
            Assert.Equal(lefts.OrderBy(Function(x) x).ToList(), lefts)
            Assert.Equal(6, lefts.Distinct().Count())
        End Using
    End Sub

End Class
