' Drives the prompts that this form draws on the enlarged ResultButton, each started by
' MakeAllInvisible, which clears the overlay, and ended by FinishedProcess(ResultText) with the
' matching OK, Insert, Cancel or Instructions buttons laid over it. One path waits for the user to
' edit the cup file in Notepad, calls WriteFile and reports the counts. APICheck decides from
' APILabel, the length of GoogleAPIKey and the shared InstructionsCheck flag whether to ask for a
' Google Maps key. CheckFileHeader reads a CUP or LXC file's column header and sets FixHeader,
' FinishedUnpacking and OKButtonResult before offering OkButton4.
Imports System.ComponentModel
Imports System.Data.Common
Imports System.Net.Http
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Button
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ProgressBar

Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' Handles both OKButton2 and Button2, so the two controls share this whole finish sequence.
    ''' </summary>
    Private Sub OKButton2_Click(sender As Object, e As EventArgs) Handles OKButton2.Click, Button2.Click
        ' check that the cup file is OK, ie the header, format and style as well
        MakeAllInvisible()
        HelpButton1.Select()
        Me.Refresh()
        ' The path is wrapped in quote characters so a path with spaces reaches Notepad as one
        ' argument, and WaitForExit blocks this handler until Notepad closes, so the user's edits
        ' are on disk before WriteFile runs.
        Process.Start("notepad.exe", Chr(34) & CurrentCupFile & Chr(34)).WaitForExit()
        PreviousCupFile = CurrentCupFile
        ' bb gets the position of the last backslash in the CUPX path, or 0 when the name has
        ' none.
        bb = InStrRev(OpenCUPXFile.FileName, "\")
        FinishedUnpacking = 1
        ChangingCupFiles = 0
        ' CurrentCupFile is parked in OriginalData(0, 0) and copied back after WriteFile, so the
        ' path survives any change made to CurrentCupFile during the write, provided that slot is
        ' left intact.
        OriginalData(0, 0) = CurrentCupFile
        Call WriteFile()
        CurrentCupFile = OriginalData(0, 0)
        CupXFileLabel.Text = ""
        ' LxcHeader is filled by CheckFileHeader for .LXC files, so a non-empty header selects the
        ' .lxc extension for both the message and the new file name.
        If LxcHeader <> "" Then
            FileKey = ".lxc"
        Else
            FileKey = ".cup"
        End If
        ' Worked example: with NumDownloadedImages = 3 and PreserveImageCount = 2, a ends
        ' "...inserted! 2 New CUSTOM IMAGE/S have been inserted as well!", while a zero custom
        ' count leaves only the first sentence.
        a = NumDownloadedImages & " New GOOGLE IMAGES have been downloaded And inserted!"
        If PreserveImageCount > 0 Then a = a & " " & PreserveImageCount & " New CUSTOM IMAGE/S have been inserted as well!"
        ' Left drops a four-character extension, so the label must hold at least four characters.
        ' For example, "Sites.cup" becomes "Sites Updated.cup", or "Sites Updated Box " & BoarderBoxString & ".cup"
        ' with the boundaries box ticked, as WriteFile names it. Mid keeps the
        ' text after the last backslash, or the whole path if there is none.
        ResultText = "Finished Creating " & vbCrLf & vbCrLf & Mid(strCupxFile, InStrRev(strCupxFile, "\") + 1, 500) & vbCrLf & vbCrLf & IncludedWaypoints & " Waypoints have been included And " & a & vbCrLf & vbCrLf & " A New " & FileKey & " file has been created for you named " & vbCrLf & vbCrLf & Strings.Left(CupFileLabel.Text, Len(CupFileLabel.Text) - 4) & " Updated" & If(CheckBox1.Checked, " Box " & BoarderBoxString, "") & FileKey
        ProgressBar1.Refresh()
        OkButton.Visible = True
        ' Shared layout for every prompt: on a 1000 x 800 form, the ResultButton sits at (100,
        ' 128) and measures 750 x 360, so its Bottom is 488.
        ResultButton.Location = New Drawing.Point(Me.Width * 0.1, Me.Height * 0.16)
        ResultButton.Width = Me.Width * 0.75
        ResultButton.Height = Me.Height * 0.45
        ResultButton.Visible = True
        ResultButton.BringToFront()
        ' On the same form, OkButton goes to x = 100 + 750 - 80 = 770, and its bottom edge ends 14
        ' pixels above the ResultButton's lower edge.
        OkButton.Location = New Drawing.Point(Me.Width * 0.1 + ResultButton.Width - 80, ResultButton.Bottom - (OkButton.Height + 14))
        OkButton.Visible = True
        OkButton.BringToFront()
        FinishedProcess(ResultText)

        HelpButton1.Select()
    End Sub

    ''' <summary>
    ''' The prompt appears when the label is empty, when the stored key is under 30 characters, or
    ''' when a caller forces it with InstructionsCheck set to 5 or 6; otherwise nothing happens.
    ''' </summary>
    Sub APICheck()
        If APILabel.Text = "" Or Len(GoogleAPIKey) < 30 Or InstructionsCheck > 4 Then
            '++++++++++++++++++++++++++++++++++ to change API key ++++++++++++++++++++++++++++++++++++++++++++++++++
            If InstructionsCheck = 6 Then
                ' Only InstructionsCheck = 6 picks this error text, which embeds whatever the
                ' shared variable a holds at the time of the call.
                ResultText = "It looks Like your Google Static Maps API key Is invalid, you are Not connected To the internet, Or you haven't set up BILLING! You MUST have a valid Google Maps API Key before you can use this software!" & vbCrLf & vbCrLf & a & vbCrLf & vbCrLf & "An Error Log File has been written to:- " & IniPath & "\Cloud Error.txt" & vbCrLf & vbCrLf & "Google makes getting a Key a bit tricky, but if you follow the instructions in the app's HELP dcumentation by clicking on the " & Chr(34) & "Instructions" & Chr(34) & " button, you can read how to obtain a FREE Google Maps API Key BEFORE continuing." & vbCrLf & vbCrLf & "The Google site will be the first one opened, so don't forget to refer it it by clicking its tab on your browser AFTER you have browsed the 'Getting Started' section of the CupX HELP documentation." & vbCrLf & vbCrLf & "If you already have an API Key, click the " & Chr(34) & "Insert API Key" & Chr(34) & " button to insert your existing or new API Key!" & vbCrLf & vbCrLf & vbCrLf
            Else
                ResultText = "It looks like this is the first time you have opened this app on this computer, or your Google Static Maps API key is invalid or you wish to change it. You MUST have a valid Google Maps API Key before you can use this software!" & vbCrLf & vbCrLf & "You only need to enter the Key once, not every time you use the program." & vbCrLf & vbCrLf & "Google makes getting a Key a bit tricky, but if you follow the instructions in the app's HELP dcumentation by clicking on the " & Chr(34) & "Instructions" & Chr(34) & " button, you can read how to obtain a FREE Google Maps API Key BEFORE continuing." & vbCrLf & vbCrLf & "The Google site will be the first one opened, so don't forget to refer it it by clicking its tab on your browser AFTER you have browsed 'Getting Started' section of the CupX HELP documentation." & vbCrLf & vbCrLf & "If you already have an API Key, click the " & Chr(34) & "Insert API Key" & Chr(34) & " button to insert your existing or new API Key!" & vbCrLf & vbCrLf & vbCrLf
            End If
            ResultButton.Location = New Drawing.Point(Me.Width * 0.1, Me.Height * 0.16)
            ResultButton.Width = Me.Width * 0.75
            ResultButton.Height = Me.Height * 0.45
            ResultButton.Visible = True
            ResultButton.BringToFront()

            OkButton.Visible = False

            InsertButton.Visible = True
            InsertButton.BringToFront()
            ' Insert, Cancel and Instructions are placed at 50%, 64% and 74% of the form width,
            ' all on one row measured from InsertButton's height.
            InsertButton.Location = New Drawing.Point(Me.Width * 0.5, ResultButton.Bottom - (InsertButton.Height + 15))

            CancelButton1.Visible = True
            CancelButton1.BringToFront()
            CancelButton1.Location = New Drawing.Point(Me.Width * 0.64, ResultButton.Bottom - (InsertButton.Height + 15))

            ' InstructionsCheck = 1 arrives from InstructionsButton_Click after both help pages
            ' have been opened, so the Instructions button is not offered again.
            If InstructionsCheck <> 1 Then
                InstructionsButton.Visible = True
            Else
                InstructionsButton.Visible = False
            End If
            InstructionsButton.Location = New Drawing.Point(Me.Width * 0.74, ResultButton.Bottom - (InsertButton.Height + 15))
            InstructionsButton.BringToFront()
            ' The flag is cleared here whenever the prompt is shown, so the next call is judged
            ' only on the label and the key length.
            InstructionsCheck = 0
            FinishedProcess(ResultText)

            HelpButton1.Select()
        End If

    End Sub
    ''' <summary>
    ''' Only an entry of exactly 39 characters is copied into APILabel and saved through
    ''' WriteVariables.
    ''' </summary>
    Private Sub OKButton3_Click(sender As Object, e As EventArgs) Handles OKButton3.Click

        If Len(APIKey.Text) = 39 Then APILabel.Text = APIKey.Text : APILabel.Visible = True : MakeAllInvisible() : APICheck() : WriteVariables()
        ' In either case the overlay is reset and APICheck runs again, so a rejected entry brings
        ' the prompt back while the stored label or key still fails the test.
        MakeAllInvisible()
        APICheck()

        HelpButton1.Select()
    End Sub


    ''' <summary>
    ''' Switches the key prompt into entry mode: the APIKey text box and OKButton3 replace the
    ''' label, the Insert button and the Instructions button, and OKButton3 sits 100 pixels in from
    ''' the right edge of the ResultButton.
    ''' </summary>
    Private Sub InsertButton_Click(sender As Object, e As EventArgs) Handles InsertButton.Click

        OKButton3.Location = New Drawing.Point(Me.Width * 0.1 + ResultButton.Width - 100, ResultButton.Bottom - (OKButton3.Height + 14))
        OKButton3.Visible = True
        OKButton3.BringToFront()
        InstructionsButton.Visible = False
        APIKey.Visible = True
        APILabel.Visible = False
        InsertButton.Visible = False


    End Sub

    Private Sub InstructionsButton_Click(sender As Object, e As EventArgs) Handles InstructionsButton.Click
        ' This means use the default web browser to go check the Google Help file
        JBExternalProcess = "https://console.cloud.google.com/google/maps-apis/overview"
        ' Both pages go through RunExternalProcess in turn, first the Google Cloud console and
        ' then the local help HTML under Resources.
        Call RunExternalProcess(JBExternalProcess)
        ' The following opens a HELP file that covers how to obtain a Google Maps API Key
        JBExternalProcess = My.Application.Info.DirectoryPath & "\Resources\Help for CupX Tools.html"
        Call RunExternalProcess(JBExternalProcess)
        MakeAllInvisible()
        InstructionsButton.Visible = True

        ' With the flag at 1, APICheck shows the prompt only when the key test fails, and then
        ' hides the Instructions button.
        InstructionsCheck = 1
        MakeAllInvisible()
        APICheck()
        ' Clears the flag when APICheck showed nothing and so did not reset it itself.
        InstructionsCheck = 0
        HelpButton1.Select()

    End Sub

    ''' <summary>
    ''' Resets every overlay control to its idle state and restores centred ResultButton text, so
    ''' each prompt can lay out its own buttons from a clean start.
    ''' </summary>
    Public Sub MakeAllInvisible()
        OkButton.Visible = False
        OKButton2.Visible = False
        OKButton3.Visible = False
        OkButton4.Visible = False
        OkButton5.Visible = False
        OKButton6.Visible = False
        CancelButton1.Visible = False
        ResultButton.TextAlign = ContentAlignment.MiddleCenter
        ResultButton.Visible = False
        InsertButton.Visible = False
        Continue1.Visible = False
        SelectFile1.Visible = False
        InstructionsButton.Visible = False
        APIKey.Visible = False
        APILabel.Visible = True
        ' Repaints at once so the hidden controls vanish before any blocking work that follows.
        Me.Refresh()
    End Sub

    Private Sub APIButton_Click(sender As Object, e As EventArgs) Handles APIButton.Click
        ' A value of 5 always meets APICheck's "> 4" test, so the prompt appears even with a valid
        ' key, and it uses the first-time wording because the value is not 6.
        InstructionsCheck = 5
        APICheck()
        InstructionsCheck = 0
    End Sub

    Private Sub FixLxcCup_Click(sender As Object, e As EventArgs) Handles FixLxcCup.Click
        ' The late-bound Scripting.FileSystemObject is kept in fso, which CheckFileHeader uses to
        ' open the file, and FixHeader is cleared so that no earlier state carries over.
        fso = CreateObject("Scripting.FileSystemObject")
        FixHeader = 0
        CheckFileHeader()

    End Sub
    Private Sub CheckFileHeader()
        ' FinishedUnpacking = 1 takes the file named in the labels, while any other value asks the
        ' user for one; Cancel leaves before any file is opened.
        If FinishedUnpacking = 1 Then
            CupFileName = CupFileLabel.Text
            CupPathName = CupFilePathLabel.Text
            MyDataFile = fso.OpenTextFile(CupPathName & CupFileName)
            ' The last four characters are uppercased, so "Sites.lxc" gives ".LXC".
            CupFileExtn = UCase(Strings.Right(CupPathName & CupFileName, 4))
        Else
            If OpenCupFile.ShowDialog = DialogResult.Cancel Then
                Exit Sub
            End If
            ' The split is made at the last backslash: "C:\Data\Sites.cup" gives the name
            ' "Sites.cup" and the path "C:\Data\".
            CupFileName = Mid(OpenCupFile.FileName, InStrRev(OpenCupFile.FileName, "\") + 1, 200)
            CupPathName = Strings.Left(OpenCupFile.FileName, InStrRev(OpenCupFile.FileName, "\"))
            MyDataFile = fso.OpenTextFile(OpenCupFile.FileName)
            CupFileExtn = UCase(Strings.Right(OpenCupFile.FileName, 4))
        End If
        If CupFileExtn = ".LXC" Then
            ' For LXC files the first line is read only to skip it; it is then replaced by a
            ' generated header whose day and month are padded to two digits (Right("0" & 5, 2)
            ' gives "05"), so the column header is read from the second line.
            LxcHeader = MyDataFile.Readline
            LxcHeader = "<!name=Australian Airport Runways;version=" & Strings.Right("0" & DatePart(DateInterval.Day, Now), 2) & "." & Strings.Right("0" & DatePart(DateInterval.Month, Now), 2) & "." & DatePart(DateInterval.Year, Now)
        End If
        ' read in the Header data as the LNav insists that the Cup file starts with an unwanted header
        a = MyDataFile.Readline

        MyDataFile.close()
        ' Both older layouts are matched exactly: the 13-column one without rwwidth sets FixHeader
        ' to 1, and the 14-column one with rwwidth but no date sets it to 99; both set
        ' FinishedUnpacking to 3.
        If a = "name,code,country,lat,lon,elev,style,rwdir,rwlen,freq,desc,userdata,pics" Or a = "name,code,country,lat,lon,elev,style,rwdir,rwlen,rwwidth,freq,desc,userdata,pics" Then
            FixHeader = 1
            FinishedUnpacking = 3
            If a = "name,code,country,lat,lon,elev,style,rwdir,rwlen,rwwidth,freq,desc,userdata,pics" Then
                FixHeader = 99
                FinishedUnpacking = 3
            End If
            ResultText = "You waypoint file has the older SeeYou Format which does't work with LXNav devices." & vbCrLf & vbCrLf & "We will  now upgrade it for you, and rewrite the file with a new name. This process will fix your file's format as your CUP/LXC file MUST have the correct header format!" & vbCrLf & vbCrLf _
                & "Yours is:-" & vbCrLf & a & vbCrLf & vbCrLf & "It should be:-" & vbCrLf & "name,code,country,lat,lon,elev,style,rwdir,rwlen,rwwidth,freq,desc,date,userdata,pics" & vbCrLf & vbCrLf & "Click OK to continue, or Cancel to quit." & Chr(34) & vbCrLf & vbCrLf
            ResultButton.Location = New Drawing.Point(Me.Width * 0.1, Me.Height * 0.16)
            ResultButton.Width = Me.Width * 0.75
            ResultButton.Height = Me.Height * 0.45
            ResultButton.Visible = True
            ResultButton.BringToFront()
            OkButton4.Location = New Drawing.Point(Me.Width * 0.1 + ResultButton.Width - 180, ResultButton.Bottom - (OkButton4.Height + 14))
            OkButton4.Visible = True
            OkButton4.BringToFront()
            CancelButton1.Location = New Drawing.Point(Me.Width * 0.1 + ResultButton.Width - 280, ResultButton.Bottom - (OkButton4.Height + 14))
            CancelButton1.Visible = True
            CancelButton1.BringToFront()
            OKButtonResult = "FixCupLxcFileFormat"

            FinishedProcess(ResultText)
            OkButton4.Select()

            Exit Sub
        End If
        ' Any other header except the current 15-column one, including one that differs only by a
        ' space, gets the general fix prompt with FixHeader left unchanged.
        If a <> "name,code,country,lat,lon,elev,style,rwdir,rwlen,rwwidth,freq,desc,date,userdata,pics" Then
            ResultText = "This process will help you fix your file's format as your CUP/LXC file MUST have the correct header format!" & vbCrLf & vbCrLf _
                & "Yours is:-" & vbCrLf & a & vbCrLf & vbCrLf & "It should be:-" & vbCrLf & "name,code,country,lat,lon,elev,style,rwdir,rwlen,rwwidth,freq,desc,date,userdata,pics" & vbCrLf & vbCrLf & "Click OK to continue, or Cancel to quit." & vbCrLf & vbCrLf
            ResultButton.Location = New Drawing.Point(Me.Width * 0.1, Me.Height * 0.16)
            ResultButton.Width = Me.Width * 0.75
            ResultButton.Height = Me.Height * 0.45
            ResultButton.Visible = True
            ResultButton.BringToFront()
            OkButton4.Location = New Drawing.Point(Me.Width * 0.1 + ResultButton.Width - 100, ResultButton.Bottom - (OkButton4.Height + 14))
            OkButton4.Visible = True
            OkButton4.BringToFront()
            CancelButton1.Location = New Drawing.Point(Me.Width * 0.1 + ResultButton.Width - 260, ResultButton.Bottom - (OkButton4.Height + 14))
            CancelButton1.Visible = True
            CancelButton1.BringToFront()
            OKButtonResult = "FixCupLxcFileFormat"

            FinishedProcess(ResultText)
            OkButton4.Select()

            Exit Sub
        End If
        ' The header is already correct here, so after processing (FinishedUnpacking = 1) or with
        ' FixHeader = 2 the method returns silently and resets FixHeader.
        If FixHeader = 2 Or FinishedUnpacking = 1 Then
            FixHeader = 0
            Exit Sub
        End If
        MyDataFile.close()
        ' Otherwise the file is offered for reprocessing under the same OKButtonResult as the fix
        ' prompts.
        ResultText = "The header on your file seems to be correctly formated. However, you may wish to re-process the file anyway to add any missing ELEVATIONS. Click the OK Button if you wish to do so" & vbCrLf & vbCrLf & "or Click Cancel to Abort...." & vbCrLf & vbCrLf
        ResultButton.Location = New Drawing.Point(Me.Width * 0.1, Me.Height * 0.16)
        ResultButton.Width = Me.Width * 0.75
        ResultButton.Height = Me.Height * 0.45
        ResultButton.Visible = True
        ResultButton.BringToFront()
        OkButton4.Location = New Drawing.Point(Me.Width * 0.1 + ResultButton.Width - 100, ResultButton.Bottom - (OkButton4.Height + 14))
        OkButton4.Visible = True
        OkButton4.BringToFront()
        CancelButton1.Location = New Drawing.Point(Me.Width * 0.1 + ResultButton.Width - 260, ResultButton.Bottom - (OkButton4.Height + 14))
        CancelButton1.Visible = True
        CancelButton1.BringToFront()
        OKButtonResult = "FixCupLxcFileFormat"
        FinishedProcess(ResultText)
        OkButton4.Select()
    End Sub
End Class
