' Saves the form's settings to an ini file, splits a .cupx file into a header, a picture archive
' and a waypoint archive, and joins two archives back into a .cupx with a batch copy. It also
' fetches a satellite map centred on a bounding box. SplitCupX finds its split points with
' SimpleBoyerMooreSearch, writes the pieces under TextFilePath, then extracts the waypoint archive
' and renames its points.cup. The methods share form-level fields such as MyFile, CupXName,
' response and ImageData instead of passing values, so results are read from those fields after a
' call. The button handlers hide panels, reset progress and return focus to the help button.
Imports System.Net
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.IO.Compression

Partial Public Class Form1
    Inherits Form

#Region "                                        Write Variables"


    ''' <summary>
    ''' Rewrites the settings file from scratch with one "Key = value" line per setting. CreateText
    ''' replaces any existing file and needs the CupX Tools folder to exist already. Check boxes are
    ''' written as True or False.
    ''' </summary>
    Sub WriteVariables()
        fso = CreateObject("Scripting.FileSystemObject")
        IniPath = Environ("USERPROFILE") & "\Documents\CupX Tools"
        MyDataFile = System.IO.File.CreateText(IniPath & "\CupX Tools.ini")
        ' The path label and file label are joined with no separator, so the path label text must
        ' already end with a backslash.
        MyDataFile.Writeline("CurrentCupFile = " & CupFilePathLabel.Text & CupFileLabel.Text)
        MyDataFile.Writeline("PreviousCupFile = " & PreviousCupFile)
        MyDataFile.Writeline("GoogleAPIKey = " & APILabel.Text)
        MyDataFile.Writeline("Lat1 = " & TextBoxLat1.Text)
        MyDataFile.Writeline("Lat2 = " & TextBoxLat2.Text)
        MyDataFile.Writeline("Long1 = " & TextBoxLong1.Text)
        MyDataFile.Writeline("Long2 = " & TextBoxLong2.Text)
        ' A blank zoom, image count or zoom step is filled in on the form itself before being
        ' written, so the screen and the file hold the same default.
        If ZoomTextBox1.Text = "" Then
            ZoomTextBox1.Text = "13"
        End If
        MyDataFile.Writeline("ZoomLevel = " & ZoomTextBox1.Text)
        If ImageNum.Text = "" Then
            ImageNum.Text = "1"
        End If
        MyDataFile.Writeline("NumImages = " & ImageNum.Text)
        MyDataFile.Writeline("UseBoundaries = " & CheckBox1.Checked)
        MyDataFile.Writeline("ElevationAPIActive = " & CheckBox2.Checked)
        If ZoomStepTextBox.Text = "" Then
            ZoomStepTextBox.Text = "1"
        End If
        MyDataFile.Writeline("ZoomStep = " & ZoomStepTextBox.Text)

        MyDataFile.close()

    End Sub

#End Region


#Region "                                  Split CupX File"

    Private Sub SplitCupX()

        fso = CreateObject("Scripting.FileSystemObject")
        MySearch1 = "50 4B 5 6 0 " '80 75 5 6 0
        MySearch2 = "50 4B 3 4 14 " '80 75 3 4 20

        a = Nothing

        MyFile = CupXFileLabel.Text
        ' TextFilePath is used as a folder prefix ending in a backslash: names are appended to it
        ' directly, and the backslash is trimmed off before the folder is deleted. The folder is
        ' cleared and recreated so that files from an earlier split never remain.
        If IO.Directory.Exists(TextFilePath) Then
            Try
                Kill(TextFilePath & "\*.*")
                IO.Directory.Delete(Strings.Left(TextFilePath, Len(TextFilePath) - 1), True)
            Catch
            End Try
        End If

        If Not IO.Directory.Exists(TextFilePath) Then
            IO.Directory.CreateDirectory(TextFilePath)
        End If

        ' Takes the text after the last backslash as the file name and drops its last five
        ' characters, the ".cupx".
        CupXName = Trim(Mid(MyFile, InStrRev(CupXFileLabel.Text, "\") + 1, 500))
        CupXName = Strings.Left(CupXName, Len(CupXName) - 5)  ' Remove the ".cupx" extension from the name

        MyFile3 = TextFilePath & CupXName & " Pics.zip"
        MyFile5 = TextFilePath & CupXName & " Cup.zip"

        ProgressBar1.Maximum = 1
        ProgressBar1.Maximum = 10
        ProgressBar1.Value = 5

        Dim HeaderBytes() As Byte
        Dim PicsBytes() As Byte
        Dim CupBytes() As Byte
        Dim PicsStart As Integer
        Dim CupStart As Integer
        Dim CupLength As Integer

        Dim headerToFind() As Byte = {80, 75, 5, 6, 0} '50 4B 5 6 0
        Dim headerToFind2() As Byte = {80, 75, 3, 4, 20} '50 4B 3 4 14

        Dim fileBytes As Byte() = My.Computer.FileSystem.ReadAllBytes(MyFile)

        ' An index of 1 makes the search start at the first byte of the file. A match result is
        ' the offset where the pattern begins.
        PicsZipStart = SimpleBoyerMooreSearch(fileBytes, headerToFind2, 1)
        EndRecordStart = SimpleBoyerMooreSearch(fileBytes, headerToFind, 1)
        ' Starting at EndRecordStart makes this find the first headerToFind2 after the first
        ' headerToFind, so the split point lies past the picture archive's end rather than at its start.
        CupZipStart = SimpleBoyerMooreSearch(fileBytes, headerToFind2, EndRecordStart)

        PicsStart = PicsZipStart

        CupStart = CupZipStart
        CupLength = fileBytes.Length - CupStart

        If IO.File.Exists(TextFilePath & CupXName & " CupX Header.txt") Then
            Kill(TextFilePath & CupXName & " CupX Header.txt")
        End If

        ' Bytes before the first archive are saved as a separate header file. This happens only
        ' when that archive starts past offset 1, so a file that begins with the archive gets no
        ' header file.
        If PicsZipStart > 1 Then
            ReDim HeaderBytes(PicsStart - 1)
            Array.Copy(fileBytes, HeaderBytes, PicsStart)
            MyFile6 = TextFilePath & CupXName & " CupX Header.txt"
            My.Computer.FileSystem.WriteAllBytes(MyFile6, HeaderBytes, False)
        End If

        ' Picture archive is bytes PicsStart to CupStart - 1. With PicsStart = 100 and CupStart = 5000
        ' that is 4900 bytes. The waypoint archive is the rest: an 8000-byte file gives CupLength = 3000.
        ReDim PicsBytes(CupStart - PicsStart - 1)
        ReDim CupBytes(CupLength - 1)
        Array.Copy(fileBytes, PicsStart, PicsBytes, 0, CupStart - PicsStart)
        Array.Copy(fileBytes, CupStart, CupBytes, 0, CupLength)
        My.Computer.FileSystem.WriteAllBytes(MyFile3, PicsBytes, False)
        My.Computer.FileSystem.WriteAllBytes(MyFile5, CupBytes, False)
        ProgressBar1.Value = 7

        ' Both old files are removed first. ExtractToDirectory throws if an entry's target file
        ' already exists, and Rename fails if the new name is taken.
        If IO.File.Exists(TextFilePath & CupXName & " Unpacked.cup") Then
            Kill(TextFilePath & CupXName & " Unpacked.cup")
        End If

        If IO.File.Exists(TextFilePath & "points.cup") Then
            Kill(TextFilePath & "points.cup")
        End If

        ZipFile.ExtractToDirectory(TextFilePath & CupXName & " Cup.zip", TextFilePath)
        ' The waypoint archive is expected to contain an entry named points.cup, which is renamed
        ' after the .cupx name.
        Rename(TextFilePath & "points.cup", TextFilePath & CupXName & " Unpacked.cup")
        ProgressBar1.Value = 10
    End Sub


    ''' <summary>
    ''' Search uses a skip table: index always marks where the needle's last byte lines up in the
    ''' haystack. The table is indexed by byte value. For needle {80,75,3,4,20}, the values are
    ''' skip(80)=4, skip(75)=3, skip(3)=2, skip(4)=1 and skip(20)=0, and every other byte is 5, so a
    ''' byte absent from the needle moves the window past it entirely.
    ''' </summary>
    Private Function SimpleBoyerMooreSearch(haystack() As Byte, needle() As Byte, index As Integer)

        ' Make the skip table
        Dim skip(255) As Integer
        For i As Integer = 0 To skip.Length - 1
            skip(i) = needle.Length
        Next
        For i As Integer = 0 To needle.Length - 1
            skip(needle(i)) = needle.Length - i - 1
        Next

        ' A value of 1 means "from the start" and aligns the needle at offset 0. Any other value
        ' is taken as the position of the needle's last byte, so a match may begin up to
        ' needle.Length - 1 bytes before it.
        If index = 1 Then index = needle.Length - 1

        Dim b As Byte = needle(needle.Length - 1)

        ' Search
        While index < haystack.Length
            Dim hs As Byte = haystack(index)
            ' Only when the last byte agrees is the rest compared, backwards. After a failed
            ' comparison the window moves by one, because skip(b) is 0 and would never advance.
            If haystack(index) = b Then

                ' Possible match? Try the needle backwards
                Dim found As Boolean = True
                For i As Integer = needle.Length - 2 To 0 Step -1
                    If haystack(index - needle.Length + i + 1) <> needle(i) Then found = False : Exit For
                Next

                ' Yup
                If found Then Return index - needle.Length + 1

                ' No, try again one later
                index += 1
            Else
                index += skip(hs)
            End If
        End While

        ' Fail
        Return -1
    End Function

#End Region


#Region "                              ZipFiles to make CupX file."

    ''' <summary>
    ''' Builds the .cupx by byte concatenation: the picture archive first, then the waypoint
    ''' archive, which is the order SplitCupX expects. It does this through a batch file written
    ''' beside the target file.
    ''' </summary>
    Private Sub ZipFiles(strCupxFile, strPicsZip, strCupZip)

        If IO.File.Exists(strCupxFile) Then
            IO.File.Delete(strCupxFile)
        End If

        AirportProcessing.Text = "Processing Binary File Group - Please Wait..."
        AirportProcessing.Update()

        MyFile = System.IO.File.CreateText(Strings.Left(strCupxFile, InStrRev(strCupxFile, "\")) & "CombineBinaryFiles.bat")
        MyFile.writeline("@echo off")
        ' Percent signs are doubled because cmd would otherwise expand them as variables inside
        ' the batch file.
        MyFile.writeline("copy /b " & Chr(34) & Replace(strPicsZip, "%", "%%") & Chr(34) & " + " & Chr(34) & Replace(strCupZip, "%", "%%") & Chr(34) & " " & Chr(34) & Replace(strCupxFile, "%", "%%") & Chr(34)) 'copy /b fbcmp.exe + fbcmp_header fbcmp.exe

        MyFile.CLose()
        ' Waiting on Shell means the method returns only after the copy has finished, so callers
        ' can use the new file at once.
        t = Shell("cmd.exe /c """ & Strings.Left(strCupxFile, InStrRev(strCupxFile, "\")) & "CombineBinaryFiles.bat""", AppWinStyle.Hide, True)
        AirportProcessing.Text = ""
        AirportProcessing.Update()

    End Sub
#End Region


#Region "                       Overview Map"


    ''' <summary>
    ''' A MinLat of 0 is treated as "no bounds" and nothing is done. Otherwise the map is centred on
    ''' the midpoint of the box.
    ''' </summary>
    Private Sub GetLatLongCoord(MinLat, MaxLat, MinLong, MaxLong)

        If Not MinLat = 0 Then
            SearchLat = 0
            SearchLong = 0
            SearchLat = (MaxLat + MinLat) / 2
            SearchLong = (MaxLong + MinLong) / 2

            If MinLat > MaxLat Then
                LatSpan = Math.Abs(MinLat - MaxLat)
            Else
                LatSpan = Math.Abs(MaxLat - MinLat)
            End If

            If MinLong > MaxLong Then
                LongSpan = Math.Abs(MinLong - MaxLong)
            Else
                LongSpan = Math.Abs(MaxLong - MinLong)
            End If


            ' Later checks override earlier ones, so the largest threshold exceeded decides the
            ' zoom. For example, LatSpan 30 and LongSpan 5 exceed 10 and 25 but not 50, giving
            ' zoom 4. Spans of 10 or less keep zoom 6.
            MapZoom = 6
            If LatSpan > 10 Or LongSpan > 10 Then
                MapZoom = 5
            End If
            If LatSpan > 25 Or LongSpan > 25 Then
                MapZoom = 4
            End If
            If LatSpan > 50 Or LongSpan > 50 Then
                MapZoom = 3
            End If
            If LatSpan > 70 Or LongSpan > 70 Then
                MapZoom = 2
            End If


            If IO.File.Exists(Environ("USERPROFILE") & "\CupXMapImage.jpg") Then
                Try
                    IO.File.Delete(Environ("USERPROFILE") & "\CupXMapImage.jpg")
                Catch
                    If Environ("USERNAME") = "devuser" Then
                        MsgBox("Unable to delete \CupXMapImage.jpg", MsgBoxStyle.ApplicationModal)
                    End If
                End Try
                ' The displayed image is released so the map file can be replaced and the stale
                ' map no longer shows.
                If (Not PictureBox1.Image Is Nothing) Then
                    PictureBox1.Image.Dispose()
                    PictureBox1.Image = Nothing
                    PictureBox1.Refresh()
                End If
            End If

            StyleType = "."
            ' The coordinates go into the URL, which needs a dot as the decimal separator even
            ' where the system locale writes a comma.
            SearchLat = Replace(SearchLat, ",", ".")
            SearchLong = Replace(SearchLong, ",", ".")
            If IO.File.Exists(Environ("USERPROFILE") & "\CupXMapImage.jpg") Then
                IO.File.Delete(Environ("USERPROFILE") & "\CupXMapImage.jpg")
            End If
            If SearchLat <> 0 And APILabel.Text IsNot "" Then
                b = "&markers=color:red|label:" & StyleType & "|" & SearchLat & " " & SearchLong & "&sensor = False"
                website = GoogleMapsApiSite & "/maps/api/staticmap?maptype=satellite" &
                          "&center=" & SearchLat & "," & SearchLong & "&zoom=" & MapZoom & "&size=360x360&format=jpg" & b & "&key=" & GoogleAPIKey
                ' GettingGoogleImage is relied on to set response and ImageData, which are read
                ' next. Any failure other than 404 is reported as a time-out.
                GettingGoogleImage(website)

                If response.IsSuccessStatusCode Then
                    IO.File.WriteAllBytes(Environ("USERPROFILE") & "\CupXMapImage.jpg", ImageData)
                ElseIf response.StatusCode = HttpStatusCode.NotFound Then
                    MsgBox(WPName & " Image Not Found!", MsgBoxStyle.ApplicationModal)
                Else
                    MsgBox(WPName & " Image Download Timed Out!", MsgBoxStyle.ApplicationModal)
                End If

                If IO.File.Exists(Environ("USERPROFILE") & "\CupXMapImage.jpg") Then
                    Dim stream As New System.IO.FileStream(Environ("USERPROFILE") & "\CupXMapImage.jpg", IO.FileMode.Open, IO.FileAccess.Read)
                    ' Copying into a new Bitmap keeps the picture usable after the stream closes,
                    ' so the file is not held open and can be deleted on the next call.
                    PictureBox1.Image = New Bitmap(System.Drawing.Image.FromStream(stream))
                    stream.Close()
                    PictureBox1.Tag = "CupXMapImage"
                    PictureBox1.Refresh()
                End If

            End If
        End If

    End Sub


#End Region


#Region "                                         Help Buttons"

    Private Sub HelpButton1_Click(sender As Object, e As EventArgs) Handles HelpButton1.Click

        JBExternalProcess = My.Application.Info.DirectoryPath & "\Resources\Help for CupX Tools.html"
        RunExternalProcess(JBExternalProcess)

    End Sub

#End Region

#Region "                              External Process and Results"


    Public Sub RunExternalProcess(JBExternalProcess)
        'This routine is a bypass of use of the shell command 
        Dim MyProcess = New Process
        MyProcess.StartInfo.FileName = JBExternalProcess
        ' Shell execution opens the HTML page with its associated program. Without it, the file
        ' would be run as an executable.
        MyProcess.StartInfo.UseShellExecute = True
        MyProcess.Start()
    End Sub


    ''' <summary>
    ''' Shows the outcome text on the result button and moves focus away from it.
    ''' </summary>
    Public Sub FinishedProcess(ByVal ResultText)
        ResultButton.Text = ResultText
        ResultButton.Visible = True
        HelpButton1.Select()

    End Sub
#End Region


#Region "                      OK, Cancel Buttons"

    ''' <summary>
    ''' Hides all panels and resets progress, but keeps the chosen CupX file.
    ''' </summary>
    Private Sub OkButton_Click(sender As Object, e As EventArgs) Handles OkButton.Click, Button1.Click
        MakeAllInvisible()

        ProgressBar1.Value = 0
        HelpButton1.Select()
    End Sub

    ''' <summary>
    ''' Like OK, but also forgets the chosen CupX file and restores the button's prompt so a new
    ''' file must be picked.
    ''' </summary>
    Private Sub CancelButton1_Click(sender As Object, e As EventArgs) Handles CancelButton1.Click, Button3.Click

        UnzipBtn.Text = "Choose CupX File Name First"
        CupXFileLabel.Text = ""
        MakeAllInvisible()

        ProgressBar1.Value = 0
        CupXFileLabel.Text = ""

        HelpButton1.Select()
    End Sub

#End Region

End Class
