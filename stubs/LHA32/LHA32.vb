' Stand-in for LHA32.EXE, the Windows LHA archiver (command line of UNLHA32.DLL) that CSV_ATMN starts
' from the web root's bin/ with Process.Start and whose exit code it reads through
' ErrorMessage_Unlha32. LHA32 is not to be had here, so this small program does the real work by
' handing on to Debian's jlha-utils (`jlha`, which creates and extracts .lzh archives), for the
' commands CSV_ATMN passes:
'   LHA32.EXE "a" "-r1 -jp0 -c1 -m1 -n1" "<dir>\titan_data.lzh" "<dir>\*.*"   packs the files of <dir>
'   LHA32.EXE "e" "-a1 -r2 -jp0 -c1 -m1 -n1" "<archive>" "<dir>"               extracts into <dir>
' Paths may use "\"; the switches (-r -jp -c -m -n -a) are accepted, files are stored without their
' folder. Exit codes are the small codes CSV_ATMN knows (a process exit code holds one byte here):
' 0 done, 1 file not found, 2 archiver not installed, 4 not an LZH archive, 5 wrong command.
Imports System.IO

Module LHA32

    Function Main(ByVal args As String()) As Integer
        Dim words As New List(Of String)
        For Each a As String In args
            If a.TrimStart().StartsWith("-") Then Continue For
            If a.Trim().Trim(""""c) <> "" Then words.Add(a.Trim().Trim(""""c))
        Next
        If words.Count < 2 Then Return 5
        Dim cmd As String = words(0).ToLower()
        Dim archive As String = UnixPath(words(1))
        Try
            Select Case cmd
                Case "a", "u", "m"
                    Return Pack(archive, words.Skip(2).Select(Function(w) UnixPath(w)).ToList())
                Case "e", "x"
                    Dim dest As String = If(words.Count > 2, UnixPath(words(2)), Directory.GetCurrentDirectory())
                    Return Unpack(archive, dest)
                Case Else
                    Return 5
            End Select
        Catch ex As Exception
            Console.Error.WriteLine("LHA32: " & ex.Message)
            Return 5
        End Try
    End Function

    Private Function UnixPath(ByVal p As String) As String
        p = p.Replace("\", "/")
        While p.Contains("//")
            p = p.Replace("//", "/")
        End While
        Return p
    End Function

    ' Files named by "<dir>/<pattern>" (or plain file paths), the archive itself left out, are put
    ' into the archive under their own names.
    Private Function Pack(ByVal archive As String, ByVal specs As List(Of String)) As Integer
        Dim baseDir As String = Nothing
        Dim names As New List(Of String)
        For Each spec As String In specs
            Dim dir As String = Path.GetDirectoryName(spec)
            If dir = "" Then dir = Directory.GetCurrentDirectory()
            Dim pattern As String = Path.GetFileName(spec)
            If Directory.Exists(spec) Then dir = spec : pattern = "*"
            If Not Directory.Exists(dir) Then Return 1
            If baseDir Is Nothing Then baseDir = dir
            For Each f As String In Directory.GetFiles(dir, If(pattern = "*.*", "*", pattern))
                If Path.GetFullPath(f) = Path.GetFullPath(archive) Then Continue For
                names.Add(f)
            Next
        Next
        If names.Count = 0 OrElse baseDir Is Nothing Then Return 1
        Dim argList As New List(Of String) From {"a", Path.GetFullPath(archive)}
        argList.AddRange(names.Select(Function(f) Path.GetFileName(f)))
        Dim rc As Integer = RunJlha(argList, baseDir)
        If rc <> 0 Then Return rc
        If Not IsLzh(archive) Then Return 4
        Return 0
    End Function

    ' Every file of the archive is written into dest (overwriting), without folders.
    Private Function Unpack(ByVal archive As String, ByVal dest As String) As Integer
        If Not File.Exists(archive) Then Return 1
        If Not IsLzh(archive) Then Return 4
        Directory.CreateDirectory(dest)
        Return RunJlha(New List(Of String) From {"ef", Path.GetFullPath(archive)}, dest)
    End Function

    ' An LZH header carries its method id "-lh?-" / "-lz?-" at bytes 2 to 6.
    Private Function IsLzh(ByVal archive As String) As Boolean
        If Not File.Exists(archive) Then Return False
        Dim head(6) As Byte
        Using fs As FileStream = File.OpenRead(archive)
            If fs.Read(head, 0, 7) < 7 Then Return False
        End Using
        Dim id As String = System.Text.Encoding.ASCII.GetString(head, 2, 5)
        Return id.StartsWith("-l") AndAlso id.EndsWith("-")
    End Function

    Private Function RunJlha(ByVal argList As List(Of String), ByVal workDir As String) As Integer
        Dim psi As New ProcessStartInfo("jlha")
        psi.Arguments = String.Join(" ", argList.Select(Function(a) """" & a.Replace("""", "\""") & """"))
        psi.WorkingDirectory = workDir
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        psi.RedirectStandardError = True
        Dim p As Process
        Try
            p = Process.Start(psi)
        Catch ex As System.ComponentModel.Win32Exception
            Return 2
        End Try
        Dim outText As String = p.StandardOutput.ReadToEnd()
        Dim errText As String = p.StandardError.ReadToEnd()
        p.WaitForExit()
        Console.Out.Write(outText)
        Console.Error.Write(errText)
        If p.ExitCode <> 0 Then Return 4
        Return 0
    End Function

End Module
