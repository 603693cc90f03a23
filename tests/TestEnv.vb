Imports System.Reflection
Imports WindowsApplication1

' The tests share windir, the settings file and the log, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Sets up what the programs find on a machine: a windir of its own with the ngen.exe stand-in in
''' its v1.1 and v2.0 folders, and no settings file or log left from another test.
''' </summary>
Module TestEnv

    Public ReadOnly BinDir As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly RepoDir As String = Path.GetFullPath(Path.Combine(BinDir, "..", "..", "..", ".."))

    ' The framework folders as Form1.NGenChange builds them.
    Public Function FrameworkPath(ByVal version As String) As String
        Return Environment.GetEnvironmentVariable("windir") & "\Microsoft.NET\Framework\" & version & "\"
    End Function

    Public Sub NewMachine()
        Dim windir As String = TempDir()
        Environment.SetEnvironmentVariable("windir", windir)
        For Each version As String In New String() {"v1.1.4322", "v2.0.50727"}
            Directory.CreateDirectory(Path.Combine(windir, "Microsoft.NET", "Framework", version))
            File.Copy(Path.Combine(BinDir, "ngen.exe"), Path.Combine(windir, "Microsoft.NET", "Framework", version, "ngen.exe"))
        Next
        File.Delete(ShareMod.IniFilePath)
        File.Delete(LogPath)
        ' The messages as Form1.SetLanguage loads them before any window or generator call.
        ShareMod.oLang.SetLangFilePath("Japanese", ShareMod.MyPath & "dotNET_R-Tune_Japanese.lng")
        ShareMod.oLang.LoadLangFile()
    End Sub

    Public ReadOnly Property LogPath() As String
        Get
            Return ShareMod.MyPath & "r_tune.log"
        End Get
    End Property

    Public Function LogText() As String
        Return If(File.Exists(LogPath), File.ReadAllText(LogPath, System.Text.Encoding.GetEncoding(932)), "")
    End Function

    ''' <summary>
    ''' A copy of one of the built programs, whose assembly name is its file name.
    ''' </summary>
    Public Function CopyAssembly(ByVal fileName As String) As String
        Dim target As String = Path.Combine(TempDir(), fileName)
        File.Copy(Path.Combine(BinDir, fileName), target)
        Return target
    End Function

    Public Function TempDir() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "rtune-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    Public Function Listed(ByVal ngenPath As String) As String()
        Dim items() As clsNgen.NgenItem = New clsNgen(ngenPath, "").NgenShow
        Return If(items Is Nothing, New String() {}, items.Select(Function(i) i.FileName).ToArray)
    End Function

    Public Function CallPrivate(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Return target.GetType.GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, args)
    End Function

    ''' <summary>
    ''' Runs action while a timer hands each open form but the main one to onDialog, or closes it:
    ''' message boxes and dialogs are modal and would wait for a person.
    ''' </summary>
    Public Sub WithDialogs(ByVal action As Action, Optional ByVal onDialog As Action(Of Form) = Nothing)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray
                                       If TypeOf f Is Form1 Then Continue For
                                       If onDialog Is Nothing Then f.Close() Else onDialog(f)
                                   Next
                               End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Shows the main window as Main does, with the Change menu's choice stored beforehand.
    ''' </summary>
    Public Function ShowForm1(ByVal frameworkVersion As Integer) As Form1
        IniFile.Write(ShareMod.IniFilePath, "Previous", "FrameworkVersion", CStr(frameworkVersion))
        Dim f As New Form1
        f.Show()
        Return f
    End Function

    Public Sub ClickButton(ByVal f As Form1, ByVal index As Integer)
        CallPrivate(f, "ToolBar1_ButtonClick", f.ToolBar1, New ToolBarButtonClickEventArgs(f.ToolBar1.Buttons(index)))
    End Sub

    Public Function Items(ByVal f As Form1) As String()
        Return f.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray
    End Function

End Module
