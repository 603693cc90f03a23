''' <summary>
''' Drives the runtime's ngen.exe tool by starting it hidden with its standard output captured, then
''' reading its English output text to decide what happened. NgenInstall removes any existing native
''' image, classifies the output through GetResult and installs the image again, logging each
''' removal and addition to a CSV log through AddLog. GetVersion reads the tool's banner into the
''' shared iVersion and sVersion fields. NgenShow uses iVersion to choose how to parse /show output,
''' and the two version getters cache it. Assembly names listed in the two comma lists are refused
''' for install and uninstall.
''' </summary>
Public Class clsNgen

    ''' <summary>
    ''' Comma-separated assembly names that NgenInstall and NgenUninstall refuse. A name is refused
    ''' only when it is a whole entry, looked up between commas.
    ''' </summary>
    Private NgenSystemFiles As String = "CustomMarshalers,mscorlib,System.Design,System," & _
                                                "System.Drawing.Design,System.Drawing,System.Windows.Forms,System.Xml,System.Data,"

    ''' <summary>
    ''' Names are looked up the same way as in NgenSystemFiles, so each entry, including the last,
    ''' needs a trailing comma to match.
    ''' </summary>
    Private NgenVBSystemFiles As String = "Microsoft.VSDesigner.Mobile,Microsoft.VSDesigner,Microsoft.CompactFramework.Design," & _
                                                    "Microsoft.CompactFramework.Design.PocketPC,Microsoft.CompactFramework.Design.SmartPhone," & _
                                                    "Microsoft.CompactFramework.Design.WindowsCE,Microsoft.VisualStudio,Microsoft.VisualC," & _
                                                    "Microsoft.VisualBasic,Microsoft.VisualBasic,Microsoft.VisualC,Microsoft.VisualStudio," & _
                                                    "Microsoft.VisualStudio.Design,Microsoft.VisualStudio.Designer.Interfaces,Microsoft.VisualStudio." & _
                                                    "EnterpriseTools,Microsoft.VisualStudio.EnterpriseTools.Shell,Microsoft.VisualStudio.Modeling," & _
                                                    "Microsoft.VisualStudio.Modeling.Diagrams,Microsoft.VisualStudio.Modeling.Diagrams.GraphObject," & _
                                                    "Microsoft.VisualStudio.Modeling.ArtifactMapper,Microsoft.VisualStudio.Modeling.ArtifactMapper.VSHost," & _
                                                    "Microsoft.VisualStudio.Configuration,Microsoft.VisualStudio.EnterpriseTools.TypeSystem," & _
                                                    "Microsoft.VisualStudio.EnterpriseTools.ClassDesigner,Microsoft.VisualStudio.Shell,Microsoft." & _
                                                    "VisualStudio.Shell.Design,Microsoft.VisualStudio.Shell.Interop.8.0,Microsoft.VisualStudio." & _
                                                    "CommonIDE,Microsoft.VisualStudio.OLE.Interop,Microsoft.VisualStudio.VirtualTreeGrid,Microsoft.VisualStudio." & _
                                                    "Windows.Forms,Microsoft.VisualStudio.Editors,"


    Private Const Framework20Path As String = "\Microsoft.NET\Framework\v2.0.50727\"

    'NGenの呼び出し
    Private CLRPath As String
    ''' <summary>
    ''' Holds major*100+minor from the banner. A value of 0 means no banner has been read yet, and
    ''' NgenGetIntVersion treats 0 as an empty cache.
    ''' </summary>
    Private iVersion As Int32
    ''' <summary>
    ''' Stays empty until a banner is read; NgenGetStrVersion treats empty as not cached.
    ''' </summary>
    Private sVersion As String
    Private stLogPath As String

    ''' <summary>
    ''' These status codes are passed to AddLog, which writes them out as ADD or DEL.
    ''' </summary>
    Private Const STATUS_ADD As Int64 = 0
    Private Const STATUS_DEL As Int64 = 1

    ''' <summary>
    ''' "ngen.exe" is appended directly to CLRPath, so a custom path must end with a backslash. The
    ''' default runtime directory already ends with one.
    ''' </summary>
    Public Sub New(Optional ByVal sCLRPath As String = "", Optional ByVal sLogPath As String = "")
        If sCLRPath = "" Then
            CLRPath = System.Runtime.InteropServices.RuntimeEnvironment.GetRuntimeDirectory()
        Else
            CLRPath = sCLRPath
        End If

        If sLogPath = "" Then
            stLogPath = ShareMod.MyPath & "r_tune.log"
        Else
            stLogPath = sLogPath
        End If
        ' The version cache starts empty and is filled by the first call that parses a banner.
        iVersion = 0
        sVersion = ""
    End Sub

    ''' <summary>
    ''' Runs ngen with the given command and returns all its standard output. An unrecognised
    ''' command leaves the arguments empty, just like "".
    ''' </summary>
    Private Function CallNgen(ByVal Command As String, ByVal ApplicationPath As String) As String
        Dim dInfo As New System.Diagnostics.ProcessStartInfo()
        dInfo.FileName = CLRPath & "ngen.exe"
        dInfo.RedirectStandardInput = False
        ' Capturing the output requires UseShellExecute to be False.
        dInfo.RedirectStandardOutput = True
        dInfo.UseShellExecute = False
        dInfo.CreateNoWindow = True

        Select Case Command
            Case "add"
                If System.IO.File.Exists(ApplicationPath) Then
                    ' The path is quoted so that spaces in it survive as a single argument.
                    dInfo.Arguments = """" & ApplicationPath & """"
                Else
                    ' When the file does not exist, ngen is not run and the output is empty.
                    Return ""
                End If
            Case "delete"
                dInfo.Arguments = "/delete """ & ApplicationPath & """"
            Case "show"
                dInfo.Arguments = "/show"
            ' With no arguments, the output is used only to find the banner line for the version
            ' getters.
            Case ""
                dInfo.Arguments = ""
        End Select

        Dim dProcess As System.Diagnostics.Process = System.Diagnostics.Process.Start(dInfo)

        Dim sResult As String
        ' The output is read to the end before WaitForExit, so the child process cannot block on a
        ' full output pipe.
        sResult = dProcess.StandardOutput.ReadToEnd
        dProcess.WaitForExit()
        dProcess.Close()

        Return sResult
    End Function
    'Pass 0:正常終了 1:異常終了 2:対象アセンブリが存在しない 3:更新不要

    Private Function GetResult(ByVal sReturn As String, ByVal ApplicationPath As String) As Integer
        Dim stBuf() As String
        Dim i As Int32
        Dim iRet As Integer

        iRet = 2
        If sReturn.IndexOf("No matched entries in the cache.") >= 0 Then            'キャッシュから一致するエントリは見つかりませんでした。
            iRet = 2
        ElseIf sReturn.IndexOf("The specified assembly is not installed.") >= 0 Then
            iRet = 2
        ElseIf sReturn.IndexOf("All compilation targets are up to date.") >= 0 Then 'すべての          最新です。
            iRet = 3
        ElseIf sReturn.IndexOf("Uninstalling assembly") >= 0 Then       'アセンブリのアンインストールクエリを開始しています
            ' Splitting on CR leaves each later line starting with LF, which is why LF is removed
            ' before names are compared.
            stBuf = sReturn.Split(New Char() {ControlChars.Cr})

            'Microsoft (R) CLR Native Image Generator - Version 2.0.50727.42
            GetVersion(sReturn)

            If UBound(stBuf) >= 2 Then
                For i = 0 To UBound(stBuf)
                    If sReturn.IndexOf(ApplicationPath) >= 0 Then
                        iRet = 0
                        Exit For
                    Else
                        'アセンブリ名が異なる... R-Tuneで登録したわけではない
                    End If
                Next
            End If
        Else
            stBuf = sReturn.Split(New Char() {ControlChars.Cr})

            GetVersion(sReturn)

            If UBound(stBuf) >= 2 Then
                For i = 0 To UBound(stBuf)
                    If UBound(stBuf(i).Split(New Char() {","c})) >= 1 Then
                        If stBuf(i).Split(New Char() {","c})(0).Replace(ControlChars.Lf, "").ToLower = System.IO.Path.GetFileNameWithoutExtension(ApplicationPath).ToLower Then
                            iRet = 0
                            Exit For
                        Else
                            iRet = 1
                            Exit For
                        End If
                    End If
                Next i
            End If
        End If
        Return iRet
    End Function

    ''' <summary>
    ''' Finds the line that starts with the tool's banner, takes the version text from a fixed
    ''' character offset and splits it on dots. iVersion becomes major*100+minor, and sVersion keeps
    ''' the whole text.
    ''' </summary>
    Private Sub GetVersion(ByVal stOutput As String)
        Dim stBuf() As String
        Dim i As Int32
        Dim stHead As String
        Dim stVersions() As String

        stBuf = stOutput.Split(New Char() {ControlChars.Cr})

        With stBuf
            For i = 0 To UBound(stBuf)
                ' LF is removed because every line after the first starts with it after the CR
                ' split.
                If stBuf(i).Replace(ControlChars.Lf, "").StartsWith("Microsoft (R) CLR Native Image Generator") Then
                    stHead = stBuf(i)
                    Exit For
                End If
            Next
            ' Without the banner the version stays unread.
            If stHead Is Nothing Then Exit Sub

            ' The version is read from a fixed offset within the banner line; Trim then removes
            ' surrounding spaces and line breaks before the split.
            stHead = stHead.Substring(51, stHead.Length - 51)

            stVersions = stHead.Trim().Split(New Char() {"."c})
            ' The parts convert implicitly to numbers. For example, "2.0.50727.42" gives 2*100+0 =
            ' 200, which NgenShow compares against 200.
            iVersion = stVersions(0) * 100 + stVersions(1)
            sVersion = stHead
        End With
    End Sub

    ''' <summary>
    ''' Existing images are deleted first, and a DEL is logged only when the output does not say
    ''' that nothing was there. The add step runs unless the delete output classifies as 3,
    ''' including after code 2 when nothing was installed. The method returns True and logs an ADD
    ''' when the add output gives 0 or 1.
    ''' </summary>
    Public Function NgenInstall(ByVal ApplicationPath As String) As Boolean
        Dim ReturnStr As String
        Dim Result As Integer

        NgenInstall = False

        ' The name is wrapped in commas so only whole entries match. "System.Xml.dll" finds
        ' ",System.Xml," but "MySystem.dll" does not match ",System,".
        Dim stName As String = "," & System.IO.Path.GetFileNameWithoutExtension(ApplicationPath) & ","
        If ("," & NgenSystemFiles).IndexOf(stName) = -1 And ("," & NgenVBSystemFiles).IndexOf(stName) = -1 Then
            '対象プログラムの削除
            ReturnStr = CallNgen("delete", ApplicationPath)

            If ReturnStr.IndexOf("No matched entries in the cache.") = -1 And _
                ReturnStr.IndexOf("The specified assembly is not installed.") = -1 Then
                AddLog(STATUS_DEL, ApplicationPath)
            End If

            Result = GetResult(ReturnStr, ApplicationPath)

            If Result < 3 Then
                '対象プログラムの追加
                ReturnStr = CallNgen("add", ApplicationPath)
                Result = GetResult(ReturnStr, ApplicationPath)
                ' Code 1, where another assembly is named first, is still counted as installed.
                If Result = 0 Or Result = 1 Then
                    NgenInstall = True
                    AddLog(STATUS_ADD, ApplicationPath)
                Else
                    NgenInstall = False
                End If
            Else
                NgenInstall = False
            End If
        Else
            ' Messages are looked up by number in the shared language table.
            MsgBox(ShareMod.oLang.GetMessage(15), MsgBoxStyle.Critical, ".NET R-Tune")
        End If
    End Function

    ''' <summary>
    ''' Appends one CSV line with the time, ADD or DEL, the file name and the full path. The header
    ''' line is written only when the log did not exist before this call.
    ''' </summary>
    Private Sub AddLog(ByVal lngStatus As Int64, ByVal stPath As String)
        Dim myWriter As System.IO.StreamWriter
        ' Existence must be checked before the StreamWriter opens the file, because opening it
        ' creates the file.
        Dim bNewLog As Boolean = Not System.IO.File.Exists(stLogPath)

        ' The writer appends rather than overwrites and encodes text with code page 932.
        myWriter = New System.IO.StreamWriter(stLogPath, True, System.Text.Encoding.GetEncoding(932))

        Dim DestBuf(3) As String

        DestBuf(0) = Date.Now.ToString
        Select Case lngStatus
            Case STATUS_ADD
                DestBuf(1) = "ADD"
            Case STATUS_DEL
                ' Any other status leaves this field as Nothing, which Join writes as an empty
                ' field.
                DestBuf(1) = "DEL"
        End Select
        DestBuf(2) = System.IO.Path.GetFileName(stPath)
        DestBuf(3) = stPath

        If bNewLog Then
            myWriter.WriteLine(ShareMod.oLang.GetMessage(16))
        End If
        myWriter.WriteLine(Join(DestBuf, ","))
        myWriter.Close()
    End Sub

    ''' <summary>
    ''' Runs /show and turns each entry line into an NgenItem, skipping the first two CR segments
    ''' and the last one. It returns Nothing when no line qualifies, because retval is only sized
    ''' when an entry is added.
    ''' </summary>
    Public Function NgenShow() As NgenItem()
        Dim ReturnStr As String
        Dim aryNgenFiles() As String
        Dim i As Int32
        Dim retval() As NgenItem
        Dim iRetCount As Int32
        Dim stBuf() As String
        Dim ExpectSet As Boolean

        ReturnStr = CallNgen("show", "")
        i = 0
        iRetCount = 0

        aryNgenFiles = ReturnStr.Split(New Char() {ControlChars.Cr})

        GetVersion(ReturnStr)

        ' Before version 200, or when no banner was found and iVersion is 0, every line is taken.
        ' From 200 on, only lines after the "Native Images:" header are taken.
        If iVersion < 200 Then
            ExpectSet = True
        Else
            ExpectSet = False
        End If

        For i = 2 To UBound(aryNgenFiles) - 1
            If aryNgenFiles(i) = ControlChars.Lf & "Native Images:" Then
                ExpectSet = True
            End If
            ' A length above 1 skips blank segments, which hold only an LF.
            If ExpectSet = True And aryNgenFiles(i).Length > 1 Then     '2.0RTM系　V2.0.50727.42
                If aryNgenFiles(i) <> ControlChars.Lf & "NGEN Roots:" And aryNgenFiles(i) <> ControlChars.Lf & "Native Images:" Then
                    ' The array grows by one element for each parsed entry.
                    ReDim Preserve retval(iRetCount)

                    ' Each entry line is expected to have at least four comma parts: name,
                    ' Version=, Culture= and PublicKeyToken=.
                    stBuf = aryNgenFiles(i).Split(New Char() {","c})

                    With retval(iRetCount)
                        .FileName = stBuf(0).Replace(ControlChars.Lf, "").Trim(" "c)
                        .Version = stBuf(1).Replace("Version=", "").Trim(" "c)
                        .Culture = stBuf(2).Replace("Culture=", "").Trim(" "c)
                        ' The flags are removed from the token text and recorded separately in
                        ' Other.
                        .PublicKeyToken = stBuf(3).Replace("PublicKeyToken=", "").Replace("<debug>", "").Replace("<domain neutral>", "").Trim(" "c)

                        If stBuf(3).IndexOf("<debug>") >= 0 Then
                            retval(iRetCount).Other = "<debug>"
                        End If

                        If stBuf(3).IndexOf("<domain neutral>") >= 0 Then
                            ' The flag is appended so that both flags can appear together in
                            ' Other.
                            retval(iRetCount).Other = retval(iRetCount).Other & "<domain neutral>"
                        End If
                    End With

                    iRetCount = iRetCount + 1
                End If
            End If
        Next

        Return retval
    End Function

    ''' <summary>
    ''' Unlike NgenInstall, the whole argument is checked against the lists, so only a bare assembly
    ''' name can be refused. It returns True and logs a DEL unless the output says nothing matched,
    ''' in which case message 17 is shown.
    ''' </summary>
    Public Function NgenUninstall(ByVal ApplicationPath As String) As Boolean
        Dim ReturnStr As String

        NgenUninstall = False

        If ("," & NgenSystemFiles).IndexOf("," & ApplicationPath & ",") = -1 And ("," & NgenVBSystemFiles).IndexOf("," & ApplicationPath & ",") = -1 Then
            ReturnStr = CallNgen("delete", ApplicationPath)
            If ReturnStr.IndexOf("No matched entries in the cache.") <> -1 Then
                MsgBox(ShareMod.oLang.GetMessage(17), MsgBoxStyle.Information, ".NET R-Tune")
            ElseIf ReturnStr.IndexOf("The specified assembly is not installed.") <> -1 Then
                MsgBox(ShareMod.oLang.GetMessage(17), MsgBoxStyle.Information, ".NET R-Tune")
            Else
                NgenUninstall = True
                AddLog(STATUS_DEL, ApplicationPath)
            End If
        Else
            MsgBox(ShareMod.oLang.GetMessage(18), MsgBoxStyle.Critical, ".NET R-Tune")
        End If
    End Function

    ''' <summary>
    ''' The version is cached after the first call, which runs ngen with no arguments to read the
    ''' banner.
    ''' </summary>
    Public Function NgenGetIntVersion() As Int32
        Dim ReturnStr As String

        If iVersion <> 0 Then
            Return iVersion
        Else
            ReturnStr = CallNgen("", "")
            GetVersion(ReturnStr)
            Return iVersion
        End If

    End Function

    ''' <summary>
    ''' Uses the same caching as the integer version, with an empty string meaning not yet read.
    ''' </summary>
    Public Function NgenGetStrVersion() As String
        Dim ReturnStr As String

        If sVersion <> "" Then
            Return sVersion
        Else
            ReturnStr = CallNgen("", "")
            GetVersion(ReturnStr)
            Return sVersion
        End If

    End Function

    ''' <summary>
    ''' Holds one /show entry. Other holds "&lt;debug&gt;", "&lt;domain neutral&gt;", both, or
    ''' Nothing.
    ''' </summary>
    Structure NgenItem
        Public FileName As String
        Public Version As String
        Public Culture As String
        Public PublicKeyToken As String
        Public Other As String
    End Structure

End Class
