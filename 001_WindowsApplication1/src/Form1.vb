' Main window for listing, adding and removing native images through a wrapper around the ngen
' tool (clsNgen), with one wrapper object made per operation from the current NGenPath. Load
' checks for a second instance, loads the language, requires administrator rights, builds the
' toolbar, restores the saved framework choice and then fills the list. Every install or uninstall
' path ends by calling AddListView, which rebuilds all rows and resets the status text. The
' framework menu state is the shared state: NGenChange turns it into NGenPath, and Closed saves
' its index for the next Load.
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Security.Principal

Public Class Form1

    ''' <summary>
    ''' InitializeComponent creates the menus, list view and toolbar that Load reads, so it has to
    ''' run before the form is shown.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    ''' <summary>
    ''' Folder of the chosen ngen.exe, ending in a backslash, or empty when the default menu is
    ''' checked. NGenChange sets it and every clsNgen is built from it.
    ''' </summary>
    Private NGenPath As String = ""
    ''' <summary>
    ''' Every entry must end with a comma, because lookups search for the file name between commas
    ''' to match whole entries.
    ''' </summary>
    Private NgenSystemFiles As String = "CustomMarshalers,mscorlib,System.Design,System,System.Drawing.Design,System.Drawing,System.Windows.Forms,System.Xml,System.Data,"
    ''' <summary>
    ''' Uses the same comma rule as NgenSystemFiles. Matches get image 1 in the list and cannot be
    ''' checked. Repeated names do no harm because only the presence of a match is tested.
    ''' </summary>
    Private NgenVBSystemFiles As String = "Microsoft.VSDesigner.Mobile,Microsoft.VSDesigner,Microsoft.CompactFramework.Design,Microsoft.CompactFramework.Design.PocketPC,Microsoft.CompactFramework.Design.SmartPhone,Microsoft.CompactFramework.Design.WindowsCE,Microsoft.VisualStudio,Microsoft.VisualC,Microsoft.VisualBasic,Microsoft.VisualBasic,Microsoft.VisualC,Microsoft.VisualStudio,Microsoft.VisualStudio.Design,Microsoft.VisualStudio.Designer.Interfaces,Microsoft.VisualStudio.EnterpriseTools,Microsoft.VisualStudio.EnterpriseTools.Shell,Microsoft.VisualStudio.Modeling,Microsoft.VisualStudio.Modeling.Diagrams,Microsoft.VisualStudio.Modeling.Diagrams.GraphObject,Microsoft.VisualStudio.Modeling.ArtifactMapper,Microsoft.VisualStudio.Modeling.ArtifactMapper.VSHost,Microsoft.VisualStudio.Configuration,Microsoft.VisualStudio.EnterpriseTools.TypeSystem,Microsoft.VisualStudio.EnterpriseTools.ClassDesigner,Microsoft.VisualStudio.Shell,Microsoft.VisualStudio.Shell.Design,Microsoft.VisualStudio.Shell.Interop.8.0,Microsoft.VisualStudio.CommonIDE,Microsoft.VisualStudio.OLE.Interop,Microsoft.VisualStudio.VirtualTreeGrid,Microsoft.VisualStudio.Windows.Forms,Microsoft.VisualStudio.Editors,"
    ''' <summary>
    ''' Created in Load before the first NGenChange, because AddListView sets its Order and would
    ''' fail on Nothing.
    ''' </summary>
    Dim listViewItemSorter As ListViewItemComparer

    ''' <summary>
    ''' Windows Forms needs the STA apartment for the UI thread, for example for the common dialogs
    ''' and drag and drop.
    ''' </summary>
    <STAThread()> Shared Sub Main()
        Application.Run(New Form1)
    End Sub

    ''' <summary>
    ''' The order of steps matters: the language must be loaded before any message is shown, and the
    ''' sorter must exist before NGenChange fills the list.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '多重起動
        If PrevInstance() = True Then
            Me.Close()
            Exit Sub
        End If

        '言語設定
        Call SetLanguage()

        '管理者権限かどうか
        AppDomain.CurrentDomain.SetPrincipalPolicy(PrincipalPolicy.WindowsPrincipal)
        ' The WindowsPrincipal policy set just above is what makes Thread.CurrentPrincipal a
        ' WindowsPrincipal. Without it, this cast under Option Strict would fail on the default
        ' principal.
        Dim p As WindowsPrincipal = CType(Thread.CurrentPrincipal, WindowsPrincipal)
        If p.IsInRole(WindowsBuiltInRole.Administrator) = False Then
            MsgBox(oLang.GetMessage(0), MsgBoxStyle.Critical, ".NET R-Tune")
            Me.Close()
            Exit Sub
        Else
            Me.Text = ".NET R-Tune v1.3"
        End If

        '初期化
        Call InitializeToolBar1()

        'Ngenが存在しない場合は、メニューを選択できなくする
        If File.Exists(Environment.GetEnvironmentVariable("windir") & "\Microsoft.NET\Framework\v1.1.4322\ngen.exe") = False Then
            ' The menu entry for a framework folder stays disabled when that folder has no
            ' ngen.exe, so the entry cannot be chosen.
            Me.Menuv11.Enabled = False
        End If
        If File.Exists(Environment.GetEnvironmentVariable("windir") & "\Microsoft.NET\Framework\v2.0.50727\ngen.exe") = False Then
            Me.Menuv20.Enabled = False
        End If


        'Default, v1.1, v2.0のチェック状態を復元
        'check状態をクリヤする
        ContextMenu1.MenuItems.Item(0).Checked = False
        ' All three entries are cleared first, so exactly one entry is checked: the one at the
        ' index saved by Form1_Closed. If the key is missing, index 0 is used.
        ContextMenu1.MenuItems.Item(1).Checked = False
        ContextMenu1.MenuItems.Item(2).Checked = False
        'iniファイルの情報に基づいてチェックを付ける
        ContextMenu1.MenuItems.Item(IniFile.LoadInt(IniFilePath, "Previous", "FrameworkVersion", 0)).Checked = True

        listViewItemSorter = New ListViewItemComparer
        ' Sort modes are set per column: column 0 (file name) compares as text and column 1 as
        ' integers.
        listViewItemSorter.ColumnModes = New ListViewItemComparer.ComparerMode() {ListViewItemComparer.ComparerMode.String, ListViewItemComparer.ComparerMode.Integer}
        ListView1.ListViewItemSorter = listViewItemSorter

        '選択されたバージョンのNgen.exe/framework dirを変更する
        Call NGenChange()

        '.NET CLR VersionをstatusBar1に表示する
        Me.StatusBarCLRVersion.Text = RuntimeEnvironment.GetSystemVersion

    End Sub

    ''' <summary>
    ''' Buttons.Clear lets ShowOption call this again after a language change without duplicating
    ''' buttons. The positions 0 to 11 are the indexes that ToolBar1_ButtonClick dispatches on, and
    ''' empty captions at 1, 5, 8 and 10 become separators.
    ''' </summary>
    Private Sub InitializeToolBar1()

        Me.ToolBar1.Buttons.Clear()
        Me.ToolBar1.Buttons.Add("Exit")
        Me.ToolBar1.Buttons.Add("")
        Me.ToolBar1.Buttons.Add("Update")
        Me.ToolBar1.Buttons.Add("Add")
        Me.ToolBar1.Buttons.Add("Delete")
        Me.ToolBar1.Buttons.Add("")
        Me.ToolBar1.Buttons.Add("Change")
        Me.ToolBar1.Buttons.Add("ViewLog")
        Me.ToolBar1.Buttons.Add("")
        Me.ToolBar1.Buttons.Add("Option")
        Me.ToolBar1.Buttons.Add("")
        Me.ToolBar1.Buttons.Add("About")
        Me.ToolBar1.Buttons(0).ImageIndex = 0
        Me.ToolBar1.Buttons(1).Style = ToolBarButtonStyle.Separator
        Me.ToolBar1.Buttons(2).ImageIndex = 1
        Me.ToolBar1.Buttons(3).ImageIndex = 2
        Me.ToolBar1.Buttons(4).ImageIndex = 3
        Me.ToolBar1.Buttons(5).Style = ToolBarButtonStyle.Separator
        Me.ToolBar1.Buttons(6).ImageIndex = 5
        Me.ToolBar1.Buttons(7).ImageIndex = 6
        Me.ToolBar1.Buttons(8).Style = ToolBarButtonStyle.Separator
        Me.ToolBar1.Buttons(9).ImageIndex = 7
        Me.ToolBar1.Buttons(10).Style = ToolBarButtonStyle.Separator
        Me.ToolBar1.Buttons(11).ImageIndex = 4
        Me.ToolBar1.Buttons(0).ToolTipText = oLang.GetMessage(1)
        Me.ToolBar1.Buttons(2).ToolTipText = oLang.GetMessage(2)
        Me.ToolBar1.Buttons(3).ToolTipText = oLang.GetMessage(3)
        Me.ToolBar1.Buttons(4).ToolTipText = oLang.GetMessage(4)
        Me.ToolBar1.Buttons(6).ToolTipText = oLang.GetMessage(5)
        Me.ToolBar1.Buttons(7).ToolTipText = oLang.GetMessage(6)
        Me.ToolBar1.Buttons(9).ToolTipText = oLang.GetMessage(19)
        Me.ToolBar1.Buttons(11).ToolTipText = oLang.GetMessage(7)

        '変更ボタン
        Me.ToolBar1.Buttons(6).Style = ToolBarButtonStyle.DropDownButton
        ' Button 6 only opens ContextMenu1 as a drop-down. The click handler has no case for it,
        ' and the menu items do the work.
        Me.ToolBar1.Buttons(6).DropDownMenu = Me.ContextMenu1

    End Sub

    ''' <summary>
    ''' Rebuilds the whole list from the current NGenPath's ngen listing and overwrites StatusBarMsg
    ''' with the item count. Callers append their own install or uninstall count after calling it.
    ''' </summary>
    Private Sub AddListView()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        Dim i As Integer
        Dim NgenInfo() As clsNgen.NgenItem
        Dim pNgen As New clsNgen(NGenPath, "")

        ListView1.Items.Clear()
        ListView1.Sorting = SortOrder.None
        ' The loop addresses each new row as Items(i), so rows must stay in insertion order while
        ' filling. Both the list's Sorting and the sorter's Order are therefore None until the
        ' loop ends.
        listViewItemSorter.Order = SortOrder.None

        NgenInfo = pNgen.NgenShow
        For i = 0 To UBound(NgenInfo)
            ' The leading comma plus the name between commas matches whole entries only. For
            ' example, "System" finds ",System," but "System.Xml" does not match at ",System,".
            ' System names get image 0 and framework-tool names image 1.
            If ("," & NgenSystemFiles).IndexOf("," & NgenInfo(i).FileName & ",") >= 0 Then
                ListView1.Items.Add(NgenInfo(i).FileName, 0)
            ElseIf ("," & NgenVBSystemFiles).IndexOf("," & NgenInfo(i).FileName & ",") >= 0 Then
                ListView1.Items.Add(NgenInfo(i).FileName, 1)
            Else
                ListView1.Items.Add(NgenInfo(i).FileName)
            End If
            ListView1.Items(i).SubItems.Add(NgenInfo(i).Version)
            ListView1.Items(i).SubItems.Add(NgenInfo(i).Culture)
            ListView1.Items(i).SubItems.Add(NgenInfo(i).PublicKeyToken)
            ListView1.Items(i).SubItems.Add(NgenInfo(i).Other)
        Next i
        ' UBound plus one is the row count; for example, an array with UBound 4 shows "5 Items".
        StatusBarMsg.Text = (UBound(NgenInfo) + 1).ToString & " Items"
        pNgen = Nothing

        listViewItemSorter.Order = SortOrder.Ascending

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' GetProcessesByName includes this process, so UBound greater than 0 means at least two
    ''' processes share the name. For example, one other copy gives two entries and UBound 1, which
    ''' returns True.
    ''' </summary>
    Private Function PrevInstance() As Boolean

        Dim ProcPrev() As System.Diagnostics.Process

        ProcPrev = System.Diagnostics.Process.GetProcessesByName( _
                    System.Diagnostics.Process.GetCurrentProcess.ProcessName)

        If UBound(ProcPrev) > 0 Then
            Return True
        Else
            Return False
        End If

    End Function


    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick

        Dim i As Integer

        ' The case numbers are the button positions fixed in InitializeToolBar1. Separators (1, 5,
        ' 8 and 10) and the drop-down button 6 fall through with no action.
        i = ToolBar1.Buttons.IndexOf(e.Button)
        Select Case i
            Case 0
                Me.Close()
            Case 1, 5, 8
            Case 2
                AddListView()
            Case 3
                InstallApplicationDialog()
            Case 4
                UnInstallApplicationButton()
            Case 7
                If File.Exists(MyPath & "r_tune.log") Then
                    ' Process.Start on a file path opens the log with the program the shell
                    ' associates with that file type.
                    System.Diagnostics.Process.Start(MyPath & "r_tune.log")
                Else
                    MsgBox(oLang.GetMessage(8), MsgBoxStyle.Information, ".NET R-Tune")
                End If
            Case 9
                ShowOption()
            Case 11
                ShowAbout()
        End Select

    End Sub

    '////////////////////////
    '//Install application(1)
    Private Function InstallApplication_One(ByVal ApplicationPath As String) As Integer

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        Dim pNgen As New clsNgen(NGenPath, "")
        Dim InstallTF As Boolean

        InstallTF = pNgen.NgenInstall(ApplicationPath)
        pNgen = Nothing

        If InstallTF = True Then
            MsgBox(oLang.GetMessage(9), MsgBoxStyle.Information, ".NET R-Tune")
            Return 1
        Else
            MsgBox(oLang.GetMessage(10), MsgBoxStyle.Critical, ".NET R-Tune")
            Return 0
        End If

    End Function

    '////////////////////////
    '//Install application(複数)
    Private Function InstallApplication_Some(ByVal ApplicationPath() As String) As Integer

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        Dim pNgen As New clsNgen(NGenPath, "")
        Dim i As Integer
        Dim InstallTF As Boolean
        Dim AllInstallTF As Boolean
        Dim InstallCount As Integer

        AllInstallTF = False
        InstallCount = 0
        For i = 0 To UBound(ApplicationPath)
            InstallTF = pNgen.NgenInstall(ApplicationPath(i))
            If InstallTF = True Then
                AllInstallTF = True
                InstallCount = InstallCount + 1
            End If
        Next i

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        If AllInstallTF = True Then
            MsgBox(oLang.GetMessage(9), MsgBoxStyle.Information, ".NET R-Tune")
        Else
            MsgBox(oLang.GetMessage(10), MsgBoxStyle.Critical, ".NET R-Tune")
        End If

        pNgen = Nothing

        Return InstallCount

    End Function

    '////////////////////////
    '//Uninstall application
    Private Function UnInstallApplication_One(ByVal ApplicationPath As String) As Integer

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        Dim pNgen As New clsNgen(NGenPath, "")
        Dim InstallTF As Boolean

        InstallTF = pNgen.NgenUninstall(ApplicationPath)
        pNgen = Nothing

        If InstallTF = True Then
            Call AddListView()
            MsgBox(oLang.GetMessage(11), MsgBoxStyle.Information, ".NET R-Tune")
            Return 1
        Else
            MsgBox(oLang.GetMessage(12), MsgBoxStyle.Critical, ".NET R-Tune")
            Return 0
        End If

    End Function

    '////////////////////////
    '//UnInstall application(複数)
    Private Function UnInstallApplication_Some(ByVal ApplicationPath() As String) As Integer

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        Dim pNgen As New clsNgen(NGenPath, "")
        Dim i As Integer
        Dim InstallTF As Boolean
        Dim AllInstallTF As Boolean
        Dim InstallCount As Integer

        AllInstallTF = False
        InstallCount = 0
        For i = 0 To UBound(ApplicationPath)
            InstallTF = pNgen.NgenUninstall(ApplicationPath(i))
            If InstallTF = True Then
                AllInstallTF = True
                InstallCount = InstallCount + 1
            End If
        Next i

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        If AllInstallTF = True Then
            MsgBox(oLang.GetMessage(11), MsgBoxStyle.Information, ".NET R-Tune")
        Else
            MsgBox(oLang.GetMessage(12), MsgBoxStyle.Critical, ".NET R-Tune")
        End If

        pNgen = Nothing

        Return InstallCount

    End Function

    Private Sub InstallApplicationDialog()
        Dim FileName() As String
        Dim InstallCount As Integer

        'OpenFile Common Dialog
        OpenFileDialog1.Title = oLang.GetMessage(13)
        If OpenFileDialog1.ShowDialog() = DialogResult.Cancel Then
            Exit Sub
        End If
        ' FileNames holds every file picked when the dialog allows multi-select, and one entry
        ' otherwise. After a non-cancel result it is never empty.
        FileName = OpenFileDialog1.FileNames

        'Install Application
        InstallCount = InstallApplication_Some(FileName)
        Call AddListView()
        StatusBarMsg.Text = StatusBarMsg.Text & "(" & InstallCount.ToString & " Items Installed)"

    End Sub

    ''' <summary>
    ''' Collects the text of every checked row. System and framework-tool rows never get here,
    ''' because ListView1_ItemCheck1 refuses to check them.
    ''' </summary>
    Private Sub UnInstallApplicationButton()
        Dim i As Integer
        Dim Counter As Integer
        Dim FileName() As String
        Dim InstallCount As Integer

        'listviewから選択されたファイル名を抽出
        Counter = 0
        For i = 0 To ListView1.Items.Count - 1
            If ListView1.Items(i).Checked = True Then
                ' The array grows by one slot for each checked row. It stays Nothing when no row
                ' is checked, and the IsNothing test below relies on that.
                ReDim Preserve FileName(Counter)
                FileName(Counter) = ListView1.Items(i).Text
                Counter = Counter + 1
            End If
        Next i

        'UnInstall Application
        If IsNothing(FileName) = False Then
            InstallCount = UnInstallApplication_Some(FileName)
            Call AddListView()
            StatusBarMsg.Text = StatusBarMsg.Text & "(" & InstallCount.ToString & " Items Uninstalled)"
        Else
            MsgBox(oLang.GetMessage(14), MsgBoxStyle.Critical, ".NET R-Tune")
        End If

    End Sub

    Private Sub ShowAbout()

        Dim frmAbout As New frmAbout
        frmAbout.ShowDialog(Me)
        frmAbout.Dispose()

    End Sub

    ''' <summary>
    ''' The dialog may change the language stored in the ini file. Only when it differs from the
    ''' loaded language are the messages and toolbar tooltips rebuilt.
    ''' </summary>
    Private Sub ShowOption()

        Dim frmOption As New frmOption

        frmOption.ShowDialog(Me)
        frmOption.Dispose()

        If IniFile.Load(IniFilePath, "General", "Language", "Japanese") <> oLang.GetLanguage Then
            Call SetLanguage()
            Call InitializeToolBar1()
        End If

    End Sub

    ''' <summary>
    ''' Only "Japanese" and "English" map to a language file. Any other stored value leaves the
    ''' earlier path in place before LoadLangFile runs. The "Japanese" default must match the one in
    ''' ShowOption so their comparison stays consistent.
    ''' </summary>
    Private Sub SetLanguage()

        Dim CurLang As String

        CurLang = IniFile.Load(IniFilePath, "General", "Language", "Japanese")
        If CurLang = "Japanese" Then
            oLang.SetLangFilePath("Japanese", MyPath & "dotNET_R-Tune_Japanese.lng")
        ElseIf CurLang = "English" Then
            oLang.SetLangFilePath("English", MyPath & "dotNET_R-Tune_English.lng")
        End If
        oLang.LoadLangFile()

    End Sub

    Private Sub ListView1_DragDrop1(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListView1.DragDrop

        Dim FileName() As String
        Dim InstallCount As Integer

        ' DragEnter only accepts file drops, so FileDrop data is expected here as an array of full
        ' paths.
        FileName = CType(e.Data.GetData(DataFormats.FileDrop, False), String())
        InstallCount = InstallApplication_Some(FileName)
        Call AddListView()
        StatusBarMsg.Text = StatusBarMsg.Text & "(" & InstallCount.ToString & " Items Installed)"

    End Sub

    Private Sub ListView1_DragEnter1(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListView1.DragEnter

        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If

    End Sub

    ''' <summary>
    ''' Delete uninstalls only the first selected row, whatever the check boxes show. It does
    ''' nothing when no row is selected.
    ''' </summary>
    Private Sub ListView1_KeyDown1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListView1.KeyDown

        Dim InstallCount As Integer

        Select Case e.KeyCode
            Case Keys.Delete
                If ListView1.SelectedItems.Count > 0 Then
                    InstallCount = UnInstallApplication_One(ListView1.SelectedItems(0).Text)
                    Call AddListView()
                    StatusBarMsg.Text = StatusBarMsg.Text & "(" & InstallCount.ToString & " Items Uninstalled)"
                End If
        End Select

    End Sub

    Private Sub ListView1_ItemCheck1(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles ListView1.ItemCheck

        'システムイメージをチェック状態にできなくする
        Dim CheckTarget As String
        Dim FoundPos As Integer
        ' ItemCheck runs before the state changes, so setting NewValue below keeps the box
        ' unchecked.
        CheckTarget = ListView1.Items(e.Index).Text
        ' The name is searched between commas, as in AddListView, so only a whole entry of either
        ' list is forced back to unchecked. Blocking the check keeps these entries out of the
        ' check-box uninstall path.
        FoundPos = ("," & Me.NgenSystemFiles).IndexOf("," & CheckTarget & ",")
        If FoundPos >= 0 Then
            e.NewValue = CheckState.Unchecked
            Exit Sub
        End If
        FoundPos = ("," & Me.NgenVBSystemFiles).IndexOf("," & CheckTarget & ",")
        If FoundPos >= 0 Then
            e.NewValue = CheckState.Unchecked
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' The three framework entries act as a radio group: each click checks one, clears the other
    ''' two, and re-reads the list through NGenChange.
    ''' </summary>
    Private Sub Menuv11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menuv11.Click
        Me.MenuDefault.Checked = False
        Me.Menuv11.Checked = True
        Me.Menuv20.Checked = False
        Call NGenChange()
    End Sub

    Private Sub Menuv20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menuv20.Click
        Me.MenuDefault.Checked = False
        Me.Menuv11.Checked = False
        Me.Menuv20.Checked = True
        Call NGenChange()
    End Sub

    Private Sub MenuDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDefault.Click
        Me.MenuDefault.Checked = True
        Me.Menuv11.Checked = False
        Me.Menuv20.Checked = False
        Call NGenChange()
    End Sub

    ''' <summary>
    ''' Select Case True takes the first checked entry in order Default, v1.1, v2.0. If none is
    ''' checked, NGenPath keeps its earlier value.
    ''' </summary>
    Private Sub NGenChange()

        Select Case True
            Case MenuDefault.Checked
                NGenPath = ""
            Case Menuv11.Checked
                NGenPath = Environment.GetEnvironmentVariable("windir") & "\Microsoft.NET\Framework\v1.1.4322\"
            Case Menuv20.Checked
                NGenPath = Environment.GetEnvironmentVariable("windir") & "\Microsoft.NET\Framework\v2.0.50727\"
        End Select

        Dim pNgen As New clsNgen(NGenPath, "")
        Dim NgenVersion As Integer
        NgenVersion = pNgen.NgenGetIntVersion()

        ' The integer splits into hundreds and remainder. For example, 200 shows "2.0" and 101
        ' shows "1.1".
        Me.Text = ".NET R-Tune v1.3 [.NET Framework" & Int(NgenVersion / 100) & "." & (NgenVersion - Int(NgenVersion / 100) * 100) & "]"
        Me.StatusBarNgenVersion.Text = "ngen : v" & Int(NgenVersion / 100) & "." & (NgenVersion - Int(NgenVersion / 100) * 100)

        '再表示
        Call AddListView()

    End Sub

    ''' <summary>
    ''' Only the sort column changes here; ListView1.Sort then orders the rows through the comparer
    ''' with that column's mode.
    ''' </summary>
    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        listViewItemSorter.Column = e.Column
        ListView1.Sort()
    End Sub

    ''' <summary>
    ''' Saves the position (0, 1 or 2) of the first checked context-menu entry, which Load reads
    ''' back to restore the check. Nothing is written if no entry is checked.
    ''' </summary>
    Private Sub Form1_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

        Select Case True
            Case Me.ContextMenu1.MenuItems.Item(0).Checked
                Call IniFile.Write(IniFilePath, "Previous", "FrameworkVersion", CStr(0))
            Case Me.ContextMenu1.MenuItems.Item(1).Checked
                Call IniFile.Write(IniFilePath, "Previous", "FrameworkVersion", CStr(1))
            Case Me.ContextMenu1.MenuItems.Item(2).Checked
                Call IniFile.Write(IniFilePath, "Previous", "FrameworkVersion", CStr(2))
        End Select

    End Sub

End Class
