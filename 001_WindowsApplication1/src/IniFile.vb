Imports System.IO

''' <summary>
''' Reads and writes a plain INI text file: a "[section]" line, then that section's "key=value"
''' lines. Sections and keys are matched without regard to case.
''' </summary>
Public Class IniFile

    ''' <summary>
    ''' Returns stDefault when the file, the section or the key is missing.
    ''' </summary>
    Public Shared Function Load(ByVal stPath As String, ByVal stSection As String, ByVal stKey As String, ByVal stDefault As String) As String
        Dim stLines As List(Of String) = ReadLines(stPath)
        Dim iLine As Integer = FindKey(stLines, stSection, stKey)

        If iLine < 0 Then
            Return stDefault
        End If
        Return stLines(iLine).Substring(stLines(iLine).IndexOf("="c) + 1)
    End Function

    Public Shared Function LoadInt(ByVal stPath As String, ByVal stSection As String, ByVal stKey As String, ByVal iDefault As Integer) As Integer
        Dim iValue As Integer

        If Integer.TryParse(Load(stPath, stSection, stKey, ""), iValue) Then
            Return iValue
        End If
        Return iDefault
    End Function

    ''' <summary>
    ''' Creates the file, the section or the key as needed and keeps the other lines. stAttribute
    ''' names the FileAttributes member that the file is given after the write.
    ''' </summary>
    Public Shared Sub Write(ByVal stPath As String, ByVal stSection As String, ByVal stKey As String, ByVal stValue As String, Optional ByVal stAttribute As String = "")
        Dim stLines As List(Of String) = ReadLines(stPath)
        Dim iLine As Integer = FindKey(stLines, stSection, stKey)

        If iLine >= 0 Then
            stLines(iLine) = stKey & "=" & stValue
        Else
            iLine = stLines.FindIndex(Function(s) IsSection(s, stSection))
            If iLine < 0 Then
                stLines.Add("[" & stSection & "]")
                iLine = stLines.Count - 1
            End If
            ' The new key goes at the end of its section, before the next section line.
            iLine = iLine + 1
            Do While iLine < stLines.Count AndAlso Not stLines(iLine).Trim.StartsWith("[")
                iLine = iLine + 1
            Loop
            stLines.Insert(iLine, stKey & "=" & stValue)
        End If
        File.WriteAllLines(stPath, stLines.ToArray)

        If stAttribute <> "" Then
            File.SetAttributes(stPath, CType([Enum].Parse(GetType(FileAttributes), stAttribute), FileAttributes))
        End If
    End Sub

    Private Shared Function ReadLines(ByVal stPath As String) As List(Of String)
        If File.Exists(stPath) Then
            Return New List(Of String)(File.ReadAllLines(stPath))
        End If
        Return New List(Of String)
    End Function

    Private Shared Function IsSection(ByVal stLine As String, ByVal stSection As String) As Boolean
        Return String.Equals(stLine.Trim, "[" & stSection & "]", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Returns the index of the key's line within its section, or -1.
    ''' </summary>
    Private Shared Function FindKey(ByVal stLines As List(Of String), ByVal stSection As String, ByVal stKey As String) As Integer
        Dim i As Integer
        Dim bInSection As Boolean = False

        For i = 0 To stLines.Count - 1
            If stLines(i).Trim.StartsWith("[") Then
                bInSection = IsSection(stLines(i), stSection)
            ElseIf bInSection And stLines(i).IndexOf("="c) >= 0 Then
                If String.Equals(stLines(i).Substring(0, stLines(i).IndexOf("="c)).Trim, stKey, StringComparison.OrdinalIgnoreCase) Then
                    Return i
                End If
            End If
        Next
        Return -1
    End Function

End Class
