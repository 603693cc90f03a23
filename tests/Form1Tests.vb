Imports WindowsApplication1

''' <summary>
''' Each test starts on a fresh machine from NewMachine and drives Form1 through its private
''' handlers, with WithDialogs closing or answering any modal window those handlers open.
''' </summary>
Public Class Form1Tests

    Public Sub New()
        NewMachine()
    End Sub

    ''' <summary>
    ''' First throws when no row has that text, so a missing item fails the test here rather than at
    ''' an assertion.
    ''' </summary>
    Private Function Item(ByVal f As Form1, ByVal text As String) As ListViewItem
        Return f.ListView1.Items.Cast(Of ListViewItem).First(Function(i) i.Text = text)
    End Function

    ''' <summary>
    ''' The Delete key acts on the selected rows, not the checked ones; the handler may show a
    ''' message box, which WithDialogs closes so the call can return.
    ''' </summary>
    Private Sub PressDelete(ByVal f As Form1)
        WithDialogs(Sub() CallPrivate(f, "ListView1_KeyDown1", f.ListView1, New KeyEventArgs(Keys.Delete)))
    End Sub

    <Fact>
    Public Sub StartsWithItsResourcesAndListsTheCacheOfTheSavedFramework()
        Using f As Form1 = ShowForm1(2)
            Assert.True(f.Menuv20.Checked)
            Assert.Equal(".NET R-Tune v1.3 [.NET Framework2.0]", f.Text)
            Assert.Equal("ngen : v2.0", f.StatusBarNgenVersion.Text)
            Assert.Equal({"mscorlib"}, Items(f))
            Assert.Equal("1 Items", f.StatusBarMsg.Text)
        End Using
    End Sub

    <Fact>
    Public Sub UpdateButtonListsWhatWasInstalledMeanwhile()
        Using f As Form1 = ShowForm1(2)
            Assert.True(New clsNgen(FrameworkPath("v2.0.50727"), "").NgenInstall(CopyAssembly("FastStart.exe")))
            Assert.DoesNotContain("FastStart", Items(f))
            ' Button 2 goes through ToolBar1_ButtonClick; the install made while the window was
            ' open shows only after it, as the assertion before it checks.
            ClickButton(f, 2)
            Assert.Contains("FastStart", Items(f))
        End Using
    End Sub

    <Fact>
    Public Sub DroppedFilesAreInstalledListedAndLogged()
        Dim apps() As String = {CopyAssembly("FastStart.exe"), CopyAssembly("WindowsApplication1.exe")}

        Using f As Form1 = ShowForm1(2)
            Dim data As New DataObject(DataFormats.FileDrop, apps)
            ' The handler installs each dropped path in order, and the status counts the two new
            ' rows alongside mscorlib.
            WithDialogs(Sub() CallPrivate(f, "ListView1_DragDrop1", f.ListView1, New DragEventArgs(data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)))
            Assert.Equal({"mscorlib", "FastStart", "WindowsApplication1"}, Items(f))
            Assert.Equal("3 Items(2 Items Installed)", f.StatusBarMsg.Text)
        End Using
        ' LogText reads the log as code page 932; splitting on both line ends and dropping empty
        ' parts leaves the header and one ADD line per file, in drop order, ending in the full
        ' path.
        Dim log() As String = LogText().Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal("日時,処理(ADD/DEL),ファイル名,フルパス", log(0))
        Assert.EndsWith(",ADD,FastStart.exe," & apps(0), log(1))
        Assert.EndsWith(",ADD,WindowsApplication1.exe," & apps(1), log(2))
    End Sub

    <Fact>
    Public Sub CheckedItemsAndTheDeleteKeyUninstallAndLog()
        For Each app As String In {"FastStart.exe", "WindowsApplication1.exe"}
            Call New clsNgen(FrameworkPath("v2.0.50727"), "").NgenInstall(CopyAssembly(app))
        Next

        Using f As Form1 = ShowForm1(2)
            ' Button 4 uninstalls the checked rows; its DEL log lines carry the assembly name in
            ' both the name and path columns, unlike the ADD lines.
            Item(f, "FastStart").Checked = True
            WithDialogs(Sub() ClickButton(f, 4))
            Assert.Equal({"mscorlib", "WindowsApplication1"}, Items(f))
            Assert.Equal("2 Items(1 Items Uninstalled)", f.StatusBarMsg.Text)

            Item(f, "WindowsApplication1").Selected = True
            PressDelete(f)
            Assert.Equal({"mscorlib"}, Items(f))
        End Using
        Assert.Contains(",DEL,FastStart,FastStart", LogText())
        Assert.Contains(",DEL,WindowsApplication1,WindowsApplication1", LogText())
    End Sub

    <Fact>
    Public Sub SystemAssemblyIsNotUninstalled()
        ' On v1.1, whose cache holds only mscorlib, the Delete key leaves mscorlib in place,
        ' counts 0 uninstalled and writes no log.
        Using f As Form1 = ShowForm1(1)
            Item(f, "mscorlib").Selected = True
            PressDelete(f)
            Assert.Equal({"mscorlib"}, Items(f))
            Assert.Equal("1 Items(0 Items Uninstalled)", f.StatusBarMsg.Text)
        End Using
        Assert.Equal("", LogText())
    End Sub

    <Fact>
    Public Sub ColumnsBeyondTheColumnModesCompareAsText()
        ' Worked case: column 1 compares 9 before 10 as numbers, while column 2, past the
        ' comparer's column modes, compares "9" after "10" as text.
        Dim nine As New ListViewItem({"a", "9", "9"})
        Dim ten As New ListViewItem({"a", "10", "10"})

        Using f As Form1 = ShowForm1(2)
            Dim sorter As ListViewItemComparer = DirectCast(f.ListView1.ListViewItemSorter, ListViewItemComparer)
            sorter.Column = 1
            Assert.True(sorter.Compare(nine, ten) < 0)
            sorter.Column = 2
            Assert.True(sorter.Compare(nine, ten) > 0)
        End Using
    End Sub

    <Fact>
    Public Sub ChangeSwitchesToEachFrameworksOwnCacheAndIsRestoredAtTheNextStart()
        Call New clsNgen(FrameworkPath("v2.0.50727"), "").NgenInstall(CopyAssembly("FastStart.exe"))

        Using f As Form1 = ShowForm1(2)
            Assert.Contains("FastStart", Items(f))
            f.Menuv11.PerformClick()
            Assert.Equal(".NET R-Tune v1.3 [.NET Framework1.1]", f.Text)
            Assert.Equal("ngen : v1.1", f.StatusBarNgenVersion.Text)
            Assert.Equal({"mscorlib"}, Items(f))
            f.Close()
        End Using
        ' A plain New Form1 skips ShowForm1, so nothing overwrites the stored choice, and the v1.1
        ' check must come from what the switch saved.
        Using f As New Form1
            f.Show()
            Assert.True(f.Menuv11.Checked)
            Assert.False(f.Menuv20.Checked)
        End Using
    End Sub

    <Fact>
    Public Sub OptionDialogSwitchesTheLanguageAndReadsItBack()
        Dim englishChecked As Boolean = False

        Using f As Form1 = ShowForm1(2)
            ' NewMachine loaded the Japanese messages, so button 0's tip starts in Japanese and
            ' must turn English as soon as OK is pressed.
            Assert.Equal("終了", f.ToolBar1.Buttons(0).ToolTipText)
            WithDialogs(Sub() ClickButton(f, 9),
                        Sub(d)
                            DirectCast(d, frmOption).rdo_lng_English.Checked = True
                            DirectCast(d, frmOption).Btn_OK.PerformClick()
                        End Sub)
            Assert.Equal("Exit", f.ToolBar1.Buttons(0).ToolTipText)
            Assert.Equal("English", ShareMod.oLang.GetLanguage)

            ' The reopened dialog's English button is read in the callback and asserted only after
            ' the window is disposed.
            WithDialogs(Sub() ClickButton(f, 9),
                        Sub(d)
                            englishChecked = DirectCast(d, frmOption).rdo_lng_English.Checked
                            d.Close()
                        End Sub)
        End Using
        Assert.True(englishChecked)
    End Sub

    <Fact>
    Public Sub AboutButtonOpensTheDialogAndOkClosesIt()
        Dim shown As String = Nothing

        Using f As Form1 = ShowForm1(2)
            ' Button 11 opens frmAbout, whose label holds the name and version without the
            ' framework part of the title.
            WithDialogs(Sub() ClickButton(f, 11),
                        Sub(d)
                            shown = DirectCast(d, frmAbout).lbl_AppName.Text
                            DirectCast(d, frmAbout).Btn_OK.PerformClick()
                        End Sub)
        End Using
        Assert.Equal(".NET R-Tune v1.3", shown)
    End Sub

End Class
