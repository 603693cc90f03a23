' Shared application constants plus two values set once by the module's constructor: the
' executable's folder, and a version string made from the fixed major and minor parts and the
' assembly's build and revision.
Imports System.IO

Module ShareMod
    '最小単位定数定義(値をかえるときはご用心!)
    Public Const AppName As String = "FastStart"
    Public AppVersion
    Public Const AppMajorVer As String = "1"
    Public Const AppMinorVer As String = "2"

    'フォームまたはモジュールローカル変数定義
    Public MyPath As String

    Sub New()
        '====================================================
        '     AppVersion文字列を生成してます
        '====================================================
        Dim myFile As New FileInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)
        MyPath = myFile.DirectoryName
        ' The trailing backslash lets callers add file names directly.
        If Strings.Right(MyPath, 1) <> "\" Then MyPath = MyPath & "\"

        With System.Reflection.Assembly.GetExecutingAssembly.GetName.Version
            AppVersion = AppMajorVer & "." & AppMinorVer & "." & .Build & "." & .Revision
        End With
    End Sub

End Module
