<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOption
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents Btn_OK As System.Windows.Forms.Button
    Friend WithEvents rdo_lng_English As System.Windows.Forms.RadioButton
    Friend WithEvents rdo_lng_Japanese As System.Windows.Forms.RadioButton
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.rdo_lng_English = New System.Windows.Forms.RadioButton
        Me.rdo_lng_Japanese = New System.Windows.Forms.RadioButton
        Me.Btn_Cancel = New System.Windows.Forms.Button
        Me.Btn_OK = New System.Windows.Forms.Button
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Location = New System.Drawing.Point(8, 8)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(232, 112)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.rdo_lng_English)
        Me.TabPage1.Controls.Add(Me.rdo_lng_Japanese)
        Me.TabPage1.Location = New System.Drawing.Point(4, 21)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(224, 87)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Language"
        '
        'rdo_lng_English
        '
        Me.rdo_lng_English.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdo_lng_English.Location = New System.Drawing.Point(24, 48)
        Me.rdo_lng_English.Name = "rdo_lng_English"
        Me.rdo_lng_English.Size = New System.Drawing.Size(176, 16)
        Me.rdo_lng_English.TabIndex = 1
        Me.rdo_lng_English.Text = "English"
        '
        'rdo_lng_Japanese
        '
        Me.rdo_lng_Japanese.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdo_lng_Japanese.Location = New System.Drawing.Point(24, 16)
        Me.rdo_lng_Japanese.Name = "rdo_lng_Japanese"
        Me.rdo_lng_Japanese.Size = New System.Drawing.Size(184, 16)
        Me.rdo_lng_Japanese.TabIndex = 0
        Me.rdo_lng_Japanese.Text = "Japanese"
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Btn_Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Btn_Cancel.Location = New System.Drawing.Point(128, 128)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(112, 40)
        Me.Btn_Cancel.TabIndex = 3
        Me.Btn_Cancel.Text = "Cancel"
        '
        'Btn_OK
        '
        Me.Btn_OK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Btn_OK.Location = New System.Drawing.Point(8, 128)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(112, 40)
        Me.Btn_OK.TabIndex = 2
        Me.Btn_OK.Text = "OK"
        '
        'frmOption
        '
        Me.AcceptButton = Me.Btn_OK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.CancelButton = Me.Btn_Cancel
        Me.ClientSize = New System.Drawing.Size(250, 176)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Btn_OK)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOption"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Option"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
