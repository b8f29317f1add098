' Loads the form's settings from an ini file in the user's Documents folder, fills form controls
' and shared variables from it, and then shows a map image. Lines are read into IniVariables in
' blocks of 13, each line is matched to a setting by the key text it contains, and the value is
' taken from after "= ". When the file is missing, an empty one is created, defaults are put into
' the controls, APICheck and WriteVariables run, and the method returns without loading a map.
' Otherwise it ends by loading a saved map image or the built-in picture.
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Math
Imports System.Diagnostics.Debug
Imports System.Net.WebRequestMethods
Imports File = System.IO.File
Imports System.Net.Http

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets the Text and Checked properties of many form controls, so it can only run once those
    ''' controls exist.
    ''' </summary>
    Sub SetVariables()
        QuoteChar = Chr(34) ' Quote character
        IniPath = Environ("USERPROFILE") & "\Documents\CupX Tools"
        ' The late-bound FileSystemObject reads the file line by line. File.CreateText is used
        ' only to create the file.
        fso = CreateObject("Scripting.FileSystemObject")
        If Not Directory.Exists(IniPath) Then
            Directory.CreateDirectory(IniPath)
        End If
        ' Jumps past all parsing and map loading to the first-run branch.
        If Not File.Exists(IniPath & "\CupX Tools.ini") Then GoTo Write_File
        MyDataFile = fso.OpenTextFile(IniPath & "\CupX Tools.ini")
        ' Each pass reads up to 13 lines. If the file has more lines, a later pass overwrites
        ' slots from its first slot onward, and slots it does not reach keep their earlier values.
        Do While Not MyDataFile.AtEndOfStream

            'code that is executed repeatedly until EOF
            If Not MyDataFile.AtEndOfStream Then IniVariables(1) = MyDataFile.Readline()
            If Not MyDataFile.AtEndOfStream Then IniVariables(2) = MyDataFile.Readline()
            If Not MyDataFile.AtEndOfStream Then IniVariables(3) = MyDataFile.Readline()
            If Not MyDataFile.AtEndOfStream Then IniVariables(4) = MyDataFile.Readline()
            If Not MyDataFile.AtEndOfStream Then IniVariables(5) = MyDataFile.Readline()
            If Not MyDataFile.AtEndOfStream Then IniVariables(6) = MyDataFile.Readline()
            If Not MyDataFile.AtEndOfStream Then IniVariables(7) = MyDataFile.Readline()
            If Not MyDataFile.AtEndOfStream Then IniVariables(8) = MyDataFile.Readline()
            If Not MyDataFile.AtEndOfStream Then IniVariables(9) = MyDataFile.Readline()
            If Not MyDataFile.AtEndOfStream Then IniVariables(10) = MyDataFile.Readline()
            If Not MyDataFile.AtEndOfStream Then IniVariables(11) = MyDataFile.Readline()
            If Not MyDataFile.AtEndOfStream Then IniVariables(12) = MyDataFile.Readline()
            If Not MyDataFile.AtEndOfStream Then IniVariables(13) = MyDataFile.Readline()

            p += 1
        Loop
        MyDataFile.close()
        ' The compare mode 0 makes the key match case-sensitive. If two slots contain the same
        ' key, the later slot wins.
        For n = 1 To 13
            If InStr(1, IniVariables(n), "CurrentCupFile", 0) Then CurrentCupFile = IniVariables(n)
            If InStr(1, IniVariables(n), "PreviousCupFile", 0) Then PreviousCupFile = IniVariables(n)
            If InStr(1, IniVariables(n), "GoogleAPIKey", 0) Then GoogleAPIKey = IniVariables(n)
            If InStr(1, IniVariables(n), "Lat1", 0) Then Lat1 = IniVariables(n)
            If InStr(1, IniVariables(n), "Lat2", 0) Then Lat2 = IniVariables(n)
            If InStr(1, IniVariables(n), "Long1", 0) Then Long1 = IniVariables(n)
            If InStr(1, IniVariables(n), "Long2", 0) Then Long2 = IniVariables(n)
            If InStr(1, IniVariables(n), "ZoomLevel", 0) Then ZoomLevelStr = IniVariables(n)
            If InStr(1, IniVariables(n), "UseBoundaries", 0) Then UseBoundaries = IniVariables(n)
            If InStr(1, IniVariables(n), "ElevationAPIActive", 0) Then ElevationAPIActive = IniVariables(n)
            If InStr(1, IniVariables(n), "NumImages", 0) Then NumImages = IniVariables(n)
            If InStr(1, IniVariables(n), "ZoomStep", 0) Then ZoomStep = IniVariables(n)
        Next n
        ' Example: "CurrentCupFile = C:\X\a.cup" has "= " at position 16, so Mid starts at 18 and
        ' gives "C:\X\a.cup". A missing key leaves an empty string, and Mid then returns "".
        CurrentCupFile = Trim(Mid(CurrentCupFile, InStr(1, CurrentCupFile, "= ") + 2, 500))
        If File.Exists(CurrentCupFile) Then
            ' For "C:\X\a.cup" the last backslash is at 5. LastCupPath becomes "C:\X\" with its
            ' trailing backslash, and CurrentCupFile becomes "a.cup".
            bb = InStrRev(CurrentCupFile, "\")
            LastCupPath = Strings.Left(CurrentCupFile, bb)
            CurrentCupFile = Mid(CurrentCupFile, bb + 1, 500)
            PreviousCupFile = Trim(Mid(PreviousCupFile, InStr(1, PreviousCupFile, "= ") + 2, 500))
            bb = InStrRev(CurrentCupFile, "\")
            CupFilePathLabel.Text = LastCupPath
            CupFileLabel.Text = CurrentCupFile
        Else
            ' An empty value means the key or its value was absent, so the message appears only
            ' for a named file that is gone.
            If CurrentCupFile <> "" Then
                ResultText = "Sorry. That File Not Longer Exists in this Folder!"
                ResultButton.TextAlign = ContentAlignment.MiddleLeft
                ' Places the message at 20% across and 30% down the form, sized to 60% of its
                ' width and 25% of its height.
                ResultButton.Location = New Point(CInt(Width * 0.20), CInt(Height * 0.3))
                ResultButton.Width = CInt(Width * (0.6))
                ResultButton.Height = CInt(Height * 0.25)
                ResultButton.Visible = True
                ResultButton.BringToFront()
                ' Puts the OK button 80 pixels left of the message's right edge and 14 pixels
                ' above its bottom.
                OkButton.Location = New Point(CInt(Width * (0.2) + ResultButton.Width - 80), ResultButton.Bottom - (OkButton.Height + 14))
                OkButton.Visible = True
                OkButton.BringToFront()

                FinishedProcess(ResultText)

                OkButton.Select()
            End If
        End If
        ' Each value is trimmed into its control and then copied back, so the variable and the
        ' control hold the same bare value.
        APILabel.Text = Trim(Mid(GoogleAPIKey, InStr(1, GoogleAPIKey, "= ") + 2, 500))
        GoogleAPIKey = APILabel.Text
        TextBoxLat1.Text = Trim(Mid(Lat1, InStr(1, Lat1, "= ") + 2, 500))
        Lat1 = TextBoxLat1.Text
        TextBoxLat2.Text = Trim(Mid(Lat2, InStr(1, Lat2, "= ") + 2, 500))
        Lat2 = TextBoxLat2.Text
        TextBoxLong1.Text = Trim(Mid(Long1, InStr(1, Long1, "= ") + 2, 500))
        Long1 = TextBoxLong1.Text
        TextBoxLong2.Text = Trim(Mid(Long2, InStr(1, Long2, "= ") + 2, 500))
        Long2 = TextBoxLong2.Text
        ZoomTextBox1.Text = Trim(Mid(ZoomLevelStr, InStr(1, ZoomLevelStr, "= ") + 2, 500))

        VersionLabel.Text = My.Resources.Version
        Elevation = "Here"
        ' Any value other than exactly "False", including a missing key, turns the elevation
        ' option on.
        If Trim(Mid(ElevationAPIActive, InStr(1, ElevationAPIActive, "= ") + 2, 500)) = "False" Then
            FixLxcCup.Text = "Fix Cup or Lxc File Format"
            CheckBox2.Checked = False
        Else
            FixLxcCup.Text = "Fix Cup or Lxc File Format + Get Empty Waypoint Elevations!"
            CheckBox2.Checked = True
        End If
        If ZoomTextBox1.Text = "" Then
            ZoomLevel = 13 'default zoom level
            ZoomTextBox1.Text = "13"
        End If
        ' CInt raises an exception if the zoom text is not a whole number.
        ZoomLevel = CInt(ZoomTextBox1.Text)
        ImageNum.Text = Trim(Mid(NumImages, InStr(1, NumImages, "= ") + 2, 500))
        If ImageNum.Text = "" Then
            NumImages = "NumImages = 1"
            ImageNum.Text = "1"

        Else
            NumImages = CInt(ImageNum.Text)
        End If

        ' A missing key leaves UseBoundaries empty and CheckBox1 unchanged. Only "True" maps to
        ' "1", and any other value maps to "0".
        If UseBoundaries <> "" Then
            If Trim(Mid(UseBoundaries, InStr(1, UseBoundaries, "= ") + 2, 500)) = "True" Then
                UseBoundaries = "1"
                CheckBox1.Checked = True
            Else
                UseBoundaries = "0"
                CheckBox1.Checked = False
            End If
        End If
        ' Releases the current image's resources before the map-loading step assigns a new one.
        If PictureBox1.Image IsNot Nothing Then
            PictureBox1.Image.Dispose()
            PictureBox1.Image = Nothing
            PictureBox1.Refresh()
        End If
        ZoomStepTextBox.Text = Trim(Mid(ZoomStep, InStr(1, ZoomStep, "= ") + 2, 500))
        ' A missing ZoomStep defaults to 1, as an empty zoom level defaults to 13.
        If ZoomStepTextBox.Text = "" Then
            ZoomStep = 1
            ZoomStepTextBox.Text = "1"
        End If
        ZoomStep = CInt(ZoomStepTextBox.Text)
        GoTo Load_Map
Write_File:
        ' Reached only when no ini file exists. It creates an empty file, and the defaults below
        ' fill the controls before WriteVariables runs.
        MyDataFile = File.CreateText(IniPath & "\CupX Tools.ini")
        MyDataFile.Close()
        PictureBox1.Image = My.Resources.Juliet_Oscar1
        ' APICheck runs when the key label is empty or the key is shorter than 30 characters.
        If APILabel.Text = Nothing Or Len(GoogleAPIKey) < 30 Then APICheck()
        ImageNum.Text = "1"
        ZoomTextBox1.Text = "13"
        ZoomStepTextBox.Text = "1"
        WriteVariables()
        Exit Sub
Load_Map:
        If APILabel.Text = "" Or Len(GoogleAPIKey) < 30 Then APICheck()
        Dim oFileStream As FileStream
        ' A saved map is used only if it is larger than 10 bytes. A smaller file is deleted, and
        ' the built-in picture is shown instead.
        If File.Exists(Environ("USERPROFILE") & "\CupXMapImage.jpg") Then
            If FileLen(Environ("USERPROFILE") & "\CupXMapImage.jpg") > 10 Then
                oFileStream = New FileStream(Environ("USERPROFILE") & "\CupXMapImage.jpg", FileMode.Open, FileAccess.Read)
                ' The copy in a new Bitmap no longer needs the stream, which is closed even when
                ' the file is not a picture.
                Using oFileStream
                    PictureBox1.Image = New Bitmap(Image.FromStream(oFileStream))
                End Using
                ' Tag records which picture the box is showing.
                PictureBox1.Tag = "CupXMapImage"
            Else
                File.Delete(Environ("USERPROFILE") & "\CupXMapImage.jpg")
                PictureBox1.Image = My.Resources.Juliet_Oscar1
            End If
        Else
            PictureBox1.Image = My.Resources.Juliet_Oscar1
            PictureBox1.Tag = "Juliet_Oscar1"

        End If

        ' Leaves keyboard focus on the exit button.
        ExitBtn.Select()
    End Sub

End Class
