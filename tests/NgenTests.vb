Imports WindowsApplication1

''' <summary>
''' clsNgen as Form1 uses it, on the generators under windir.
''' </summary>
Public Class NgenTests

    Public Sub New()
        NewMachine()
    End Sub

    <Theory>
    <InlineData("v1.1.4322", 101)>
    <InlineData("v2.0.50727", 200)>
    Public Sub EachVersionsListFormatIsRead(ByVal version As String, ByVal intVersion As Integer)
        Dim ngen As New clsNgen(FrameworkPath(version), "")

        Assert.Equal(intVersion, ngen.NgenGetIntVersion)
        Assert.True(ngen.NgenInstall(CopyAssembly("FastStart.exe")))
        Dim items() As clsNgen.NgenItem = ngen.NgenShow
        Assert.Equal({"mscorlib", "FastStart"}, items.Select(Function(i) i.FileName))
        Assert.Equal({"4.0.0.0", "neutral", "b77a5c561934e089"}, {items(0).Version, items(0).Culture, items(0).PublicKeyToken})
        Assert.Equal({"1.0.0.0", "neutral", "null"}, {items(1).Version, items(1).Culture, items(1).PublicKeyToken})
    End Sub

    <Fact>
    Public Sub FileThatIsNoAssemblyIsNotInstalled()
        Dim notes As String = Path.Combine(TempDir(), "notes.txt")
        File.WriteAllText(notes, "no assembly")

        Assert.False(New clsNgen(FrameworkPath("v2.0.50727"), "").NgenInstall(notes))
        Assert.Equal({"mscorlib"}, Listed(FrameworkPath("v2.0.50727")))
        Assert.Equal("", LogText())
    End Sub

    <Fact>
    Public Sub SystemAssemblyIsNotInstalledFromItsFullPath()
        Dim installed As Boolean = True
        Dim mscorlib As String = Path.Combine(TempDir(), "mscorlib.dll")
        File.Copy(GetType(Object).Assembly.Location, mscorlib)

        ' A copy of mscorlib under another path is refused too; WithDialogs closes any message box
        ' the refusal shows.
        WithDialogs(Sub() installed = New clsNgen(FrameworkPath("v2.0.50727"), "").NgenInstall(mscorlib))
        Assert.False(installed)
        Assert.Equal({"mscorlib"}, Listed(FrameworkPath("v2.0.50727")))
        Assert.Equal("", LogText())
    End Sub

    <Fact>
    Public Sub OutputWithoutTheBannerLeavesTheVersionUnread()
        Dim dir As String = TempDir()
        ' A generator that prints no version banner leaves both version reads unset: 0 and an
        ' empty string.
        File.WriteAllText(Path.Combine(dir, "ngen.exe"), "#!/bin/sh" & vbLf & "printf 'The system cannot find the path specified.\r\n'" & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(dir, "ngen.exe")).WaitForExit()

        ' The folder is passed with a trailing separator, as FrameworkPath builds it.
        Dim ngen As New clsNgen(dir & "/", "")
        Assert.Equal(0, ngen.NgenGetIntVersion)
        Assert.Equal("", ngen.NgenGetStrVersion)
    End Sub

    <Theory>
    <InlineData("v1.1.4322")>
    <InlineData("v2.0.50727")>
    Public Sub UnknownNameIsNotUninstalled(ByVal version As String)
        Dim uninstalled As Boolean = True

        ' The not-found message of each format must give False and leave the log empty.
        WithDialogs(Sub() uninstalled = New clsNgen(FrameworkPath(version), "").NgenUninstall("NoSuchAssembly"))
        Assert.False(uninstalled)
        Assert.Equal("", LogText())
    End Sub

End Class
