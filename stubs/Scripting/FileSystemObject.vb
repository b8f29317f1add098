' Stand-in for the Windows COM object Scripting.FileSystemObject, which Mono does not have.
' CreateObject("Scripting.FileSystemObject") finds this class by its ProgId in the program's folder.
' It holds only the members that CupX Tools calls.

<ProgId("Scripting.FileSystemObject")>
Public Class FileSystemObject

    Public Function GetFolder(path As String) As Folder
        Return New Folder(path)
    End Function

    ''' <summary>Opens a file for reading (iomode 1, the only mode the program uses); create makes a missing file empty.</summary>
    Public Function OpenTextFile(path As String, Optional iomode As Integer = 1, Optional create As Boolean = False) As TextStream
        If create AndAlso Not File.Exists(path) Then File.WriteAllText(path, "")
        Return New TextStream(New StreamReader(path))
    End Function

    Public Function CreateTextFile(path As String, Optional overwrite As Boolean = True) As TextStream
        Dim writer As New StreamWriter(New FileStream(path, If(overwrite, FileMode.Create, FileMode.CreateNew), FileAccess.Write, FileShare.ReadWrite))
        ' Each line reaches the file at once, as with the COM object.
        writer.AutoFlush = True
        Return New TextStream(writer)
    End Function

    Public Function FileExists(path As String) As Boolean
        Return File.Exists(path)
    End Function

    Public Function GetExtensionName(path As String) As String
        Return IO.Path.GetExtension(path).TrimStart("."c)
    End Function

    Public Sub CopyFile(source As String, destination As String, Optional overwrite As Boolean = True)
        File.Copy(source, destination, overwrite)
    End Sub
End Class

Public Class Folder
    Private ReadOnly folderPath As String

    Public Sub New(path As String)
        If Not Directory.Exists(path) Then Throw New DirectoryNotFoundException(path)
        folderPath = path
    End Sub

    ''' <summary>The files of the folder, in name order.</summary>
    Public ReadOnly Property Files As List(Of FileItem)
        Get
            Dim names = Directory.GetFiles(folderPath).Select(Function(p) IO.Path.GetFileName(p)).ToList()
            names.Sort(StringComparer.OrdinalIgnoreCase)
            Return names.Select(Function(n) New FileItem(n)).ToList()
        End Get
    End Property
End Class

Public Class FileItem
    Public ReadOnly Property Name As String

    Public Sub New(name As String)
        Me.Name = name
    End Sub
End Class

Public Class TextStream
    Private ReadOnly reader As StreamReader
    Private ReadOnly writer As StreamWriter

    Public Sub New(reader As StreamReader)
        Me.reader = reader
    End Sub

    Public Sub New(writer As StreamWriter)
        Me.writer = writer
    End Sub

    Public ReadOnly Property AtEndOfStream As Boolean
        Get
            Return reader.Peek() < 0
        End Get
    End Property

    Public Function ReadLine() As String
        Return reader.ReadLine()
    End Function

    Public Sub WriteLine(Optional text As String = "")
        writer.WriteLine(text)
    End Sub

    Public Sub Close()
        If reader IsNot Nothing Then reader.Close()
        If writer IsNot Nothing Then writer.Close()
    End Sub
End Class
