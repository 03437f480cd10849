' The form's layout: the designer file declares the controls but holds no InitializeComponent.
Namespace DesignElements
Partial Class FormPictureEditor

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.RadRibbonBar1 = New Telerik.WinControls.UI.RadRibbonBar()
        Me.RibbonTab1 = New Telerik.WinControls.UI.RibbonTab()
        Me.RadRibbonBarGroup1 = New Telerik.WinControls.UI.RadRibbonBarGroup()
        Me.RadButtonElementOpen = New MyRibbonButtonElement()
        Me.RadButtonElementOpenFile = New MyRibbonButtonElement()
        Me.RadButtonElementRefresh = New MyRibbonButtonElement()
        Me.RadButtonElementReset = New MyRibbonButtonElement()
        Me.RadRibbonBarGroup2 = New Telerik.WinControls.UI.RadRibbonBarGroup()
        Me.RadButtonElementPaste = New MyRibbonButtonElement()
        Me.RadButtonElementCut = New MyRibbonButtonElement()
        Me.RadButtonElementCopy = New MyRibbonButtonElement()
        Me.RadButtonElementDelete = New MyRibbonButtonElement()
        Me.RadRibbonBarGroup4 = New Telerik.WinControls.UI.RadRibbonBarGroup()
        Me.RadButtonElementRepeatResize = New MyRibbonButtonElement()
        Me.RadRibbonBarGroup5 = New Telerik.WinControls.UI.RadRibbonBarGroup()
        Me.RadButtonElementOptions = New MyRibbonButtonElement()
        Me.RadSplitContainer1 = New MyRadSplitContainer()
        Me.SplitPanel1 = New Telerik.WinControls.UI.SplitPanel()
        Me.ListViewClipart = New Telerik.WinControls.UI.RadListView()
        Me.SplitPanel2 = New Telerik.WinControls.UI.SplitPanel()
        Me.RadImageEditor1 = New MyRadImageEditor()
        Me.RadStatusStrip1 = New Telerik.WinControls.UI.RadStatusStrip()
        Me.RadLabelElementWidth = New Telerik.WinControls.UI.RadLabelElement()
        Me.RadLabelElementHeight = New Telerik.WinControls.UI.RadLabelElement()
        Me.RadPanelBase = New MyRadPanel()
        Me.RadButtonOK = New MyRadButton()
        Me.RadButtonCancel = New MyRadButton()
        Me.SuspendLayout()
        '
        'Timer1
        '
        Me.Timer1.Interval = 100
        '
        'RadRibbonBar1
        '
        Me.RadRibbonBar1.CommandTabs.AddRange(New Telerik.WinControls.RadItem() {Me.RibbonTab1})
        Me.RadRibbonBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.RadRibbonBar1.Name = "RadRibbonBar1"
        Me.RadRibbonBar1.ShowExpandButton = False
        Me.RadRibbonBar1.Text = "Picture Editor"
        '
        'RibbonTab1
        '
        Me.RibbonTab1.IsSelected = True
        Me.RibbonTab1.Items.AddRange(New Telerik.WinControls.RadItem() {Me.RadRibbonBarGroup1, Me.RadRibbonBarGroup2, Me.RadRibbonBarGroup4, Me.RadRibbonBarGroup5})
        Me.RibbonTab1.Name = "RibbonTab1"
        Me.RibbonTab1.Text = "Home"
        '
        'RadRibbonBarGroup1
        '
        Me.RadRibbonBarGroup1.Items.AddRange(New Telerik.WinControls.RadItem() {Me.RadButtonElementOpen, Me.RadButtonElementOpenFile, Me.RadButtonElementRefresh, Me.RadButtonElementReset})
        Me.RadRibbonBarGroup1.Name = "RadRibbonBarGroup1"
        Me.RadRibbonBarGroup1.Text = "Clipart"
        SetRibbonButton(Me.RadButtonElementOpen, "RadButtonElementOpen", "Open Folder", My.Resources.Folder_Open_32x32_scale_100)
        SetRibbonButton(Me.RadButtonElementOpenFile, "RadButtonElementOpenFile", "Open File", My.Resources.Image)
        SetRibbonButton(Me.RadButtonElementRefresh, "RadButtonElementRefresh", "Refresh", My.Resources.Synchronise_32x32_blue)
        SetRibbonButton(Me.RadButtonElementReset, "RadButtonElementReset", "Reset", My.Resources.Clear_32x32_scale_100)
        '
        'RadRibbonBarGroup2
        '
        Me.RadRibbonBarGroup2.Items.AddRange(New Telerik.WinControls.RadItem() {Me.RadButtonElementPaste, Me.RadButtonElementCut, Me.RadButtonElementCopy, Me.RadButtonElementDelete})
        Me.RadRibbonBarGroup2.Name = "RadRibbonBarGroup2"
        Me.RadRibbonBarGroup2.Text = "Clipboard"
        SetRibbonButton(Me.RadButtonElementPaste, "RadButtonElementPaste", "Paste", My.Resources.Paste_32x32_scale_100)
        SetRibbonButton(Me.RadButtonElementCut, "RadButtonElementCut", "Cut", My.Resources.Cut16)
        SetRibbonButton(Me.RadButtonElementCopy, "RadButtonElementCopy", "Copy", My.Resources.Copy16)
        SetRibbonButton(Me.RadButtonElementDelete, "RadButtonElementDelete", "Delete", My.Resources.Row_Delete_32x32_scale_100)
        '
        'RadRibbonBarGroup4
        '
        Me.RadRibbonBarGroup4.Items.AddRange(New Telerik.WinControls.RadItem() {Me.RadButtonElementRepeatResize})
        Me.RadRibbonBarGroup4.Name = "RadRibbonBarGroup4"
        Me.RadRibbonBarGroup4.Text = "Resize"
        SetRibbonButton(Me.RadButtonElementRepeatResize, "RadButtonElementRepeatResize", "Repeat Resize", My.Resources.Shuffle_2_32x32_scale_100)
        '
        'RadRibbonBarGroup5
        '
        Me.RadRibbonBarGroup5.Items.AddRange(New Telerik.WinControls.RadItem() {Me.RadButtonElementOptions})
        Me.RadRibbonBarGroup5.Name = "RadRibbonBarGroup5"
        Me.RadRibbonBarGroup5.Text = "Options"
        SetRibbonButton(Me.RadButtonElementOptions, "RadButtonElementOptions", "Options", My.Resources.Settings_32x32_scale_100)
        '
        'RadSplitContainer1
        '
        Me.RadSplitContainer1.Controls.Add(Me.SplitPanel1)
        Me.RadSplitContainer1.Controls.Add(Me.SplitPanel2)
        Me.RadSplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RadSplitContainer1.Name = "RadSplitContainer1"
        '
        'SplitPanel1
        '
        Me.SplitPanel1.Controls.Add(Me.ListViewClipart)
        Me.SplitPanel1.Name = "SplitPanel1"
        '
        'ListViewClipart
        '
        Me.ListViewClipart.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListViewClipart.Name = "ListViewClipart"
        '
        'SplitPanel2
        '
        Me.SplitPanel2.Controls.Add(Me.RadImageEditor1)
        Me.SplitPanel2.Name = "SplitPanel2"
        '
        'RadImageEditor1
        '
        Me.RadImageEditor1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RadImageEditor1.Name = "RadImageEditor1"
        '
        'RadStatusStrip1
        '
        Me.RadStatusStrip1.Items.AddRange(New Telerik.WinControls.RadItem() {Me.RadLabelElementWidth, Me.RadLabelElementHeight})
        Me.RadStatusStrip1.Name = "RadStatusStrip1"
        Me.RadLabelElementWidth.Name = "RadLabelElementWidth"
        Me.RadLabelElementWidth.Text = ""
        Me.RadLabelElementHeight.Name = "RadLabelElementHeight"
        Me.RadLabelElementHeight.Text = ""
        '
        'RadPanelBase
        '
        Me.RadPanelBase.Controls.Add(Me.RadButtonOK)
        Me.RadPanelBase.Controls.Add(Me.RadButtonCancel)
        Me.RadPanelBase.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.RadPanelBase.Name = "RadPanelBase"
        Me.RadPanelBase.Size = New System.Drawing.Size(900, 48)
        '
        'RadButtonOK
        '
        Me.RadButtonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RadButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.RadButtonOK.Location = New System.Drawing.Point(656, 12)
        Me.RadButtonOK.Name = "RadButtonOK"
        Me.RadButtonOK.Size = New System.Drawing.Size(110, 24)
        Me.RadButtonOK.TabIndex = 1
        Me.RadButtonOK.Text = "&OK"
        '
        'RadButtonCancel
        '
        Me.RadButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RadButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.RadButtonCancel.Location = New System.Drawing.Point(772, 12)
        Me.RadButtonCancel.Name = "RadButtonCancel"
        Me.RadButtonCancel.Size = New System.Drawing.Size(110, 24)
        Me.RadButtonCancel.TabIndex = 2
        Me.RadButtonCancel.Text = "&Cancel"
        '
        'FormPictureEditor
        '
        Me.AcceptButton = Me.RadButtonOK
        Me.CancelButton = Me.RadButtonCancel
        Me.ClientSize = New System.Drawing.Size(900, 640)
        Me.Controls.Add(Me.RadSplitContainer1)
        Me.Controls.Add(Me.RadStatusStrip1)
        Me.Controls.Add(Me.RadPanelBase)
        Me.Controls.Add(Me.RadRibbonBar1)
        Me.HelpButton = True
        Me.MaximizeBox = True
        Me.MinimizeBox = False
        Me.Name = "FormPictureEditor"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Picture Editor"
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' Gives each ribbon button one layout: the same image as Image and EnabledImage, centred above
    ''' top-centred text, with six pixels of padding on the left and right only.
    ''' </summary>
    Private Shared Sub SetRibbonButton(button As MyRibbonButtonElement, name As String, text As String, image As System.Drawing.Image)
        button.Name = name
        button.Text = text
        button.Image = image
        button.EnabledImage = image
        button.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        button.TextAlignment = System.Drawing.ContentAlignment.TopCenter
        button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        button.Padding = New System.Windows.Forms.Padding(6, 0, 6, 0)
    End Sub

End Class
End Namespace
