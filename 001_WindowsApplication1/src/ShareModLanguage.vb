''' <summary>
''' The members of ShareMod that only this program uses. MyPath stands in FastStart's ShareMod.vb,
''' which is compiled into this program too.
''' </summary>
Partial Module ShareMod

    '言語ファイルのメッセージ
    Public oLang As New clsLanguage

    ''' <summary>
    ''' A property, not a field: a field initializer would run before Sub New sets MyPath.
    ''' </summary>
    Public ReadOnly Property IniFilePath() As String
        Get
            Return MyPath & "dotNET_R-Tune.ini"
        End Get
    End Property

End Module
