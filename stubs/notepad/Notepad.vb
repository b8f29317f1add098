' Stand-in for Windows' Notepad: it prints the file it was asked to open and exits at once,
' as a user who closes Notepad without changes.

Module Notepad

    Function Main(args As String()) As Integer
        If args.Length = 0 Then Return 0
        Dim path = String.Join(" ", args).Trim(""""c).Replace("\"c, IO.Path.DirectorySeparatorChar)
        Console.WriteLine("notepad: " & path)
        If File.Exists(path) Then Console.WriteLine(File.ReadAllText(path))
        Return 0
    End Function
End Module
