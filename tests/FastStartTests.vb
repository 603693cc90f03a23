Imports WindowsApplication1

''' <summary>
''' FastStart run as the README starts it, through stubs/run, with this test's windir.
''' </summary>
Public Class FastStartTests

    Public Sub New()
        NewMachine()
    End Sub

    Private Function Start(ByVal ParamArray args() As String) As Process
        Dim info As New ProcessStartInfo("sh", String.Join(" ", {Path.Combine(RepoDir, "stubs", "run"), Path.Combine(BinDir, "FastStart.exe")}.Concat(args)))
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.StandardOutputEncoding = System.Text.Encoding.UTF8
        ' Mono writes the console in UTF-8 only when the locale says so.
        info.EnvironmentVariables("LANG") = "C.UTF-8"
        Return Process.Start(info)
    End Function

    ''' <summary>
    ''' A message box would wait for a person, so a run that has not ended by then is ended.
    ''' </summary>
    Private Function Run(ByVal ParamArray args() As String) As String
        Dim p As Process = Start(args)
        If Not p.WaitForExit(60000) Then p.Kill()
        Return p.StandardOutput.ReadToEnd
    End Function

    <Fact>
    Public Sub InstallAndUninstallChangeTheDefaultCache()
        Dim app As String = CopyAssembly("WindowsApplication1.exe")

        Assert.EndsWith("完了しました。", Run("/install", app).TrimEnd)
        Assert.Contains("WindowsApplication1", Listed(""))
        Assert.EndsWith("完了しました。", Run("/uninstall", app).TrimEnd)
        Assert.DoesNotContain("WindowsApplication1", Listed(""))
    End Sub

    <Fact>
    Public Sub UpdateDropsTheImageOfAFileThatWent()
        Dim v20 As String = FrameworkPath("v2.0.50727")
        Dim app As String = CopyAssembly("WindowsApplication1.exe")
        Assert.True(New clsNgen(v20, "").NgenInstall(app))
        File.Delete(app)

        ' The result is shown in a message box, so the cache is watched and the run then ended.
        Dim p As Process = Start("/update")
        Dim images() As String = {}
        Try
            For i As Integer = 1 To 120
                Threading.Thread.Sleep(500)
                Try
                    images = Listed(v20)
                Catch ex As Exception
                    Continue For ' read while the generator was writing it
                End Try
                If Not images.Contains("WindowsApplication1") And images.Contains("mscorlib") Then Exit For
            Next
        Finally
            p.Kill()
            p.WaitForExit()
        End Try
        Assert.Equal({"mscorlib"}, images)
    End Sub

End Class
