Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Dim t%

    Private Sub WriteImageReports()
        Dim WayPointName(10000) As Object, ProtectedImage(10000) As Object, UnreferencedImage(10000) As Object, MyFile As Object, y As Object, z As Object

        fso = CreateObject("Scripting.FileSystemObject")

        Dim DirPath

        DirPath = CupFilePathLabel.Text

        ' No separator is added, so CupFilePathLabel.Text must already end with one.
        Dim ProtectedPath = DirPath + "Protected Images"

        Dim FileName1 = CupFileLabel.Text

        ' Delete Files if they exist from previous analysis
        Try
            ' Kill raises when the file is absent, as on a first run, so the error is ignored.
            Kill(DirPath + "Images REFERENCED in the " + FileName1 + " Cup File.txt")
        Catch
        End Try

        Try
            Kill(DirPath + "Images in the Protected Folder.txt")
        Catch
        End Try


        Try
            Kill(DirPath + "Images NOT REFERENCED in the " + FileName1 + " Cup File.txt")
        Catch
        End Try


        MyFile = fso.openTextFile(DirPath + FileName1)

        ' Open New Result files
        MyFile2 = fso.CreateTextFile(DirPath + "Images REFERENCED in the " + FileName1 + " Cup File.txt")
        MyFile3 = fso.CreateTextFile(DirPath + "Images in the Protected Folder.txt")

        ' A waypoint file that has not been made into a CupX file yet has no Protected Images folder.
        If Not IO.Directory.Exists(ProtectedPath) Then IO.Directory.CreateDirectory(ProtectedPath)
        Dim folder = fso.GetFolder(ProtectedPath)

        ' Progress moves through 1, 3, 6 and 10 of this maximum of 10 as each stage finishes.
        ProgressBar1.Maximum = 10
        ProgressBar1.Value = 1
        ProgressBar1.Refresh()

        NumberOfProtectedImages = 0

        For Each f1 In folder.Files
            ' The extension is upper-cased so .jpg and .JPG both count. Other file types are
            ' skipped.
            If fso.GetExtensionName(UCase(f1.Name)) = "JPG" Then
                ' The arrays are used from index 1, so slot 0 stays empty.
                ProtectedImage(NumberOfProtectedImages + 1) = f1.Name
                NumberOfProtectedImages = NumberOfProtectedImages + 1
            End If
        Next f1

        MyFile3.writeline("There are " + CStr(NumberOfProtectedImages) + " Images in the " + ProtectedPath + " Folder." + vbCrLf)
        n = 1
        ' output log file showing number of protected images in 'Protected Images' folder

        Do While n <> NumberOfProtectedImages + 1 And n < 10000

            MyFile3.writeline(ProtectedImage(n))
            n = n + 1

        Loop

        ProgressBar1.Value = 3
        ProgressBar1.Refresh()

        n = 1

        ReferencedImagesInWaypointFile = 0
        WayPointImagesTagged = 0


        ' Read Record from Waypoint file

        y = 0
        ' Starting at -1 means the first line this loop reads is not counted as a waypoint.
        NumberOfWaypoints = -1

        ' watch out for a .lxc file -you assume its the very first row with the record count. 
        If UCase(Strings.Right(DirPath + FileName1, 4)) = ".LXC" Then
            a = MyFile.readline
        End If


doit:
        ' Together with GoTo doit this reads one line per pass until the end of the file.
        If MyFile.AtEndOfStream Then GoTo doitagain

        a = MyFile.readline
        NumberOfWaypoints = NumberOfWaypoints + 1

        b = InStrRev(a, ",")

        ' A line whose last character is a comma has an empty last field, so it has no picture
        ' names to read.
        If b <> Len(a) Then


            ' Takes the text after the last comma without its enclosing quotes. A 17-character
            ' line ending ,"a.jpg" with its last comma at 10 starts at 12 and takes 5
            ' characters, giving a.jpg.
            c = Mid(a, b + 2, Len(a) - b - 2)
            x = 1

            ' process records if there is one or more photo file names, ie when image names exist at end of row

            If InStr(1, UCase(c), ".JPG") > 0 Then

                ' The first field without its quotes becomes the waypoint name. For "Abc",...
                ' the first comma is at 6, so 3 characters from position 2 give Abc.
                WayPointName(n) = Mid(a, 2, InStr(1, a, ",") - 3)

                n = n + 1

                ' loop through subsequent image names

                y = InStr(1, c, ";")
                Do While y > 0

                    If WayPointName(n - 1) = "Aandster" Then
                        a = a

                    End If


                    ' x marks the start of the current name and y the next ";", so each pass
                    ' takes one name from a list like a.jpg;b.jpg.
                    WayPointName(n) = Mid(c, x, y - x)

                    WayPointImagesTagged += 1


                    ReferencedImagesInWaypointFile = ReferencedImagesInWaypointFile + 1


                    x = y + 1
                    y = InStr(y + 1, c, ";")
                    n = n + 1

                Loop

                ' last image name

                WayPointName(n) = Mid(c, x, 500)
                ReferencedImagesInWaypointFile = ReferencedImagesInWaypointFile + 1
                WayPointImagesTagged += 1

                n = n + 1

            End If


        End If

        ' loop through file (Cup file) line by line

        GoTo doit


        ' Write files REFERENCED in the waypoint file to the MyFile2  file.


doitagain:

        ProgressBar1.Value = 6
        ProgressBar1.Refresh()

        MyFile2.writeline("The Following Images are REFERENCED in the " + FileName1 + " Wapoint File")

        ' The Google count is the referenced total minus the protected total. 30 referenced
        ' and 25 protected gives 5.
        MyFile2.writeline("Of " + NumberOfWaypoints.ToString + " waypoints, the number of Protected Images=" + NumberOfProtectedImages.ToString + vbCrLf + "Number of Downloaded Google Images Referenced in the Cup File=" +
            (ReferencedImagesInWaypointFile - NumberOfProtectedImages).ToString + vbCrLf + "Total Number of Images Referenced in the Cup File=" + ReferencedImagesInWaypointFile.ToString + vbCrLf)

        b = 1

        Do While b <> n

            ' WayPointName mixes waypoint names and image names. Entries without ".JPG" are
            ' written flush and images are indented under them.
            If InStr(1, UCase(WayPointName(b)), ".JPG") = 0 Then
                MyFile2.writeline(WayPointName(b))
            Else
                MyFile2.writeline(vbTab + WayPointName(b))
            End If
            b = b + 1

        Loop

        x = 1
        ' ImageNotReferenced is the next free slot, not the count, so the count is
        ' ImageNotReferenced - 1 wherever it is reported, and the list ends before that slot.
        ImageNotReferenced = 1

        Do While x <> NumberOfProtectedImages + 1

            ' each row

            a = ProtectedImage(x)

            p = 1
            n = 1

            Do While p <> NumberOfProtectedImages + 1 And n <> NumberOfWaypoints + ReferencedImagesInWaypointFile + 2

                ' loop through all photo image names in the waypoint file name

                t = 0

                If a = WayPointName(n) Then
                    t = 1
                    Exit Do
                End If

                n = n + 1


                If z < n Then z = n

            Loop


            ' if image name in waypoint file not found

            If t = 0 Then

                UnreferencedImage(ImageNotReferenced) = a

                ImageNotReferenced += 1

            End If

            x = x + 1
            p = p + 1

        Loop


        ' write to Protected images file those not in waypoint file

        MyFile3.close()

        n = 1


        ' MyFile3 is closed first because this reuses the same variable for the NOT REFERENCED
        ' report.
        MyFile3 = fso.CreateTextFile(DirPath + "Images NOT REFERENCED in the " + FileName1 + " Cup File.txt")
        MyFile3.writeline("These " + (ImageNotReferenced - 1).ToString + " Images are NOT REFERENCED in the Waypoint File " + FileName1 + vbCrLf)

        Do While n <> ImageNotReferenced

            MyFile3.writeline(UnreferencedImage(n))
            n = n + 1

        Loop

        ProgressBar1.Value = 10
        ProgressBar1.Refresh()

        MyFile.close()
        MyFile2.close()
        MyFile3.close()


        ' open .txt log files.

        ' next line  of code executes notepad with the optioon to open 'Images in the Protected Folder.txt'


        n = Process.Start("notepad.exe", Chr(34) + DirPath + "Images in the Protected Folder.txt" + Chr(34))

        ' The paths are wrapped in quotes because the report names contain spaces.
        n = Process.Start("notepad.exe", Chr(34) + DirPath + "Images REFERENCED in the " + FileName1 + " Cup File.txt" + Chr(34))

        n = Process.Start("notepad.exe", Chr(34) + DirPath + "Images NOT REFERENCED in the " + FileName1 + " Cup File.txt" + Chr(34))


    End Sub

    Private Sub Reports_Click(sender As Object, e As EventArgs) Handles Reports.Click
        CheckImagesUsed()
    End Sub

    Private Sub SelectFile1_Click(sender As Object, e As EventArgs) Handles SelectFile1.Click, Button5.Click

        MakeAllInvisible()

        ProgressBar1.Value = 5
        ProgressBar1.Refresh()

        ' SelectingFile is 1 only while this select-and-report sequence runs.
        SelectingFile = 1

        SelectCupBtn.PerformClick()


        WriteVariables()

        WriteImageReports()

        MakeAllInvisible()

        FinishReports()

        SelectingFile = 0

    End Sub

    Private Sub Continue1_Click(sender As Object, e As EventArgs) Handles Continue1.Click

        MakeAllInvisible()

        WriteImageReports()

        FinishReports()


    End Sub

    Private Sub FinishReports()

        ResultButton.TextAlign = ContentAlignment.TopLeft


        ResultText = "Three Reports have been opened for you showing that:-" + vbCrLf + vbCrLf + "1.  The Number Images In the Protected Folder = " + NumberOfProtectedImages.ToString + vbCrLf + "2.  The Number and Names of Images REFERENCED in the Waypoint File Choosen = " + ReferencedImagesInWaypointFile.ToString + vbCrLf + "3.  The Number of Images in Protected Images Folder NOT REFERENCED in Waypoint File=" _
            + (ImageNotReferenced - 1).ToString + vbCrLf + vbCrLf

        ResultButton.TextAlign = ContentAlignment.MiddleLeft

        ' The box is sized from the form. On a 1000x800 form it sits at (200,240) and is
        ' 600x200.
        ResultButton.Location = New Point(Width * 0.2, Height * 0.3)
        ResultButton.Width = Width * 0.6
        ResultButton.Height = Height * 0.25
        ResultButton.Visible = True
        ResultButton.BringToFront()


        ' This keeps OK inside the box's lower right corner, 14 pixels above its bottom edge.
        OkButton.Location = New Point(Width * 0.2 + ResultButton.Width - 80, ResultButton.Bottom - (OkButton.Height + 14))
        OkButton.Visible = True
        OkButton.BringToFront()

        FinishedProcess(ResultText)

        OkButton.Select()

    End Sub
    ''' <summary>
    ''' Scores the name in a from 0 to 4 and leaves the score in IsGoogleImage. It gives one
    ''' point each for numeric first four characters, S or N at 5, E or W at 11, and "-Z" near
    ''' the end.
    ''' </summary>
    Private Sub CheckIfGoogleImage()

        'a = Image file name

        ' initial references for a google image are for example 
        ' "N4612.12E00612.30-20220514-102200.JPG" 

        IsGoogleImage = 0

        ' CDec raises on non-numeric text, and the empty value then fails IsNumeric.
        Try
            a1 = CDec(Strings.Left(a, 4))
        Catch
            a1 = ""
        End Try

        Try
            a2 = Mid(a, 5, 1)
        Catch
            a2 = ""
        End Try

        Try
            a3 = Mid(a, 11, 1)
        Catch
            a3 = ""
        End Try

        a4 = InStrRev(a, "-Z")

        If IsNumeric(a1) = True Then IsGoogleImage += 1

        If a2 = "S" Or a2 = "N" Then IsGoogleImage += 1

        If a3 = "E" Or a3 = "W" Then IsGoogleImage += 1

        If a4 > 0 And a4 > Len(a) - 8 Then IsGoogleImage += 1

    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click

        ' The key is stored only when it is exactly 39 characters, but APICheck runs either
        ' way.
        If Len(APIKey.Text) = 39 Then
            APILabel.Text = APIKey.Text
            APILabel.Visible = True
            MakeAllInvisible()
            APICheck()
            WriteVariables()
        End If

        MakeAllInvisible()
        APICheck()

        HelpButton1.Select()

    End Sub
End Class
