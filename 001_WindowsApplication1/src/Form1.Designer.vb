Partial Class Form1
    Inherits System.Windows.Forms.Form

    ' フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SmallIconList As System.Windows.Forms.ImageList
    Friend WithEvents ToolBarIconList As System.Windows.Forms.ImageList
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents StatusBarMsg As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarCLRVersion As System.Windows.Forms.StatusBarPanel
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ClmApplication As System.Windows.Forms.ColumnHeader
    Friend WithEvents ClmVersion As System.Windows.Forms.ColumnHeader
    Friend WithEvents ClmCulture As System.Windows.Forms.ColumnHeader
    Friend WithEvents ClmPublicKeytoken As System.Windows.Forms.ColumnHeader
    Friend WithEvents ClmOther As System.Windows.Forms.ColumnHeader
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuDefault As System.Windows.Forms.MenuItem
    Friend WithEvents Menuv11 As System.Windows.Forms.MenuItem
    Friend WithEvents Menuv20 As System.Windows.Forms.MenuItem
    Friend WithEvents StatusBarNgenVersion As System.Windows.Forms.StatusBarPanel

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form1))
        Me.ToolBar1 = New System.Windows.Forms.ToolBar()
        Me.ToolBarIconList = New System.Windows.Forms.ImageList(Me.components)
        Me.SmallIconList = New System.Windows.Forms.ImageList(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.StatusBar1 = New System.Windows.Forms.StatusBar()
        Me.StatusBarMsg = New System.Windows.Forms.StatusBarPanel()
        Me.StatusBarNgenVersion = New System.Windows.Forms.StatusBarPanel()
        Me.StatusBarCLRVersion = New System.Windows.Forms.StatusBarPanel()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ClmApplication = New System.Windows.Forms.ColumnHeader()
        Me.ClmVersion = New System.Windows.Forms.ColumnHeader()
        Me.ClmCulture = New System.Windows.Forms.ColumnHeader()
        Me.ClmPublicKeytoken = New System.Windows.Forms.ColumnHeader()
        Me.ClmOther = New System.Windows.Forms.ColumnHeader()
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu()
        Me.MenuDefault = New System.Windows.Forms.MenuItem()
        Me.Menuv11 = New System.Windows.Forms.MenuItem()
        Me.Menuv20 = New System.Windows.Forms.MenuItem()
        CType(Me.StatusBarMsg, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarNgenVersion, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarCLRVersion, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolBar1
        '
        Me.ToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar1.ButtonSize = New System.Drawing.Size(23, 22)
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.ImageList = Me.ToolBarIconList
        Me.ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(480, 28)
        Me.ToolBar1.TabIndex = 1
        '
        'ToolBarIconList
        '
        Me.ToolBarIconList.ImageSize = New System.Drawing.Size(32, 32)
        Me.ToolBarIconList.ImageStream = CType(resources.GetObject("ToolBarIconList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ToolBarIconList.TransparentColor = System.Drawing.Color.Transparent
        '
        'SmallIconList
        '
        Me.SmallIconList.ImageSize = New System.Drawing.Size(16, 16)
        Me.SmallIconList.ImageStream = CType(resources.GetObject("SmallIconList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.SmallIconList.TransparentColor = System.Drawing.Color.Transparent
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Filter = "実行ファイル,ダイナミックリンクライブラリ|*.exe;*dll|実行ファイル|*.exe|ダイナミックリンクライブラリ|*.d" & _
        "ll|全てのファイル|*.*"
        Me.OpenFileDialog1.Multiselect = True
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 303)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarMsg, Me.StatusBarNgenVersion, Me.StatusBarCLRVersion})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(480, 22)
        Me.StatusBar1.TabIndex = 3
        '
        'StatusBarMsg
        '
        Me.StatusBarMsg.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.StatusBarMsg.ToolTipText = "Message Window"
        Me.StatusBarMsg.Width = 444
        '
        'StatusBarNgenVersion
        '
        Me.StatusBarNgenVersion.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.StatusBarNgenVersion.ToolTipText = "ngen.exe Version"
        Me.StatusBarNgenVersion.Width = 10
        '
        'StatusBarCLRVersion
        '
        Me.StatusBarCLRVersion.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.StatusBarCLRVersion.ToolTipText = ".NET Framework Version"
        Me.StatusBarCLRVersion.Width = 10
        '
        'ListView1
        '
        Me.ListView1.AllowDrop = True
        Me.ListView1.CheckBoxes = True
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ClmApplication, Me.ClmVersion, Me.ClmCulture, Me.ClmPublicKeytoken, Me.ClmOther})
        Me.ListView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView1.FullRowSelect = True
        Me.ListView1.Location = New System.Drawing.Point(0, 28)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(480, 275)
        Me.ListView1.SmallImageList = Me.SmallIconList
        Me.ListView1.TabIndex = 4
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ClmApplication
        '
        Me.ClmApplication.Text = "Application"
        Me.ClmApplication.Width = 173
        '
        'ClmVersion
        '
        Me.ClmVersion.Text = "ClmVersion"
        Me.ClmVersion.Width = 72
        '
        'ClmCulture
        '
        Me.ClmCulture.Text = "Culture"
        Me.ClmCulture.Width = 57
        '
        'ClmPublicKeytoken
        '
        Me.ClmPublicKeytoken.Text = "PublicKeytoken"
        Me.ClmPublicKeytoken.Width = 93
        '
        'ClmOther
        '
        Me.ClmOther.Text = "Other"
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuDefault, Me.Menuv11, Me.Menuv20})
        '
        'MenuDefault
        '
        Me.MenuDefault.Checked = True
        Me.MenuDefault.Index = 0
        Me.MenuDefault.Text = "Default"
        '
        'Menuv11
        '
        Me.Menuv11.Index = 1
        Me.Menuv11.Text = "v1.1"
        '
        'Menuv20
        '
        Me.Menuv20.Index = 2
        Me.Menuv20.Text = "v2.0"
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(480, 325)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.ToolBar1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.Text = "Form1"
        CType(Me.StatusBarMsg, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarNgenVersion, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarCLRVersion, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
