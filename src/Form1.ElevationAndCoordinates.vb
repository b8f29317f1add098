' Fetches a waypoint's ground elevation from the Google Maps Elevation API and sets up several
' result panels and button handlers on the form. GetElevationFromGoogle converts each SeeYou-style
' coordinate with ConvertSeeYouLatOrLongToDecimalDegrees, builds the request URL and finds the
' number after "elevation" in the JSON text by plain string search. Results go into shared form
' fields (Elevation, ImageLatLong, GoogleLat, GoogleLong, a) rather than return values, so callers
' read Elevation after the call. If the download fails or the reply has no elevation, it writes an
' error file, opens it, waits for that window to close and ends the whole program.
Imports System.IO
Imports System.Net

Partial Public Class Form1
    Inherits Form

    Private ReadOnly n3

    Sub GetElevationFromGoogle(Waypoint, Lat1, Long1)
        Dim WebElevationRetrieved, ElevationPos, CommaPos, PointPos
        Dim ElevationClient As New WebClient
        ' The text has a decimal point, whatever the current culture, and so has the URL.
        GoogleLat = Decimal.Parse(ConvertSeeYouLatOrLongToDecimalDegrees(Lat1), CultureInfo.InvariantCulture)
        GoogleLong = Decimal.Parse(ConvertSeeYouLatOrLongToDecimalDegrees(Long1), CultureInfo.InvariantCulture)
        ' "%2C" is the URL-encoded comma between latitude and longitude; both values are written
        ' with invariant culture so the decimal separator is always a point.
        website = GoogleMapsApiSite & "/maps/api/elevation/json?locations=" & GoogleLat.ToString(CultureInfo.InvariantCulture) & "%2C" & GoogleLong.ToString(CultureInfo.InvariantCulture) & "&key=" & GoogleAPIKey
        Try
            ' DownloadString throws WebException on network or HTTP errors; only that exception
            ' type is caught here.
            WebElevationRetrieved = ElevationClient.DownloadString(website)
        Catch exx As WebException
            ' The same text is shown, saved to a file under IniPath, opened with the default
            ' program and waited on; End then stops the application, so nothing after this block
            ' runs on failure.
            MsgBox("The Following Error Message from Google Elevation API has been written to the file" & vbCrLf & IniPath & "\Google Elevation API Error Message.txt" & vbCrLf & vbCrLf & "Please email the file or a screenshot of this message to Alex Example at support@example.com so he can see what the error is in the data string." & vbCrLf & vbCrLf & Waypoint & vbCrLf & Lat1 & " " & Long1 & " " & GoogleLat & " " & GoogleLong & vbCrLf & vbCrLf & exx.Message & vbCrLf & vbCrLf & website)
            MyFile = File.CreateText(IniPath & "\Google Elevation API Error Message.txt")
            MyFile.Writeline("The Following Error Message from Google Elevation API has been written to the file" & vbCrLf & IniPath & "\Google Elevation API Error Message.txt" & vbCrLf & vbCrLf & "Please email the file or a screenshot of this message to Alex Example at support@example.com so he can see what the error is in the data string." & vbCrLf & vbCrLf & Waypoint & vbCrLf & Lat1 & " " & Long1 & " " & GoogleLat & " " & GoogleLong & vbCrLf & vbCrLf & exx.Message & vbCrLf & vbCrLf & website)
            MyFile.close()
            Process.Start(IniPath & "\Google Elevation API Error Message.txt").WaitForExit()
            MsgBox("Sorry this error was FATAL to the process - aborting")
            End
        End Try

        ' InStr gives 0 when the reply has no "elevation" text at all, which is handled as fatal
        ' in the same way as a failed download.
        ElevationPos = InStr(1, WebElevationRetrieved, "elevation")
        If ElevationPos = 0 Then
            MsgBox("Sorry, there is no ELEVATION data for the " & Waypoint & ". This error was FATAL to the process - so the program has to abort now." & vbCrLf & vbCrLf & "Please follow the instructions in the following message.")
            MsgBox("The Following Error Message from Google Elevation API has been written to the file" & vbCrLf & IniPath & "\Google Elevation API Error Message.txt" & vbCrLf & vbCrLf & "Please email the file or a screenshot of this message to Alex Example at support@example.com so he can see what the error is in the data string." & vbCrLf & vbCrLf & Waypoint & vbCrLf & Lat1 & " " & Long1 & " " & GoogleLat & " " & GoogleLong & vbCrLf & vbCrLf & website)
            MyFile = File.CreateText(IniPath & "\Google Elevation API Error Message.txt")
            MyFile.Writeline("The Following Error Message from Google Elevation API has been written to the file" & vbCrLf & IniPath & "\Google Elevation API Error Message.txt" & vbCrLf & vbCrLf & "Please email the file or a screenshot of this message to Alex Example at support@example.com so he can see what the error is in the data string." & vbCrLf & vbCrLf & Waypoint & vbCrLf & Lat1 & " " & Long1 & " " & GoogleLat & " " & GoogleLong & vbCrLf & vbCrLf & website)
            MyFile.close()
            Process.Start(IniPath & "\Google Elevation API Error Message.txt").WaitForExit()
            End
        End If
        ' The shared field a gets the whole raw reply before it is cut down to the number below.
        a = WebElevationRetrieved

        ' This is the comma that ends the elevation value, searched for from where "elevation" was
        ' found.
        CommaPos = InStr(ElevationPos, WebElevationRetrieved, ",")
        ' Skips the 9 letters of "elevation" plus the next 3 characters, stops before the
        ' following comma and trims any space left. For example, "elevation" : 123.4567, gives
        ' "123.4567".
        WebElevationRetrieved = Trim(Mid(WebElevationRetrieved, ElevationPos + 12, CommaPos - ElevationPos - 12))
        ' The value is cut, not rounded, to two decimals: "123.4567" has its point at 4, Left
        ' takes 6 characters and gives "123.45m". "12.5" gives "12.5m", and "123" with no point
        ' gives "123.00m".
        PointPos = InStr(1, WebElevationRetrieved, ".")
        If PointPos > 0 Then
            Elevation = Strings.Left(WebElevationRetrieved, PointPos + 2) & "m"
        Else
            Elevation = WebElevationRetrieved & ".00m"
        End If

    End Sub

    ''' <summary>
    ''' Sets the finished-file text, shows OK and Cancel, moves and resizes ResultButton, then
    ''' passes the text to FinishedProcess.
    ''' </summary>
    Public Sub TestBox()
        ResultText = "Your fixed .CUP/.LXC file "
        OkButton.Visible = True
        CancelButton1.Visible = True
        ResultButton.Location = New Point(175, 113)
        ResultButton.Height = 250
        OkButton.Select()

        FinishedProcess(ResultText)

    End Sub

    Private Sub OkButton4_Click(sender As Object, e As EventArgs) Handles OkButton4.Click
        MakeAllInvisible()

        WriteFormatKey()
    End Sub

    Private Sub OkButton5_Click(sender As Object, e As EventArgs) Handles OkButton5.Click
        MakeAllInvisible()

        RewriteCupLxcFile()

    End Sub

    Private Sub OkButton6_Click(sender As Object, e As EventArgs) Handles OKButton6.Click
        MakeAllInvisible()
        RewriteCupLxcFile()

    End Sub
    ''' <summary>
    ''' Sizes the version panel from the form: on a form 1000 wide it starts at x 100 and is 750
    ''' wide, and OK sits 80 in from the panel's right edge and 14 above its bottom.
    ''' </summary>
    Private Sub VersionLabel_Click(sender As Object, e As EventArgs) Handles VersionLabel.Click
        ResultText = My.Resources.Version
        ResultButton.Location = New Point(Width * 0.1, Height * 0.1)
        ResultButton.Width = Width * 0.75
        ResultButton.Height = Height * 0.7
        ResultButton.TextAlign = ContentAlignment.TopLeft
        ResultButton.BringToFront()
        OkButton.Location = New Point((Width * 0.1) + ResultButton.Width - 80, ResultButton.Bottom - (OkButton.Height + 14))
        OkButton.Visible = True
        OkButton.BringToFront()
        OkButton.Select()

        FinishedProcess(ResultText)

    End Sub

    ''' <summary>
    ''' WriteVariables is skipped only while Elevation holds "Here"; Elevation is cleared in either
    ''' case, so only one change of CheckBox2 is skipped.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged
        If Elevation <> "Here" Then
            WriteVariables()
        End If
        Elevation = ""
    End Sub

    ''' <summary>
    ''' The hemisphere letter must be the second-to-last character, with one more character after
    ''' it, and the coordinate needs a decimal point with two minute digits in front of it. For
    ''' latitude "5130.500" N this gives 51 + 30.5/60 = 51.508333..., and ImageLatLong is "5130N".
    ''' </summary>
    Private Function ConvertSeeYouLatOrLongToDecimalDegrees(SeeYouLatOrLong As String) As String
        Dim NorS_OrEorW, Coordinate, Degrees, WholeMinutes, PointPos
        Dim DegreeString As Object = ""
        NorS_OrEorW = Mid$(SeeYouLatOrLong, Len(SeeYouLatOrLong) - 1, 1)
        Coordinate = Strings.Left(SeeYouLatOrLong, Len(SeeYouLatOrLong) - 2)
        PointPos = InStr(1, Coordinate, ".", CompareMethod.Binary)
        ' N or S means a latitude with two degree digits; any other letter is treated as a
        ' longitude with three, so "00145.250" W gives degrees 1 and minutes 45.25.
        If NorS_OrEorW = "S" Or NorS_OrEorW = "N" Then
            Degrees = CDec(Strings.Left(Coordinate, 2))
            DegreeString = Strings.Left(Coordinate, 2)
        Else
            Degrees = CDec(Strings.Left(Coordinate, 3))
            DegreeString = Strings.Left(Coordinate, 3)

        End If
        ' Minutes start two characters before the decimal point and are rounded to whole minutes,
        ' padded to two digits. Rounding goes to even, so 30.5 gives "30" and 30.7 gives "31".
        ' Val reads the point as the decimal point, whatever the current culture.
        WholeMinutes = Strings.Right("0" & Math.Round(CDec(Val(Mid(Coordinate, PointPos - 2, 50))), 0), 2)
        ImageLatLong = DegreeString & WholeMinutes & NorS_OrEorW
        Dim Minutes As Object = CDec(Val(Mid(Coordinate, PointPos - 2, 50))) / 60
        Dim DecimalDegrees As Object = Degrees + Minutes
        ' South and west are negative, so the longitude above becomes 1 + 45.25/60 = 1.754166...,
        ' negated to -1.754166....
        If NorS_OrEorW = "S" Or NorS_OrEorW = "W" Then
            DecimalDegrees = DecimalDegrees * (-1)
        End If

        ' Turning the Decimal into a String uses the current culture, which can give a decimal
        ' comma.
        Dim latlong1 As String = DecimalDegrees

        ' A comma is swapped for a point so the caller's Decimal.Parse with invariant culture can
        ' read the value; the shared field a is overwritten here.
        a = InStr(1, latlong1, ",", CompareMethod.Binary)
        If a > 0 Then
            latlong1 = Replace(latlong1, ",", ".", 1, -1, CompareMethod.Binary)
        End If
        Return latlong1
    End Function

    ''' <summary>
    ''' Explains the three image reports and names the active waypoint file. Cancel, SelectFile1 and
    ''' Continue1 are lined up 14 above the panel's bottom, at 540, 380 and 140 in from its right
    ''' edge.
    ''' </summary>
    Private Sub CheckImagesUsed()
        ResultText = "This process with produce three Reports:-" & vbCrLf & vbCrLf & "1.  The Number and Names of Images in the Protected Folder." & vbCrLf & "2.  The Number and Names of Images REFERENCED in the Waypoint File Chosen." & vbCrLf & "3.  The Number and Names of Images NOT REFERENCED in the Waypoint File Chosen." & vbCrLf & vbCrLf
        ResultText = ResultText & "The currently active Waypoint file is:-" & vbCrLf & vbCrLf & CupFilePathLabel.Text & CupFileLabel.Text & vbCrLf & vbCrLf & "CLICK the Cancel button to exit the process, the Select Another File button to choose another Wayport File, or the Continue button to proceed with the crrently selected Waypoint File."

        ResultButton.TextAlign = ContentAlignment.TopLeft
        ResultButton.Location = New Point((Width * 0.1), (Height * 0.22)) 'location of the top left hand corner of the label
        ResultButton.Width = Width * 0.75
        ResultButton.Height = Height * 0.43
        ResultButton.BringToFront()

        CancelButton1.Location = New Point(Width * 0.1 + ResultButton.Width - 540, ResultButton.Bottom - (CancelButton1.Height + 14))
        CancelButton1.Visible = True
        CancelButton1.BringToFront()

        SelectFile1.Location = New Point(Width * 0.1 + ResultButton.Width - 380, ResultButton.Bottom - (CancelButton1.Height + 14))
        SelectFile1.Visible = True
        SelectFile1.BringToFront()

        Continue1.Location = New Point(Width * 0.1 + ResultButton.Width - 140, ResultButton.Bottom - (CancelButton1.Height + 14))
        Continue1.Visible = True
        Continue1.BringToFront()
        FinishedProcess(ResultText)

        CancelButton1.Select()

    End Sub
End Class
