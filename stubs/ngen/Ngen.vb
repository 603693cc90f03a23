' Stand-in for the .NET native image generator, ngen.exe, which this machine does not have. It
' compiles nothing: it keeps a list of the assemblies it was given (its native image cache) in a
' plain file under %windir%, one file for each framework version, and prints what the callers in
' this project read from the real tool. Every line ends in CrLf, since the callers split on Cr.
Imports System.Reflection

Module Ngen

    ' Each cache line holds the full path, the assembly's identity and the file's write time, split
    ' by tabs.
    Private CachePath As String
    Private OldFormat As Boolean

    Sub Main(ByVal args() As String)
        Dim stVersion As String
        Dim stExePath As String = Assembly.GetExecutingAssembly.Location

        Console.Out.NewLine = vbCrLf
        ' The version comes from the framework folder it is installed in, else from the runtime.
        If stExePath.IndexOf("v1.1.4322") <> -1 Then
            stVersion = "1.1.4322.0"
        ElseIf stExePath.IndexOf("v2.0.50727") <> -1 Then
            stVersion = "2.0.50727.0"
        Else
            stVersion = Environment.Version.ToString
        End If
        Dim v As New Version(stVersion)
        OldFormat = v.Major < 2
        CachePath = Path.Combine(Environment.GetEnvironmentVariable("windir"), "assembly", "NativeImages_v" & v.Major & "." & v.Minor & "." & v.Build & ".txt")

        Console.WriteLine("Microsoft (R) CLR Native Image Generator - Version " & stVersion)
        Console.WriteLine("Stand-in of this project: it records assemblies and makes no native code.")

        Dim entries As List(Of String()) = ReadCache()
        If args.Length = 0 Then
            Console.WriteLine("Usage: ngen [""path"" | /delete ""path or name"" | /show | update]")
        ElseIf args(0).ToLower = "/show" Then
            Show(entries)
        ElseIf args(0).ToLower = "/delete" And args.Length > 1 Then
            Delete(entries, args(1))
        ElseIf args(0).ToLower = "update" Then
            Update(entries)
        Else
            Add(entries, args(0))
        End If
    End Sub

    Private Sub Add(ByVal entries As List(Of String()), ByVal stPath As String)
        Dim entry() As String

        Try
            entry = Record(Path.GetFullPath(stPath))
        Catch ex As Exception
            Console.WriteLine("Error: the file is not an assembly.")
            Exit Sub
        End Try
        entries.RemoveAll(Function(e) SamePath(e(0), entry(0)))
        entries.Add(entry)
        WriteCache(entries)
        Console.WriteLine(entry(1))
    End Sub

    ''' <summary>
    ''' Removes every entry whose path or simple name is the one given.
    ''' </summary>
    Private Sub Delete(ByVal entries As List(Of String()), ByVal stTarget As String)
        Dim stFullPath As String = Path.GetFullPath(stTarget)
        Dim gone As List(Of String()) = entries.FindAll(Function(e) SamePath(e(0), stFullPath) Or _
                                                            String.Equals(e(1).Split(","c)(0), stTarget, StringComparison.OrdinalIgnoreCase))

        If gone.Count = 0 Then
            If OldFormat Then
                Console.WriteLine("No matched entries in the cache.")
            Else
                Console.WriteLine("The specified assembly is not installed.")
            End If
            Exit Sub
        End If
        For Each entry As String() In gone
            entries.Remove(entry)
            Console.WriteLine("Uninstalling assembly " & entry(1))
        Next
        WriteCache(entries)
    End Sub

    Private Sub Show(ByVal entries As List(Of String()))
        If Not OldFormat Then
            Console.WriteLine()
            Console.WriteLine("NGEN Roots:")
            Console.WriteLine()
            For Each entry As String() In entries
                Console.WriteLine(entry(0))
            Next
            Console.WriteLine()
            Console.WriteLine("Native Images:")
            Console.WriteLine()
        End If
        For Each entry As String() In entries
            Console.WriteLine(entry(1))
        Next
    End Sub

    ''' <summary>
    ''' Records again each entry whose file changed, and drops those whose file went or is no
    ''' longer an assembly.
    ''' </summary>
    Private Sub Update(ByVal entries As List(Of String()))
        Dim bChanged As Boolean = False

        For Each entry As String() In entries.ToArray
            If Not File.Exists(entry(0)) Then
                entries.Remove(entry)
                Console.WriteLine("Removed (the file is gone): " & entry(1))
                bChanged = True
            ElseIf File.GetLastWriteTimeUtc(entry(0)).Ticks.ToString <> entry(2) Then
                Try
                    Dim renewed() As String = Record(entry(0))
                    entries(entries.IndexOf(entry)) = renewed
                    Console.WriteLine("Compiled again: " & renewed(1))
                Catch ex As Exception
                    entries.Remove(entry)
                    Console.WriteLine("Removed (no longer an assembly): " & entry(1))
                End Try
                bChanged = True
            End If
        Next
        If bChanged Then
            WriteCache(entries)
        Else
            Console.WriteLine("All compilation targets are up to date.")
        End If
    End Sub

    Private Function Record(ByVal stFullPath As String) As String()
        Return New String() {stFullPath, AssemblyName.GetAssemblyName(stFullPath).FullName, File.GetLastWriteTimeUtc(stFullPath).Ticks.ToString}
    End Function

    Private Function SamePath(ByVal stPath1 As String, ByVal stPath2 As String) As Boolean
        Return String.Equals(stPath1, stPath2, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' A new cache holds the runtime's own mscorlib, as a framework's cache always does.
    ''' </summary>
    Private Function ReadCache() As List(Of String())
        Dim entries As New List(Of String())

        If File.Exists(CachePath) Then
            For Each stLine As String In File.ReadAllLines(CachePath)
                If stLine <> "" Then entries.Add(stLine.Split(ControlChars.Tab))
            Next
        Else
            entries.Add(Record(GetType(Object).Assembly.Location))
        End If
        Return entries
    End Function

    Private Sub WriteCache(ByVal entries As List(Of String()))
        Directory.CreateDirectory(Path.GetDirectoryName(CachePath))
        File.WriteAllLines(CachePath, entries.ConvertAll(Function(e) String.Join(ControlChars.Tab, e)).ToArray)
    End Sub

End Module
