' Stand-in for Windows' cmd.exe, which Mono cannot start a .bat file without.
' It runs "cmd.exe /c <batch file>" for the batches CupX Tools writes: it skips "@echo off" and carries
' out each line copy /b "A" + "B" [+ "C"] "D" by joining the files byte for byte into D.

Module Cmd

    Function Main(args As String()) As Integer
        If args.Length < 2 OrElse args(0).ToLowerInvariant() <> "/c" Then
            Console.Error.WriteLine("usage: cmd.exe /c <batch file>")
            Return 1
        End If
        For Each line In File.ReadAllLines(LocalPath(args(1)))
            Dim command = line.Trim()
            If command = "" OrElse command.ToLowerInvariant() = "@echo off" Then Continue For
            If Not command.ToLowerInvariant().StartsWith("copy /b ") Then
                Console.Error.WriteLine("not supported: " & command)
                Return 1
            End If
            Dim names = Regex.Matches(command, """([^""]*)""").Cast(Of Match)().Select(Function(m) LocalPath(m.Groups(1).Value.Replace("%%", "%"))).ToList()
            Using target As New FileStream(names.Last(), FileMode.Create)
                For Each source In names.Take(names.Count - 1)
                    Using input = File.OpenRead(source)
                        input.CopyTo(target)
                    End Using
                Next
            End Using
            Console.WriteLine("        1 file(s) copied.")
        Next
        Return 0
    End Function

    Private Function LocalPath(path As String) As String
        Return path.Trim(""""c).Replace("\"c, IO.Path.DirectorySeparatorChar)
    End Function
End Module
