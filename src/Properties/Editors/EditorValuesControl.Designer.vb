Imports System.ComponentModel

Namespace Properties.Editors
Partial Class EditorValuesControl
    Inherits UserControl

    Friend WithEvents ButtonOk As Button
    Friend WithEvents TableLayoutPanel As TableLayoutPanel
    Friend WithEvents chk2 As CheckBox
    Friend WithEvents chk3 As CheckBox
    Friend WithEvents chk1 As CheckBox
    Friend WithEvents chk5 As CheckBox
    Friend WithEvents chk6 As CheckBox
    Friend WithEvents chk7 As CheckBox
    Friend WithEvents chk8 As CheckBox
    Friend WithEvents chk4 As CheckBox

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As ComponentResourceManager = New ComponentResourceManager(GetType(EditorValuesControl))
        Me.ButtonOk = New Button()
        Me.TableLayoutPanel = New TableLayoutPanel()
        Me.chk5 = New CheckBox()
        Me.chk6 = New CheckBox()
        Me.chk7 = New CheckBox()
        Me.chk8 = New CheckBox()
        Me.chk4 = New CheckBox()
        Me.chk3 = New CheckBox()
        Me.chk1 = New CheckBox()
        Me.chk2 = New CheckBox()
        Me.TableLayoutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonOk
        '
        resources.ApplyResources(Me.ButtonOk, "ButtonOk")
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel
        '
        resources.ApplyResources(Me.TableLayoutPanel, "TableLayoutPanel")
        Me.TableLayoutPanel.Controls.Add(Me.chk5, 0, 1)
        Me.TableLayoutPanel.Controls.Add(Me.chk6, 1, 1)
        Me.TableLayoutPanel.Controls.Add(Me.chk7, 2, 1)
        Me.TableLayoutPanel.Controls.Add(Me.chk8, 3, 1)
        Me.TableLayoutPanel.Controls.Add(Me.chk4, 3, 0)
        Me.TableLayoutPanel.Controls.Add(Me.chk3, 2, 0)
        Me.TableLayoutPanel.Controls.Add(Me.chk1, 0, 0)
        Me.TableLayoutPanel.Controls.Add(Me.chk2, 1, 0)
        Me.TableLayoutPanel.Name = "TableLayoutPanel"
        '
        'chk5
        '
        resources.ApplyResources(Me.chk5, "chk5")
        Me.chk5.Name = "chk5"
        '
        'chk6
        '
        resources.ApplyResources(Me.chk6, "chk6")
        Me.chk6.Name = "chk6"
        '
        'chk7
        '
        resources.ApplyResources(Me.chk7, "chk7")
        Me.chk7.Name = "chk7"
        '
        'chk8
        '
        resources.ApplyResources(Me.chk8, "chk8")
        Me.chk8.Name = "chk8"
        '
        'chk4
        '
        resources.ApplyResources(Me.chk4, "chk4")
        Me.chk4.Name = "chk4"
        '
        'chk3
        '
        resources.ApplyResources(Me.chk3, "chk3")
        Me.chk3.Name = "chk3"
        '
        'chk1
        '
        resources.ApplyResources(Me.chk1, "chk1")
        Me.chk1.Name = "chk1"
        '
        'chk2
        '
        resources.ApplyResources(Me.chk2, "chk2")
        Me.chk2.Name = "chk2"
        '
        'EditorValuesControl
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.TableLayoutPanel)
        Me.Controls.Add(Me.ButtonOk)
        Me.Name = "EditorValuesControl"
        Me.TableLayoutPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
