''' <summary>
''' Holds the messages of one language file. The file has one message a line, and the line number,
''' counted from 0, is the index that GetMessage takes.
''' </summary>
Public Class clsLanguage

    Private stLanguage As String = ""
    Private stLangFilePath As String = ""
    Private stMessages() As String = New String() {}

    Public Sub SetLangFilePath(ByVal sLanguage As String, ByVal sLangFilePath As String)
        stLanguage = sLanguage
        stLangFilePath = sLangFilePath
    End Sub

    Public Sub LoadLangFile()
        stMessages = System.IO.File.ReadAllLines(stLangFilePath, System.Text.Encoding.UTF8)
    End Sub

    Public Function GetLanguage() As String
        Return stLanguage
    End Function

    Public Function GetMessage(ByVal index As Integer) As String
        Return stMessages(index)
    End Function

End Class
