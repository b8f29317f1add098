' Drives the form's select, create, coordinate-box and settings controls. Selecting a .cup file
' runs CheckFileHeader and, if it accepts the file, stores the path in the labels and
' CurrentCupFile and saves settings with WriteVariables. Creating saves and reloads settings,
' calls WriteFile, moves the images that CheckIfGoogleImage flags from ImageFolderLocation to
' ImageFolderLocation3, deletes the folder's parent and shows a summary through ResultButton,
' OkButton and FinishedProcess. Both actions stop at APICheck while the API label is empty or
' GoogleAPIKey is under 30 characters. Shared form-level state such as a, fso and FixHeader
' carries values between these handlers.
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Create Button"


    Private Sub SelectCupBtn_Click(sender As Object, e As EventArgs) Handles SelectCupBtn.Click 'Select Cup File Button


        If APILabel.Text = "" Or Len(GoogleAPIKey) < 30 Then
            APICheck()
            Exit Sub
        End If
        fso = CreateObject("Scripting.FileSystemObject")
        ' FixHeader starts at 2, and the file is accepted only if CheckFileHeader leaves it below
        ' 2.
        FixHeader = 2
        CheckFileHeader()
        PreviousCupFile = CurrentCupFile
        ' a is the last backslash position, so for "C:\x\a.cup" a is 5, the file label gets
        ' "a.cup" and the path label gets "C:\x\".
        a = InStrRev(OpenCupFile.FileName, "\")
        If FixHeader < 2 Then
            CupFileLabel.Text = Mid(OpenCupFile.FileName, (a + 1), 500)
            CupFilePathLabel.Text = Strings.Left(OpenCupFile.FileName, a)
            CurrentCupFile = OpenCupFile.FileName
            ChangingCupFiles = 1
            ChangingCupFiles = 0
            ProgressBar1.Value = 0
            OpenCupFile.FileName = ""
            WriteVariables()
        End If
        ' CheckImagesUsed runs whether or not the file was accepted, but only while SelectingFile
        ' is 1.
        If SelectingFile = 1 Then CheckImagesUsed()
    End Sub

    Private Sub CreateCupBtn_Click(sender As Object, e As EventArgs) Handles CreateCupBtn.Click 'Create Button
        Dim r As Object = Nothing
        If APILabel.Text = "" Or Len(GoogleAPIKey) < 30 Then
            APICheck()
            Exit Sub
        End If
        ' With no file chosen, a message box sized to 60% of the form's width is shown and nothing
        ' is created.
        If CupFileLabel.Text = "" Then
            ResultText = "Sorry, please select a .cup file first before proceeding!"
            ResultButton.TextAlign = ContentAlignment.MiddleLeft
            ResultButton.Location = New Point(Me.Width * 0.2, Me.Height * 0.3)
            ResultButton.Width = Me.Width * 0.6
            ResultButton.Height = Me.Height * 0.1
            ResultButton.Visible = True
            ResultButton.BringToFront()
            ' The OK button sits 80 pixels left of the message box's right edge and 14 pixels
            ' above its bottom, inside the box.
            OkButton.Location = New Point(Me.Width * 0.2 + ResultButton.Width - 80, ResultButton.Bottom - (OkButton.Height + 14))
            OkButton.Visible = True
            OkButton.BringToFront()
            FinishedProcess(ResultText)
            OkButton.Select()
            Exit Sub
        End If
        ' Settings are saved and reloaded before WriteFile, so the output file uses the current
        ' option values.
        ChangingCupFiles = 0
        WriteVariables()
        SetVariables()
        WriteFile()
        Dim ImageFolder = fso.GetFolder(ImageFolderLocation)
        ' The maximum is the file count plus 5 and the bar starts at 1, so the loop's one step per
        ' file never fills it.
        ProgressBar1.Maximum = Directory.GetFiles(ImageFolderLocation).Count + 5
        ProgressBar1.Value = 1
        For Each F In ImageFolder.Files
            a = F.Name
            AirportProcessing.Text = "Processing Image " & a
            ProgressBar1.Value = ProgressBar1.Value + 1
            AirportProcessing.Update()
            CheckIfGoogleImage()

            ' Only a flag of 4 moves the file. Other images stay in the folder that is deleted
            ' below, and r counts the moves.
            If IsGoogleImage = 4 Then  'If File/Google Image = True...not a newly created file from user.
                My.Computer.FileSystem.MoveFile(ImageFolderLocation & "\" & a, (ImageFolderLocation3 & a))
                r += 1
            End If
        Next
        AirportProcessing.Text = ""
        AirportProcessing.Update()
        Try
            ' This deletes everything up to the last backslash: "C:\T\img" removes "C:\T", while
            ' "C:\T\img\" removes "C:\T\img". Any failure is ignored.
            System.IO.Directory.Delete(Strings.Left(ImageFolderLocation, InStrRev(ImageFolderLocation, "\") - 1), True) 'Delete The Image Folder After The Images Have Been Moved.
        Catch
        End Try


        ' The new file takes .lxc when an LxcHeader was read and .cup otherwise.
        If LxcHeader <> "" Then FileKey = ".lxc" Else FileKey = ".cup"
        a = NumDownloadedImages & " NEW GOOGLE IMAGES have been downloaded and inserted!"
        If PreserveImageCount > 0 Then a = a & " " & PreserveImageCount & " NEW CUSTOM IMAGE/S have been inserted as well!"
        ' The name drops the label's last four characters, so "a.cup" becomes "a Updated.cup".
        ' When CheckBox1 is ticked, it becomes "a Updated Box " plus BoarderBoxString plus the
        ' extension.
        If CheckBox1.Checked = True Then ResultText = "Finished Creating " & vbCrLf & vbCrLf & Mid(strCupxFile, InStrRev(strCupxFile, "\") + 1, 500) & vbCrLf & vbCrLf & IncludedWaypoints & " Waypoints have been included and " & a & vbCrLf & vbCrLf & " A new " & FileKey & " file has been created for you named " & vbCrLf & vbCrLf & Strings.Left(CupFileLabel.Text, Len(CupFileLabel.Text) - 4) & " Updated Box " & BoarderBoxString & FileKey & vbCrLf & vbCrLf Else ResultText = "Finished Creating " & vbCrLf & vbCrLf & Mid(strCupxFile, InStrRev(strCupxFile, "\") + 1, 500) & vbCrLf & vbCrLf & IncludedWaypoints & " Waypoints have been included and " & a & vbCrLf & vbCrLf & " A new " & FileKey & " file has been created for you named " & vbCrLf & vbCrLf & Strings.Left(CupFileLabel.Text, Len(CupFileLabel.Text) - 4) & " Updated" & FileKey & vbCrLf & vbCrLf
        ProgressBar1.Refresh()
        ResultButton.Location = New Point(Me.Width * 0.1, Me.Height * 0.16)
        ResultButton.Width = Me.Width * 0.75
        ResultButton.Height = Me.Height * 0.45
        ResultButton.Visible = True
        ResultButton.BringToFront()
        OkButton.Location = New Point(Me.Width * 0.1 + ResultButton.Width - 80, ResultButton.Bottom - (OkButton.Height + 14))
        OkButton.Visible = True
        OkButton.BringToFront()
        FinishedProcess(ResultText)
        OkButton.Select()
    End Sub

#End Region

#Region "Option Buttons"


    Private Sub TextBoxLat1_TextChanged(sender As Object, e As EventArgs) Handles TextBoxLat1.TextChanged
        ' The check runs only at exactly three characters, two digits and a hemisphere, so "45n"
        ' becomes "45N" and "45x" clears the box.
        If Len(TextBoxLat1.Text) = 3 Then
            a = UCase(Strings.Right(TextBoxLat1.Text, 1))
            If Not a.Contains("S") And Not a.Contains("N") Then
                TextBoxLat1.Text = Nothing
                Exit Sub
            Else
                Lat1 = Strings.Left(TextBoxLat1.Text, 2) & a
                ' Writing the text back raises TextChanged again, but the letter is already
                ' uppercase, so the second pass changes nothing.
                TextBoxLat1.Text = Lat1
            End If
        End If
    End Sub

    Private Sub TextBoxLat2_TextChanged(sender As Object, e As EventArgs) Handles TextBoxLat2.TextChanged
        If Len(TextBoxLat2.Text) = 3 Then
            a = UCase(Strings.Right(TextBoxLat2.Text, 1))
            If Not a.Contains("S") And Not a.Contains("N") Then
                TextBoxLat2.Text = Nothing
                Exit Sub
            Else
                Lat2 = Strings.Left(TextBoxLat2.Text, 2) & a
                TextBoxLat2.Text = Lat2
            End If
        End If
    End Sub

    Private Sub TextBoxLong1_TextChanged(sender As Object, e As EventArgs) Handles TextBoxLong1.TextChanged
        ' Longitude needs four characters, three digits and E or W, so "120e" becomes "120E".
        If Len(TextBoxLong1.Text) = 4 Then
            a = UCase(Strings.Right(TextBoxLong1.Text, 1))
            If Not a.Contains("E") And Not a.Contains("W") Then
                TextBoxLong1.Text = ""
                Exit Sub
            Else
                Long1 = Strings.Left(TextBoxLong1.Text, 3) & a
                TextBoxLong1.Text = Long1
            End If
        End If
    End Sub

    Private Sub TextBoxLong2_TextChanged(sender As Object, e As EventArgs) Handles TextBoxLong2.TextChanged
        If Len(TextBoxLong2.Text) = 4 Then
            a = UCase(Strings.Right(TextBoxLong2.Text, 1))
            If Not a.Contains("E") And Not a.Contains("W") Then
                TextBoxLong2.Text = Nothing
                Exit Sub
            Else
                Long2 = Strings.Left(TextBoxLong2.Text, 3) & a
                TextBoxLong2.Text = Long2
            End If
        End If
    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged 'Correct Frequencies
        If CupFileLabel.Text <> "" Then 'If Less Than Or Equal 2 Actional Frequencies Then Search For Actional Frequencies In Waypoint Comment, Name and Link And If Found Remove Them.
            CurrentCupFile = CupFilePathLabel.Text & CupFileLabel.Text
            ' CorrectFrequencies runs on both ticking and unticking. The same box also adds "Box"
            ' to the created file's name.
            CorrectFrequencies()
            ProgressBar1.Value = 0
            Exit Sub
        Else
            ' Unticking raises this handler once more, but with the label still empty it only sets
            ' the same state again.
            CheckBox1.CheckState = CheckState.Unchecked
        End If
    End Sub


#End Region

#Region "Save Ini File"

    Private Sub SaveIniBtn_Click(sender As Object, e As EventArgs) Handles SaveIniBtn.Click
        If APILabel.Text IsNot Nothing Then WriteVariables()
    End Sub

    Private Sub RestoreButton_Click(sender As Object, e As EventArgs) Handles RestoreButton.Click 'Resets To Default Values

        SetVariables()
        ProgressBar1.Value = 0

    End Sub

#End Region

End Class
