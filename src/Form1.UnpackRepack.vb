' Handles the form's unpack and repack buttons. Unpacking splits a chosen .cupx, puts its unpacked
' data in an "Unpacked Data" folder beside it, and points the cup-file labels at the new "
' Unpacked.cup". Repacking joins an optional " CupX Header.txt", the " Pics.zip" and the "
' Cup.zip" into a " Re-Zipped.cupx" by writing a batch file and running it through cmd.exe. Each
' entry point first checks the API key and calls APICheck instead of proceeding when it fails.
' Button captions act as mode flags: one handler sets UnzipBtn to "Add Extra Images" or ReZipB1 to
' "REPACK CupX File", and another handler compares against that text.
Partial Class Form1
    Inherits System.Windows.Forms.Form

    Private FinishedUnpacking As Object
    Private Lat1 As Object
    Private Long1 As Object
    Private Lat2 As Object
    Private Long2 As Object
    Private NamibiaRun As Object
    Private GoogleImageRun As Object
    Private NumberOfLines As Object
    Private FileName As Object
    Private GoogleAPIKey As Object
    Private CurrentCupFile As Object
    Private TextFilePath As Object
    Private n As Object
    Private MyFile As Object
    Private strPicsZip As Object
    Private ReadOnly r As Object
    Private CupXName As Object
    Private strCupZip As Object
    Private strHeaderZip As Object
    Private ReZipFile As Object
    Private LastCupXFile As Object
    Private ChangingCupFiles As Object

    Private Sub SelectUnzipBtn_Click(sender As Object, e As EventArgs) Handles SelectUnzipBtn.Click
        ' Len of a key that was never set is 0, so a missing key fails the 30-character test just
        ' as a short one does.
        If APILabel.Text Is "" Or Len(GoogleAPIKey) < 30 Then
            APICheck()
            Exit Sub
        End If
        If OpenCUPXFile.ShowDialog() <> DialogResult.Cancel Then
            CupXFileLabel.Text = Trim(OpenCUPXFile.FileName)
            LastCupXFile = OpenCUPXFile.FileName
            ' The folder is the chosen file's folder plus "Unpacked Data\". InStrRev finds the
            ' last "\", so "C:\Cups\Area.cupx" gives "C:\Cups\Unpacked Data\".
            TextFilePath = Trim(Strings.Left(CupXFileLabel.Text, InStrRev(CupXFileLabel.Text, "\")) & "Unpacked Data\")
            SplitCupX()
            ' The current cup path is saved here and restored after CorrectFrequencies, which runs
            ' while CurrentCupFile temporarily names the unpacked file.
            OriginalData(0, 0) = CurrentCupFile
            ' Dropping 5 characters removes ".cupx", so "C:\Cups\Area.cupx" becomes "C:\Cups\Area
            ' Unpacked.cup".
            CurrentCupFile = Strings.Left(LastCupXFile, Len(LastCupXFile) - 5) & " Unpacked.cup"
            FixHeader = 1
            FinishedUnpacking = 1
            ChangingCupFiles = 0
            CorrectFrequencies()
            FinishedUnpacking = 1
            CurrentCupFile = OriginalData(0, 0)
            ResultText = "Finished Unpacking " & vbCrLf & vbCrLf & CupXName & "Unpacked.cupx" & vbCrLf & "to" & vbCrLf & CupXName & " Cup.zip" & vbCrLf & "and" & vbCrLf & CupXName & " Pics.zip" & vbCrLf & vbCrLf & CupXName & " Unpacked.cup has also been created." & vbCrLf & vbCrLf & "The UNPACKED data has been created in the " & vbCrLf & vbCrLf & TextFilePath & vbCrLf & vbCrLf & " folder to preserve your current data." & vbCrLf & vbCrLf & "If you would like to add new Waypoints, Google Maps Images, or additional Custom Images to the CupX file, please read the MANUALLY CREATING AND PROTECTING IMAGES for Inclusion in a CupX File section in the HELP Manual by clicking on the HELP button after closing this window." & vbCrLf & vbCrLf
            ' The labels now name the unpacked cup file in the Unpacked Data folder, and
            ' CurrentCupFile is rebuilt from them before CheckFileHeader reads it.
            CupFileLabel.Text = CupXName & " Unpacked.cup"
            CupFilePathLabel.Text = TextFilePath
            CurrentCupFile = CupFilePathLabel.Text & CupFileLabel.Text
            CheckFileHeader()
            UnzipBtn.Text = "Add Extra Images"
            ProgressBar1.Refresh()
            ' FinishedUnpacking was set to 1 just above, so the result panel is skipped only when
            ' a later call such as CheckFileHeader leaves it at 3.
            If FinishedUnpacking <> 3 Then
                ResultButton.Location = New Point(CInt(Width * 0.1), CInt(Height * 0.16))
                ResultButton.Width = CInt(Width * 0.75)
                ResultButton.Height = CInt(Height * 0.45)
                ResultButton.Visible = True
                ResultButton.BringToFront()
                ' Clearing the dialog's file name means the next unpack starts without the
                ' previous selection.
                OpenCUPXFile.FileName = ""
                ' The OK button sits inside the panel's lower-right corner: 80 pixels left of the
                ' panel's right edge, and 14 pixels above its bottom edge plus the button's own
                ' height.
                OkButton.Location = New Point(CInt(Width * 0.1 + ResultButton.Width - 80), ResultButton.Bottom - (OkButton.Height + 14))
                OkButton.Visible = True
                OkButton.BringToFront()
                FinishedProcess(ResultText)
                OkButton.Select()
            End If
        End If
    End Sub

    Private Sub RezipBtn_Click(sender As Object, e As EventArgs) Handles RezipBtn.Click
        If APILabel.Text Is "" Or Len(GoogleAPIKey) < 30 Then
            APICheck()
            Exit Sub
        End If
        If OpenForRezip.ShowDialog() <> DialogResult.Cancel Then
            CupXFileLabel.Text = OpenForRezip.FileName
            ' Only the text after the last "\" is kept here, with 500 as the maximum length.
            ' UnzipCupX later rebuilds CupXName from the full label path when the name ends in
            ' "Cup.zip" or "Pics.zip".
            CupXName = Trim(Mid(CupXFileLabel.Text, InStrRev(CupXFileLabel.Text, "\") + 1, 500))
            ReZipFile = OpenForRezip.FileName
            ' This caption is the flag that UnzipCupX tests to choose the repack branch.
            ReZipB1.Text = "REPACK CupX File"
            OpenForRezip.FileName = ""
            UnzipCupX()
        End If
    End Sub

    Private Sub ReZipB1_Click(sender As Object, e As EventArgs) Handles ReZipB1.Click
    End Sub

    ''' <summary>
    ''' The code splits paths at "\", so a chosen file's "/" separators (Mono's dialogs) become "\".
    ''' </summary>
    Private Sub FileDialog_FileOk(sender As Object, e As ComponentModel.CancelEventArgs) Handles OpenCupFile.FileOk, OpenCUPXFile.FileOk, OpenForRezip.FileOk
        sender.FileName = Replace(sender.FileName, "/", "\")
    End Sub

    ''' <summary>
    ''' In a batch file cmd treats % as the start of a variable, and %% yields a literal %. For
    ''' example, "50% Area Cup.zip" is written as "50%% Area Cup.zip".
    ''' </summary>
    Private Shared Function EscapeForBatch(value As Object) As String
        Return Replace(CStr(value), "%", "%%")
    End Function

    Private Sub UnzipCupX()
        If APILabel.Text Is "" Or Len(GoogleAPIKey) < 30 Then
            APICheck()
            Exit Sub
        End If
        If CupXFileLabel.Text Is "" Then
            OkButton.Visible = True
            ResultText = "Sorry, please select a .cupX file first before proceeding!"
            ResultButton.TextAlign = ContentAlignment.MiddleLeft
            ResultButton.Location = New Point(CInt(Width * 0.2), CInt(Height * 0.3))
            ResultButton.Width = CInt(Width * 0.6)
            ResultButton.Height = CInt(Height * 0.1)
            ResultButton.Visible = True
            ResultButton.BringToFront()
            OkButton.Location = New Point(CInt(Width * 0.2 + ResultButton.Width - 80), ResultButton.Bottom - (OkButton.Height + 14))
            OkButton.Visible = True
            OkButton.BringToFront()
            FinishedProcess(ResultText)
            OkButton.Select()
            Exit Sub
        End If
        ' The repack branch runs only after RezipBtn_Click has set this caption. Any other caption
        ' drops to the end of the method, which only resets the caption.
        If ReZipB1.Text Is "REPACK CupX File" Then
            ReZipFile = CupXFileLabel.Text
            ProgressBar1.Maximum = 10
            ProgressBar1.Value = 1
            ' The cut is one character longer than the suffix so the space before it goes too:
            ' "C:\Cups\Area Cup.zip" gives "C:\Cups\Area". If neither suffix matches, CupXName
            ' keeps its earlier value.
            If Strings.Right(ReZipFile, 7) = "Cup.zip" Then
                CupXName = Strings.Left(ReZipFile, Len(ReZipFile) - 8)
            End If
            If Strings.Right(ReZipFile, 8) = "Pics.zip" Then
                CupXName = Strings.Left(ReZipFile, Len(ReZipFile) - 9)
            End If
            ' a holds only the bare name and is then expanded into the file list shown in the
            ' finish message.
            a = Mid(CupXName, InStrRev(CupXName, "\") + 1, 500)
            a = a & " Pics.zip" & vbCrLf & "and" & vbCrLf & a & " Cup.zip" & vbCrLf & "to" & vbCrLf & a & " Re-Zipped.cupx"
            ' All three input names and the output name come from the same base path, so the parts
            ' must sit side by side with these exact suffixes.
            strPicsZip = CupXName & " Pics.zip"
            strCupZip = CupXName & " Cup.zip"
            strHeaderZip = CupXName & " CupX Header.txt"
            CupXName = CupXName & " Re-Zipped.cupx"
            ProgressBar1.Value = 5
            ' When a header text file exists, it is placed first in the joined output, ahead of
            ' the Pics and Cup zips.
            If IO.File.Exists(strHeaderZip) Then
                AirportProcessing.Text = "Processing Combined Binary File Group - Please Wait..."
                AirportProcessing.Update()
                ProgressBar1.Value = 8
                ' The batch file is written into the output's folder, overwriting any earlier
                ' CombineBinaryFiles.bat there.
                MyFile = IO.File.CreateText(Strings.Left(CupXName, InStrRev(CupXName, "\")) & "CombineBinaryFiles.bat")
                MyFile.writeline("@echo off")
                ' copy /b joins the files byte for byte in the order listed. Every path is quoted
                ' so that spaces survive.
                MyFile.writeline("copy /b """ & EscapeForBatch(strHeaderZip) & Chr(34) & " + " & Chr(34) & EscapeForBatch(strPicsZip) & Chr(34) & " + " & Chr(34) & EscapeForBatch(strCupZip) & Chr(34) & " " & Chr(34) & EscapeForBatch(CupXName) & Chr(34))
                MyFile.CLose()
                ' Wait=True with a timeout of -1 blocks until cmd exits, so the finish message
                ' below appears only after the copy has ended.
                t = Shell("cmd.exe /c """ & Strings.Left(CupXName, InStrRev(CupXName, "\")) & "CombineBinaryFiles.bat""", AppWinStyle.Hide, True, -1)
            Else
                AirportProcessing.Text = "Processing Binary File Group - Please Wait..."
                AirportProcessing.Update()
                MyFile = IO.File.CreateText(Strings.Left(CupXName, InStrRev(CupXName, "\")) & "CombineBinaryFiles.bat")
                MyFile.writeline("@echo off")
                MyFile.writeline("copy /b """ & EscapeForBatch(strPicsZip) & Chr(34) & " + " & Chr(34) & EscapeForBatch(strCupZip) & Chr(34) & " " & Chr(34) & EscapeForBatch(CupXName) & Chr(34))
                MyFile.CLose()
                t = Shell("cmd.exe /c """ & Strings.Left(CupXName, InStrRev(CupXName, "\")) & "CombineBinaryFiles.bat""", AppWinStyle.Hide, True, -1)
            End If
            AirportProcessing.Text = ""
            AirportProcessing.Update()
            ProgressBar1.Value = 10
            ' Resetting the caption and, further down, the label means the next call cannot repack
            ' again without a new file choice.
            ReZipB1.Text = "Choose Zip File Name First"
            ProgressBar1.Refresh()
            ResultText = "Finished Re-Packing" & vbCrLf & vbCrLf & a & vbCrLf & vbCrLf
            ResultButton.TextAlign = ContentAlignment.MiddleLeft
            ResultButton.Location = New Point(CInt(Width * 0.2), CInt(Height * 0.3))
            ResultButton.Width = CInt(Width * 0.6)
            ResultButton.Height = CInt(Height * 0.1)
            ResultButton.Visible = True
            ResultButton.BringToFront()
            OkButton.Location = New Point(CInt(Width * 0.2 + ResultButton.Width - 80), ResultButton.Bottom - (OkButton.Height + 14))
            OkButton.Visible = True
            OkButton.BringToFront()
            FinishedProcess(ResultText)
            HelpButton1.Select()
            CupXFileLabel.Text = ""
            Exit Sub
        End If
        ReZipB1.Text = "Choose Zip File Name First"
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Fixing the culture to en-US makes number formatting and parsing use "." as the decimal
        ' point whatever the system locale is.
        Application.CurrentCulture = New Globalization.CultureInfo("EN-US")
        MakeAllInvisible()
        ProgressBar1.Value = 0
        CupXVersionCurrent = Trim(My.Resources.Version)
        SetVariables()
    End Sub

    Private Sub UnzipBtn_Click(sender As Object, e As EventArgs) Handles UnzipBtn.Click
        If APILabel.Text Is "" Or Len(GoogleAPIKey) < 30 Then
            APICheck()
            Exit Sub
        End If
        If CupXFileLabel.Text Is "" Then
            ResultText = "Sorry, please select a .cupX file first before proceeding!"
            ResultButton.TextAlign = ContentAlignment.MiddleLeft
            ResultButton.Location = New Point(CInt(Width * 0.2), CInt(Height * 0.3))
            ResultButton.Width = CInt(Width * 0.6)
            ResultButton.Height = CInt(Height * 0.25)
            ResultButton.Visible = True
            ResultButton.BringToFront()
            OkButton.Location = New Point(CInt(Width * 0.2 + ResultButton.Width - 80), ResultButton.Bottom - (OkButton.Height + 14))
            OkButton.Visible = True
            OkButton.BringToFront()
            FinishedProcess(ResultText)
            OkButton.Select()
            Exit Sub
        End If
        ' This caption is set only after a successful unpack. In this mode the handler only shows
        ' the instructions with OKButton2 and CancelButton1, then exits.
        If UnzipBtn.Text Is "Add Extra Images" Then
            OkButton.Visible = False
            ' OKButton2 is placed at fixed coordinates, unlike the OK button, which is positioned
            ' relative to the form size.
            OKButton2.Location = New Point(643, 328)
            OKButton2.Visible = True
            Me.Refresh()
            CancelButton1.Visible = True
            HelpButton1.Select()
            ' This is the unpacked file's folder, whose Protected Images the run reads.
            TextFilePath = CupFilePathLabel.Text
            ResultText = "This routine will ADD Google Images if they are missing and/or include any CUSTOM IMAGES that you have added to the " & TextFilePath & "Protected Images folder" & vbCrLf & vbCrLf & "Any images from the OLD CupX file will be PRESERVED in the new CupX file, and your original file will not be changed in any way." & vbCrLf & vbCrLf & "Clicking OK will open your just unpacked file " & vbCrLf & CupFilePathLabel.Text & CupFileLabel.Text & " for editing, so you can add any new image names to the waypoint file. Please remember to separate images with a ; " & vbCrLf & vbCrLf & "MAKE SURE YOU COPY ANY NEW IMAGES FOR INCLUSION INTO THE PROTECTED IMAGES FOLDER BEFORE CONTINUING!"
            ProgressBar1.Refresh()
            ResultButton.Location = New Point(CInt(Width * 0.1), CInt(Height * 0.16))
            ResultButton.Width = CInt(Width * 0.75)
            ResultButton.Height = CInt(Height * 0.45)
            ResultButton.Visible = True
            ResultButton.BringToFront()
            OkButton.Visible = False
            FinishedProcess(ResultText)
            HelpButton1.Select()
            Exit Sub
        End If
        UnzipBtn.Text = "Choose CupX File Name First"
    End Sub

    Private Sub APIKey_TextChanged(sender As Object, e As EventArgs) Handles APIKey.TextChanged
        ' Both the field and the label follow the text box because the API checks test both of
        ' them.
        GoogleAPIKey = APIKey.Text
        APILabel.Text = APIKey.Text
    End Sub

    Public Sub SetLatLongAllAustralia()
        ' These values cover the union of the western and eastern boxes, which share longitude
        ' 133. Unlike the other setters, this one leaves ZoomLevel unchanged.
        Lat1 = 9
        Long1 = 96
        Lat2 = 44
        Long2 = 160
    End Sub

    Private Sub ExitBtn_Click(sender As Object, e As EventArgs) Handles ExitBtn.Click
        ' End stops the whole process after the form closes, without waiting for other forms or
        ' threads.
        Close()
        End
    End Sub

    Public Sub SetLatLongWesternAustralia()
        ZoomLevel = 13
        Lat1 = 9
        Long1 = 96
        Lat2 = 35
        Long2 = 133
    End Sub

    Public Sub SetLatLongEasternAustralia()
        ZoomLevel = 13
        Lat1 = 9
        Long1 = 133
        Lat2 = 44
        Long2 = 160
    End Sub

    Public Sub SetLatLongMostOfEasternAustralia()
        ZoomLevel = 13
        ' This box lies inside the eastern box: latitude 24–38 within 9–44, and longitude 140–154
        ' within 133–160.
        Lat1 = 24
        Long1 = 140
        Lat2 = 38
        Long2 = 154
    End Sub

    Public Sub SetLatLongTasmania()
        ZoomLevel = 13
        Lat1 = 39
        Long1 = 143
        Lat2 = 44
        Long2 = 149
    End Sub

    Public Sub DeleteData()
        ' After the message is dismissed, End terminates the application.
        MsgBox("Deleting Data - Not USED!", MsgBoxStyle.ApplicationModal)
        End
    End Sub
End Class
