Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Drawing.SystemColors
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Net
Imports System.Web
Imports System.Security.Cryptography
Imports System.Net.NetworkInformation
Imports System.Threading
Imports System.Net.Http
Imports Microsoft.VisualBasic.Devices
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Dim PreserveImage As Object
    Dim PreserveImageCount As Object
    Dim NumDownloadedImages As Object
    Dim ZoomStep As Object
    Dim fso As Object
    Dim NumImages As Object
    Dim ProgressBarMax As Object
    Dim x As Object
    Dim Long3 As Object
    Dim Long4 As Object
    Dim Lat3 As Object
    Dim Lat4 As Object
    Dim LatPos As Object
    Dim LongPos As Object
    Dim ImageFolderLocation As Object
    Dim ImageName As Object
    Dim WPName, StyleType, StyleNum, a1, a4, ImageLat, ImageLong, ImageLatLong, SearchLat, SearchLong, PicsList, website, ImageCount, ImageZoom As Object
    Dim SlashPos, n1, n2, NumberOfImages, ImageFolderLocation2, CheckForDeletion, FileKey As Object
    Public TempTime As Object

    ''' <summary>
    ''' Walks OriginalData from row 2 until a row is empty or its first field contains "Related
    ''' Tasks". For each row inside the optional bounding box, it collects the images the row
    ''' already lists and downloads new satellite images where needed. The resulting picture list
    ''' goes back into column 15, with a timestamp in column 13. Every request URL is logged to
    ''' "Image URLs.txt".
    ''' </summary>
    Sub GetGoogleMapsImages()

        TextFilePath = CupFilePathLabel.Text
        NumberOfImages = NumImages
        GoogleImageRun = 1
        NumDownloadedImages = 0
        PreserveImageCount = 0
        fso = CreateObject("Scripting.FileSystemObject")

        MyFile = System.IO.File.CreateText(TextFilePath & "Image URLs.txt")
        ImageFolderLocation = TextFilePath & "New Images\pics\"
        ImageFolderLocation2 = TextFilePath & "Protected Images\"
        If Not System.IO.Directory.Exists(ImageFolderLocation) Then
            Directory.CreateDirectory(ImageFolderLocation)
        End If
        If Not System.IO.Directory.Exists(ImageFolderLocation2) Then
            Directory.CreateDirectory(ImageFolderLocation2)
        End If

        ' A first pass counts the rows so the progress bar's maximum matches the number of rows
        ' the second loop will visit.
        n = 2
        Do While OriginalData(n, 1) IsNot Nothing And InStr(1, OriginalData(n, 1), "Related Tasks") = 0
            n += 1
        Loop 'To determine number of Airports
        ProgressBar1.Maximum = n
        ProgressBarMax = n
        n = 2

        AirportProcessing.Text = ""

        Dim i = 0
        ZoomStep = ZoomStep

        Do While OriginalData(n, 1) IsNot Nothing And InStr(1, OriginalData(n, 1), "Related Tasks") = 0
            ProgressBar1.Value = n
            WPName = OriginalData(n, 1)
            ' Drops the first and last characters, which are the quotes around the name, so "Abc"
            ' becomes Abc.
            WPName = Mid(WPName, 2, Len(WPName) - 2)
            AirportProcessing.Text = WPName & " - " & OriginalData(n, 2)
            AirportProcessing.Update()
            ProgressBar1.Value = n
            ' Only the leading whole degrees are kept: two characters of latitude and three of
            ' longitude. A longitude of 00107.830W gives 1.
            LatPos = CInt(Strings.Left(OriginalData(n, 4), 2))
            LongPos = CInt(Strings.Left(OriginalData(n, 5), 3))

            ' x counts the two corner tests, and a row is processed only when both pass. With a
            ' box from 50 to 52 degrees, a LatPos of 51 passes and a LatPos of 53 fails the second
            ' test.
            If CheckBox1.Checked = True Then
                Lat3 = CInt(Strings.Left(Lat1, 2))
                Lat4 = CInt(Strings.Left(Lat2, 2))
                Long3 = CInt(Strings.Left(Long1, 3))
                Long4 = CInt(Strings.Left(Long2, 3))
                x = 0
                If LatPos >= Lat3 And LongPos >= Long3 Then x += 1
                If LatPos <= Lat4 And LongPos <= Long4 Then x += 1
            Else
                x = 2
            End If

            If CheckBox1.Checked = False Then x = 2

            ' Rows outside the box go straight to the next row and keep their existing data.
            If x < 2 Then GoTo Done

            ImageName = OriginalData(n, 15)
            StyleNum = OriginalData(n, 7)
            ' The style number becomes the one-letter marker label. Numbers outside 1 to 9 keep
            ' the "." label.
            StyleType = "."
            If StyleNum = 1 Then StyleType = "W"
            If StyleNum = 2 Then StyleType = "G"
            If StyleNum = 3 Then StyleType = "O"
            If StyleNum = 4 Then StyleType = "A"
            If StyleNum = 5 Then StyleType = "S"
            If StyleNum = 6 Then StyleType = "P"
            If StyleNum = 7 Then StyleType = "T"
            If StyleNum = 8 Then StyleType = "M"
            If StyleNum = 9 Then StyleType = "V"

            a1 = OriginalData(n, 4)
            a4 = a1
            SearchLat = ConvertSeeYouLatOrLongToDecimalDegrees(OriginalData(n, 4) & ",")
            ' ImageLat and ImageLong are both read from ImageLatLong straight after their own
            ' conversion call, so each must stay directly after its call.
            ImageLat = ImageLatLong
            a1 = OriginalData(n, 5)
            If WPName = "COCOS (KEELING) ISLANDS" Then
                a = a
            End If
            SearchLong = ConvertSeeYouLatOrLongToDecimalDegrees(OriginalData(n, 5) & ",")
            ImageLong = ImageLatLong
            c = "&markers=color:red|label:" & StyleType & "|" & SearchLat & " " & SearchLong & "&sensor = False"
            t = 1
            ImageCount = NumberOfImages
            ' Starts at the highest zoom, and each counted image then lowers it by ZoomStep. With
            ' ZoomLevel 14, ZoomStep 1 and 3 images, the zooms are 16, 15 and 14.
            ImageZoom = ZoomLevel + ZoomStep - 1 + ImageCount - 1
            PicsList = ""
            ' The existing picture list, without its quotes, is consumed one name per pass of the
            ' loop below.
            CheckForDeletion = OriginalData(n, 15)
            If CheckForDeletion <> "" Then
                CheckForDeletion = Mid(CheckForDeletion, 2, Len(CheckForDeletion) - 2)
            End If

            PreserveImage = 0
            ' t advances only for Google-style names and new downloads, so custom images are kept
            ' without using up one of the ImageCount slots.
            Do While t < ImageCount + 1

                FileKey = ".jpg"
                b = ""
                a = ""

                If CheckForDeletion IsNot "" Then
                    n1 = 1
                    n2 = InStr(n1, CheckForDeletion, ";")
                    ' With no ";" left, 500 makes Mid take the rest of the list as the last name.
                    If n2 = 0 Then n2 = 500
                    a = Mid(CheckForDeletion, n1, n2 - n1)
                    ' A name that does not resolve inside both image folders is discarded.
                    If a <> "" AndAlso Not (IsInsideFolder(ImageFolderLocation, a) AndAlso IsInsideFolder(ImageFolderLocation2, a)) Then
                        a = ""
                    End If
                    CheckIfGoogleImage()
                    ' A score of 4 means a Google-style name, so the old copies are deleted from
                    ' both folders and the slot is filled by a fresh download.
                    If IsGoogleImage = 4 Then
                        If File.Exists(ImageFolderLocation2 & a) Then
                            File.Delete(ImageFolderLocation2 & a)
                        End If
                        If File.Exists(ImageFolderLocation & a) Then
                            File.Delete(ImageFolderLocation & a)
                        End If
                        a = ""
                    End If
                    ' Removes the name just taken and its ";" from the remaining list.
                    CheckForDeletion = Mid(CheckForDeletion, n2 + 1, 700)
                End If 'Checking for Deleted Files

                If a IsNot "" Then
                    a = a
                    If File.Exists(ImageFolderLocation & a) Then
                        ' A name whose fifth-from-last character is "^", such as Field^.jpg, is a
                        ' placeholder and is removed from New Images.
                        If Strings.Left(Strings.Right(a, 5), 1) = "^" Then
                            If File.Exists(ImageFolderLocation & a) Then
                                File.Delete(ImageFolderLocation & a)
                            End If
                        End If
                    End If 'Removing Placeholders
                    If WPName = "COCOS (KEELING) ISLANDS" Then
                        a = a
                    End If
                    If File.Exists(ImageFolderLocation2 & a) Then
                        If Strings.Left(Strings.Right(a, 5), 1) = "^" Then 'Getting Image from Protected Images if Pending DeletionORPlaceholder
                            ' Field^.jpg in Protected Images is renamed by copying it to Field.jpg
                            ' and deleting the original. File.Copy without overwrite raises if
                            ' Field.jpg already exists there.
                            b = Strings.Left(a, Len(a) - 5) & ".jpg"
                            File.Copy(ImageFolderLocation2 & a, ImageFolderLocation2 & b)
                            If File.Exists(ImageFolderLocation2 & a) Then
                                File.Delete(ImageFolderLocation2 & a)
                            End If
                            a = b
                        End If
                    End If
                    ' A listed image found only in Protected Images is copied back and skips the
                    ' download. One found in neither folder is dropped from the list without
                    ' advancing t.
                    If Not File.Exists(ImageFolderLocation & a) And Not a = "" Then 'Copy Qualifed existing Images into Newly Masked Protected Files
                        If File.Exists(ImageFolderLocation2 & a) Then
                            File.Copy(ImageFolderLocation2 & a, ImageFolderLocation & a)
                            PreserveImageCount += 1
                            GoTo Done6
                        End If 'Copy Qualified Images from Protected Images
                        a = a
                        Continue Do
                    End If
                Else
                    a = ""
                End If

                ' Requests a 480x360 satellite JPEG centred on the waypoint, with the labelled
                ' marker from c.
                website = GoogleMapsApiSite & "/maps/api/staticmap?maptype=satellite&center=" & SearchLat & "," & SearchLong & "&zoom=" & ImageZoom & "&size=480x360&format=jpg" & c & "&key=" & GoogleAPIKey

                MyFile.writeline(WPName & "-" & website)
                strHDLocation = ImageFolderLocation & ImageLat & ImageLong & "-" & Trim(WPName) & "-Z" & ImageZoom & ".jpg"
                ' Only the first "/" in the path is replaced with "_". The backslash separators
                ' are unaffected, so in practice this is the first slash in the waypoint name.
                SlashPos = InStr(1, strHDLocation, "/")
                If SlashPos > 0 Then strHDLocation = Strings.Left(strHDLocation, SlashPos - 1) & "_" & Trim(Mid(strHDLocation, SlashPos + 1, 250))

                ' Counted before the request, so failed attempts are included too.
                NumDownloadedImages += 1

                ' Results come back through the shared response and ImageData fields, not the
                ' return value.
                GettingGoogleImage(website)

                If response.IsSuccessStatusCode Then
                    System.IO.File.WriteAllBytes(strHDLocation, ImageData)
                Else
                    ' A 404 ends the image loop for this waypoint. Any other failure is logged as
                    ' a timeout, and its name is still added to the list.
                    If response.StatusCode = HttpStatusCode.NotFound Then
                        MsgBox(WPName & " Image Not Found!")
                        MyFile.writeline(WPName & " Image Download Failed! - " & website)
                        Exit Do
                    Else
                        MsgBox(WPName & " Image Download Timed Out!")
                        MyFile.writeline(WPName & " Image Download Timed Out - " & website)
                    End If
                End If

Done6:
                If a IsNot "" Then
                    PicsList &= a & ";"
                Else
                    SlashPos = InStr(1, WPName, "/")
                    If SlashPos > 0 Then
                        ' Builds the same name that was saved at strHDLocation, so the list entry
                        ' matches the file on disk.
                        PicsList &= ImageLat & ImageLong & "-" & Trim(Strings.Left(WPName, SlashPos - 1) & "_" & Mid(WPName, SlashPos + 1, 250)) & "-Z" & ImageZoom & FileKey & ";"
                    Else
                        PicsList &= ImageLat & ImageLong & "-" & Trim(WPName) & "-Z" & ImageZoom & FileKey & ";"
                    End If
                End If

                TempTime = DateTime.UtcNow.ToString("yyyy-MM-ddTHH:mm:ssZ")
                ' Replaces the trailing Z with seven zero fractional digits followed by Z.
                TempTime = Strings.Left(TempTime, Len(TempTime) - 1) & ".0000000Z"
                OriginalData(n, 13) = TempTime

                If IsGoogleImage = 4 Or a = "" Then
                    t += 1
                    ImageZoom -= ZoomStep
                Else
                    CustomImage += 1
                End If 'Handling Custom Images

            Loop

            ' Wraps the list in quotes and drops the final ";", so a.jpg;b.jpg; becomes
            ' "a.jpg;b.jpg". Math.Max keeps an empty list as two quotes.
            OriginalData(n, 15) = """" & Strings.Left(PicsList, Math.Max(Len(PicsList) - 1, 0)) & """"

            GoTo Done

Done:
            n += 1

        Loop

        AirportProcessing.Text = ""

        MyFile.close()

        Exit Sub

    End Sub 'Getting Google Images

    ''' <summary>
    ''' Resolves both paths in full and requires the name to land strictly below the folder. The
    ''' added separator stops C:\pics from matching C:\pics2. A name of "..\b.jpg" resolves outside
    ''' the folder, and an empty name resolves to the folder itself, so both return False. An empty
    ''' folder means the current directory.
    ''' </summary>
    Private Function IsInsideFolder(folder As String, name As String) As Boolean
        Dim basePath As String = Path.GetFullPath(If(folder = "", ".", folder))
        If Not basePath.EndsWith(Path.DirectorySeparatorChar) Then basePath &= Path.DirectorySeparatorChar
        Dim fullPath As String = Path.GetFullPath(Path.Combine(basePath, name))
        Return fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase) AndAlso fullPath.Length > basePath.Length
    End Function

End Class
