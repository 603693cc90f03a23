Imports System.IO
Imports System.Runtime.InteropServices

Module Module1

    <STAThread()> _
    Sub Main()
        ' Another instance is running when the name matches more than one process: two processes
        ' give a UBound of 1, which is greater than 0, so this one exits without any message.
        If UBound(Diagnostics.Process.GetProcessesByName(Diagnostics.Process.GetCurrentProcess.ProcessName)) > 0 Then
            Exit Sub
        End If

        Console.WriteLine("Software.IxvaTec.ORG FastStart - Version " & AppVersion)
        Console.WriteLine("Copyright (C) Software.IxvaTec.ORG ""FENROTOR""(Tellalin Melbenia) 2005-2006. All rights reserved.")

        Dim cmdarray As String()
        Dim opt As String
        ' Index 0 holds the program path, so a UBound of 1 or 2 means one or two user arguments:
        ' the option, then an optional target path.
        cmdarray = Environment.GetCommandLineArgs
        '○ ｺﾏﾝﾄﾞﾗｲﾝチェック
        If UBound(cmdarray) <> 1 And UBound(cmdarray) <> 2 Then
            MsgBox("コマンドラインが指定されていません。", MsgBoxStyle.Critical, "FastStart")
            Exit Sub
        Else
            opt = cmdarray(1)
            Dim TARGET As String
            If UBound(cmdarray) = 2 Then
                TARGET = cmdarray(2)
            Else
                TARGET = ""
            End If

            Dim myCLRPath As String

            ' The helpers append "ngen.exe" straight onto this directory, so it must end with a
            ' path separator.
            myCLRPath = RuntimeEnvironment.GetRuntimeDirectory()
            ' Options are compared after ToLower, so "/INSTALL" and "/install" take the same
            ' branch.
            If opt.ToLower = "/install" Then
                'インストール
                If TARGET = "" Then
                    MsgBox("パスが無効です。", MsgBoxStyle.Critical, "FastStart")
                    Exit Sub
                End If
                Console.WriteLine(TARGET & "をインストールします。")
                Console.WriteLine(TARGET & "を削除しています...")
                ' Any existing image is deleted before a new one is generated, so install also
                ' serves as a reinstall.
                Ngen_delete(myCLRPath, cmdarray(2))
                Console.WriteLine(TARGET & "のネイティブイメージキャッシュを作成しています...")
                ' Ngen_add returns True only when a line of ngen output names the target assembly.
                If Ngen_add(myCLRPath, cmdarray(2)) = False Then
                    MsgBox("インストールに失敗しました。", MsgBoxStyle.Critical, "FastStart")
                End If
            ElseIf opt.ToLower = "/uninstall" Then
                'アンインストール
                If TARGET = "" Then
                    MsgBox("パスが無効です。", MsgBoxStyle.Critical, "FastStart")
                    Exit Sub
                End If
                Console.WriteLine(TARGET & "をアンインストールします。")
                Console.WriteLine(TARGET & "を削除しています...")
                Ngen_delete(myCLRPath, cmdarray(2))
            ElseIf opt.ToLower = "/update" Then
                'アップデート処理
                Console.WriteLine("ネイティブイメージキャッシュを更新中です...")
                ' The update is always run with the generator in the v2.0.50727 folder under
                ' windir, whatever runtime this tool runs on.
                If CLRQuery(myCLRPath) <> "2.0" Then
                    ' This path ends with a backslash for the same concatenation in Ngen_update.
                    myCLRPath = Environment.GetEnvironmentVariable("windir") & "\Microsoft.NET\Framework\v2.0.50727\"
                End If
                Ngen_update(myCLRPath)
            Else
                MsgBox("無効なオプションです。", MsgBoxStyle.Critical, "FastStart")
            End If
            ' This is reached after every branch that did not exit early, including the
            ' invalid-option one.
            Console.WriteLine("完了しました。")
        End If
    End Sub

    ''' <summary>
    ''' ngen runs through the command interpreter with "/c", and its whole output is shown in a
    ''' message box before waiting for exit. Reading to the end first keeps a full output pipe from
    ''' stalling the child.
    ''' </summary>
    Private Function Ngen_update(ByVal CLRPath As String) As Boolean
        Dim myProcInfo As New System.Diagnostics.ProcessStartInfo

        myProcInfo.FileName = System.Environment.GetEnvironmentVariable("ComSpec")
        myProcInfo.RedirectStandardInput = False
        myProcInfo.RedirectStandardOutput = True
        myProcInfo.UseShellExecute = False
        myProcInfo.CreateNoWindow = True
        myProcInfo.Arguments = "/c " & CLRPath & "ngen.exe update"

        ' コマンド実行
        Dim p As Diagnostics.Process = Diagnostics.Process.Start(myProcInfo)
        Dim myOut As String

        myOut = p.StandardOutput.ReadToEnd()
        MsgBox(myOut, MsgBoxStyle.Information, "コマンドラインの結果")

        ' 終了するまで待つ
        p.WaitForExit()
    End Function

    Private Function Ngen_add(ByVal CLRPath As String, ByVal ApplicationPath As String) As Boolean
        Dim myProcInfo As New System.Diagnostics.ProcessStartInfo

        myProcInfo.FileName = CLRPath & "ngen.exe"
        myProcInfo.RedirectStandardInput = False
        myProcInfo.RedirectStandardOutput = True
        myProcInfo.UseShellExecute = False
        myProcInfo.CreateNoWindow = True
        ' Quotes are stripped from the path before it is wrapped in quotes, so the argument stays
        ' a single quoted token even when the path contains spaces.
        myProcInfo.Arguments = """" & ApplicationPath.Replace("""", "") & """"

        ' コマンド実行
        Dim p As Diagnostics.Process = Diagnostics.Process.Start(myProcInfo)
        Dim myOut As String

        myOut = p.StandardOutput.ReadToEnd()

        Dim buff As String()
        Dim i As Integer
        buff = myOut.Split(ControlChars.CrLf)
        If UBound(buff) >= 2 Then
            For i = 0 To UBound(buff)
                If UBound(buff(i).Split(",")) >= 1 Then
                    If buff(i).Split(",")(0).Replace(ControlChars.Lf, "").ToLower = Path.GetFileNameWithoutExtension(ApplicationPath).ToLower Then
                        Return True
                    End If
                End If
            Next
        End If

        ' 終了するまで待つ
        p.WaitForExit()
    End Function
    Private Function Ngen_delete(ByVal CLRPath As String, ByVal ApplicationPath As String) As Boolean
        Dim myProcInfo As New System.Diagnostics.ProcessStartInfo

        myProcInfo.FileName = CLRPath & "ngen.exe"
        myProcInfo.RedirectStandardInput = False
        myProcInfo.RedirectStandardOutput = True
        myProcInfo.UseShellExecute = False
        myProcInfo.CreateNoWindow = True
        ' The output is read and discarded, only so the child cannot block on a full pipe.
        myProcInfo.Arguments = "/delete """ & ApplicationPath.Replace("""", "") & """"

        ' コマンド実行
        Dim p As Diagnostics.Process = Diagnostics.Process.Start(myProcInfo)
        Dim myOut As String

        myOut = p.StandardOutput.ReadToEnd()
        ' 終了するまで待つ
        p.WaitForExit()
    End Function
    ''' <summary>
    ''' Runs "ngen.exe /show" through the command interpreter and reads all of its output before
    ''' waiting for exit.
    ''' </summary>
    Private Function Ngen_show(ByVal CLRPath As String, ByRef ApplicationList As String()) As Boolean
        Dim myProcInfo As New System.Diagnostics.ProcessStartInfo

        myProcInfo.FileName = System.Environment.GetEnvironmentVariable("ComSpec")
        myProcInfo.RedirectStandardInput = False
        myProcInfo.RedirectStandardOutput = True
        myProcInfo.UseShellExecute = False
        myProcInfo.CreateNoWindow = True
        myProcInfo.Arguments = "/c " & CLRPath & "ngen.exe /show"

        ' コマンド実行
        Dim p As Diagnostics.Process = Diagnostics.Process.Start(myProcInfo)
        Dim myOut As String

        myOut = p.StandardOutput.ReadToEnd()
        ' 終了するまで待つ
        p.WaitForExit()

    End Function

    ''' <summary>
    ''' The first version folder name found in the path decides the result: a path containing
    ''' "v1.1.4322" yields "1.1", and a path with none of the names yields "0.0".
    ''' </summary>
    Private Function CLRQuery(ByVal CLRPath As String) As String
        '● CLR2.0の存在確認
        If CLRPath.IndexOf("v1.0.3705") <> -1 Then
            CLRQuery = "1.0"
        ElseIf CLRPath.IndexOf("v1.1.4322") <> -1 Then
            CLRQuery = "1.1"
        ElseIf CLRPath.IndexOf("v2.0.50727") <> -1 Then
            CLRQuery = "2.0"
        Else
            CLRQuery = "0.0"
        End If
    End Function
End Module
