' Rewrites a .cup or .lxc waypoint file into a fixed 15-column layout, driven by FormatKey.txt,
' which maps each output field to a source column, and then shows the result on the form. A first
' pass reads the key into FieldArray and each non-blank source line into a row of FileArray, with
' the source header in row 1. A second pass walks rows 0 to RecordCount-1, reorders and adjusts
' fields into NewOutArray, and writes them to a -ReWritten.csv. Any task section after a line
' starting with "-" is carried over unchanged, and the csv is then copied under the source's own
' extension.
Partial Public Class Form1
    Inherits Form

    Sub RewriteCupLxcFile()
        ' One row for each line of the source file.
        Dim LineCount = IO.File.ReadAllLines(CupPathName & CupFileName).Length
        ' Row 0 of both arrays is never filled from the source; the second pass uses that row for
        ' the fixed header. Columns are addressed from 1.
        Dim NewOutArray(LineCount, 16), FileArray(LineCount, 16)

        Dim ElevationCount, Elevationfile, FieldNum, fileline, line, CommaLoc, FieldLen, ColNum
        ' FieldArray holds key mappings in rows 1 to 15, so the key may list at most 15 fields.
        ' LxCHeaderArray holds source header names from index 1, up to 20 columns.
        Dim ElevationArray(LineCount), FieldArray(15, 2), LxCHeaderArray(20)

        If FixHeader > 1 And FixHeader <> 99 Then ' flag indicating first run of the new vs old header check
            ' This applies only when FixHeader is above 1 and is not 99; in that case the key file
            ' is kept after the run.
            Dim download = Process.Start("notepad.exe", """" & CupPathName & "FormatKey.txt""") ' open key file in notepad so user may open it
            download.WaitForExit() ' wait until key is completed by user before proceeding
        End If

        ElevationCount = 0

#Disable Warning BC42016 ' Conversion from 'String' to 'Object' is implied.
        Dim RecordCount = 1, NewRecordCount = 1, Oldcup = "", cupheader = ""
#Enable Warning BC42016 ' Conversion from 'String' to 'Object' is implied.
        ' In FileSystemObject, mode 1 opens for reading, and True creates the file if it is
        ' missing.
        Dim cupfile = fso.OpenTextFile(CupPathName & CupFileName, 1, True)
        Dim FieldTranslateFiles = fso.OpenTextFile(CupPathName & "FormatKey.txt", 1, True)
        ' An .lxc file's extra first line comes before the column header.
        If CupFileExtn = ".LXC" Then cupfile.ReadLine()
        ' The first four lines of the key are skipped; mappings start on the fifth line.
        line = FieldTranslateFiles.ReadLine
        line = FieldTranslateFiles.ReadLine
        line = FieldTranslateFiles.ReadLine
        line = FieldTranslateFiles.ReadLine
        Do While Not FieldTranslateFiles.AtEndOfStream
            line = FieldTranslateFiles.ReadLine

            If InStr(1, line, "Figueroa") > 0 Then
                line = line
            End If

            ' Each key line is the field name, one space, then the source column number or X. For
            ' example, "elev 6" gives name "elev" and column "6". A line without a space, such as a
            ' blank one, is skipped.
            CommaLoc = InStr(1, line, " ")
            If CommaLoc = 0 Then Continue Do
            ' The nth mapping lands in FieldArray row n, and output column n is later filled from
            ' it, so output order follows key order. Mid from the space onward keeps that space,
            ' which Trim then removes.
            FieldArray(RecordCount, 1) = Microsoft.VisualBasic.Mid(line, 1, CommaLoc - 1)
            FieldArray(RecordCount, 2) = Trim(Microsoft.VisualBasic.Mid(line, CommaLoc, 200))

            If FieldArray(RecordCount, 1) = "freq" Then
                ' FrequencyLocation and ElevationLocation keep the source column numbers as text,
                ' to be compared with each mapping's column in the second pass.
                FrequencyLocation = FieldArray(RecordCount, 2)
            End If

            If FieldArray(RecordCount, 1) = "elev" Then
                ElevationLocation = FieldArray(RecordCount, 2)
            End If

            RecordCount = RecordCount + 1
        Loop

        ' RecordCount now counts source rows instead of key lines; it stays equal to
        ' NewRecordCount through this loop.
        RecordCount = 1
        Dim RecNumber, HeaderLine
        Dim recnumb = 1
        NewRecordCount = 1
        RecNumber = 16
        Dim Position, RecNum
        Do While Not cupfile.AtEndOfStream
            line = cupfile.ReadLine

            If InStr(1, line, "Figueroa") > 0 Then
                line = line
            End If

            If InStr(1, line, ","""",") > 0 Then
                line = line
                ' An empty quoted field becomes a plain empty field. The quoted-field branch
                ' starts its search for the closing quote two characters after the opening one, so
                ' a bare "" would match a later quote instead.
                line = Replace(line, ","""",", ",,")
            End If

            If line <> "" Then

                ' From a line starting with "-" onward, the rest of the file (the task section) is
                ' kept in Oldcup, line by line, and written after the waypoints. No more waypoint rows
                ' are parsed.
                If Microsoft.VisualBasic.Left(line, 1) = "-" Then
                    Oldcup = line
                    Do While Not cupfile.AtEndOfStream
                        line = cupfile.ReadLine
                        Oldcup = Oldcup + Environment.NewLine + line
                    Loop
                    Exit Do
                Else

                    ' The first non-blank line is taken as the header. Its names are split on
                    ' every comma, and the text after the last comma becomes the final name.
                    If RecordCount = 1 Then
                        HeaderLine = line
                        CommaLoc = 1
                        recnumb = 1
                        Position = 1
                        Do While CommaLoc <> 0
                            CommaLoc = InStr(Position, HeaderLine, ",")
                            If CommaLoc = 0 Then Exit Do
                            LxCHeaderArray(recnumb) = Microsoft.VisualBasic.Mid(HeaderLine, Position, CommaLoc - Position)
                            recnumb = recnumb + 1
                            Position = CommaLoc + 1
                        Loop
                        LxCHeaderArray(recnumb) = Microsoft.VisualBasic.Mid(HeaderLine, Position, 200)
                    End If

                    Dim Pos = 1
                    RecNum = 1
                    Do While RecNum <> RecNumber
                        If NewRecordCount > 198 Then
                            line = line
                        End If
                        ' A field that opens with a quote ends one character after its closing
                        ' quote, so a comma inside quotes, as in "Hill, North", does not split it.
                        ' The quote branch is not used for the last allowed column.
                        If Microsoft.VisualBasic.Mid(line, Pos, 1) = Chr(34) And RecNum < RecNumber - 1 Then ' embedded field position(s)
                            xx = Microsoft.VisualBasic.Mid(line, Pos, 1)
                            CommaLoc = InStr(Pos + 2, line, Chr(34)) + 1
                        Else
                            CommaLoc = InStr(Pos, line, ",")
                        End If

                        If CommaLoc <> 0 Then
                            ' Each stored field keeps its trailing comma, for example "800m,". The
                            ' joined output rows therefore need no separators added.
                            FileArray(NewRecordCount, RecNum) = Microsoft.VisualBasic.Mid(line, Pos, CommaLoc - Pos + 1)
                        Else
                            ' With no comma left, the text after the last comma is the final
                            ' field, stored without a comma, and the row ends.
                            FileArray(NewRecordCount, RecNum) = Microsoft.VisualBasic.Mid(line, InStrRev(line, ",") + 1, 200)
                            Exit Do
                        End If
                        Pos = CommaLoc + 1
                        RecNum = RecNum + 1
                    Loop
                End If

                If RecordCount = 1 Then
                    ' After the header row, later rows read at most as many columns as the header
                    ' has. For example, a 15-name header leaves RecNum at 15, so RecNumber becomes
                    ' 16.
                    RecNumber = RecNum + 1
                End If

                NewRecordCount = NewRecordCount + 1
                RecordCount = RecordCount + 1
            End If
        Loop

        cupfile.close()
        FieldTranslateFiles.close()
        ' The key is deleted, and FixHeader reset to 0, only when FixHeader is 1 or 99.
        If FixHeader = 1 Or FixHeader = 99 Then
            Kill(CupPathName + "FormatKey.txt")
            FixHeader = 0
        End If

        IniPath = Environ("USERPROFILE") + "\Documents\CupX Tools"

        xx = 0
        NewRecordCount = 1

        ' The last four characters, the extension, are dropped: "Club.cup" gives
        ' "Club-ReWritten.csv". True overwrites an existing file.
        Dim newcupfile = fso.CreateTextFile(CupPathName + Microsoft.VisualBasic.Left(CupFileName, Len(CupFileName) - 4) & "-ReWritten.csv", True)

        ProgressBar1.Maximum = RecordCount
        ProgressBar1.Value = 0
        ProgressBarMax = RecordCount
        AirportProcessing.Text = ""

        ' xx runs from 0 to RecordCount-1. With a header and three waypoints, RecordCount is 5,
        ' row 1 holds the source header and rows 2 to 4 hold the waypoints.
        Do While xx <> RecordCount
            If xx = 0 Then
                cupheader = "name,code,country,lat,lon,elev,style,rwdir,rwlen,rwwidth,freq,desc,date,userdata,pics" ' should always work for .cup, even from rewriten versions
            End If

            RecNum = 1
            If xx = 199 Then
                line = line
            End If
            Do While RecNum <> 16

                Dim FieldLoc = FieldArray(RecNum, 1)
                ' FieldLocNum is column text such as "9", and it is used directly as the FileArray
                ' column index below.
                Dim FieldLocNum = FieldArray(RecNum, 2)
                FieldNum = 1
                Do While FieldNum <> recnumb
                    If LxCHeaderArray(FieldNum) = FieldLoc Then
                        Exit Do
                    End If
                    FieldNum = FieldNum + 1
                Loop

                ' A key value of X writes an empty field (",") without reading any source column.
                If UCase(FieldLocNum) = "X" Then
                    NewOutArray(xx, RecNum) = ","
                    GoTo NextField
                End If

                ' Runway values lose their trailing comma and get a one-decimal number with the
                ' unit put back. "800m," becomes "800.0m," and "2600ft," becomes "2600.0ft,".
                ' "1200mm" is first cut to "1200m". A value already containing ".0" is left as it
                ' is, and a non-numeric part before the unit makes Decimal.Parse throw.
                If (FieldLoc = "rwlen" Or FieldLoc = "rwwidth") AndAlso FileArray(xx, FieldLocNum) <> "" Then
                    FieldLen = Microsoft.VisualBasic.Left(FileArray(xx, FieldLocNum), (Len(FileArray(xx, FieldLocNum)) - 1))
                    If Microsoft.VisualBasic.Right(UCase(FieldLen), 2) = "MM" Then
                        FieldLen = Microsoft.VisualBasic.Left(FieldLen, (Len(FieldLen) - 1))
                    End If
                    If InStr(1, FieldLen, ".0") = 0 Then 'not a decimal remove "M"
                        If UCase(Microsoft.VisualBasic.Right(FieldLen, 1)).Contains("M") AndAlso FieldLen <> "" Then
                            FileArray(xx, FieldLocNum) = Decimal.Parse(Microsoft.VisualBasic.Left(FieldLen, Len(FieldLen) - 1), CultureInfo.InvariantCulture).ToString("0.0", CultureInfo.InvariantCulture) + "m,"
                        End If
                        If UCase(Microsoft.VisualBasic.Right(FieldLen, 2)).Contains("FT") AndAlso FieldLen <> "" Then
                            FileArray(xx, FieldLocNum) = Decimal.Parse(Microsoft.VisualBasic.Left(FieldLen, Len(FieldLen) - 2), CultureInfo.InvariantCulture).ToString("0.0", CultureInfo.InvariantCulture) + "ft,"
                        End If

                    End If

                End If

                If FieldLocNum = FrequencyLocation Then
                    ' A frequency longer than three characters, such as "123.500,", is quoted as
                    ' "\"123.500\",". A lone "," is too short to change.
                    If (Microsoft.VisualBasic.Left(FileArray(xx, FieldLocNum), 1) <> Chr(34)) And (Microsoft.VisualBasic.Len(FileArray(xx, FieldLocNum))) > 3 Then
                        FileArray(xx, FieldLocNum) = Chr(34) + Microsoft.VisualBasic.Left(FileArray(xx, FieldLocNum), (Microsoft.VisualBasic.Len(FileArray(xx, FieldLocNum)) - 1)) + Chr(34) + ","
                    End If
                End If

                If FieldLocNum = ElevationLocation And CheckBox2.Checked = True Then
                    ' A "," means the elevation was empty, and a leading "0" covers values such as
                    ' "0m,". Both are looked up.
                    If FileArray(xx, FieldLocNum) = "," Or Microsoft.VisualBasic.Left(FileArray(xx, FieldLocNum), 1) = "0" Then
                        If ElevationCount = 0 Then
                            ' The log file is created only at the first lookup. It exists only
                            ' when ElevationCount is above 0, which is why its close below is
                            ' guarded.
                            Elevationfile = fso.CreateTextFile(CupPathName + Microsoft.VisualBasic.Left(CupFileName, Len(CupFileName) - 4) & "-ReWritten-Added Elevations.txt", True)
                            Elevationfile.writeline("The following Elevations were added to your file " + CupPathName + CupFileName)
                        End If
                        ' The lookup uses the source columns that the key maps to name, lat and lon
                        ' (key lines 1, 4 and 5). The result is read from Elevation, GoogleLat and
                        ' GoogleLong after the call.
                        Call GetElevationFromGoogle(FileArray(xx, FieldArray(1, 2)), FileArray(xx, FieldArray(4, 2)), FileArray(xx, FieldArray(5, 2)))
                        FileArray(xx, FieldLocNum) = Elevation + ","
                        ElevationArray(ElevationCount) = Elevation
                        ' Mid from character 2, for Len-3 characters, removes the name's quotes
                        ' and trailing comma: "\"Alpha\"," gives Alpha. Coordinates are rounded to
                        ' six places with invariant formatting.
                        Elevationfile.writeline(Microsoft.VisualBasic.Mid(FileArray(xx, FieldArray(1, 2)), 2, Microsoft.VisualBasic.Len(FileArray(xx, FieldArray(1, 2))) - 3) + Chr(9) + Chr(9) + Elevation + Chr(9) + Chr(9) & Math.Round(GoogleLat, 6).ToString(CultureInfo.InvariantCulture) & Chr(9) & Math.Round(GoogleLong, 6).ToString(CultureInfo.InvariantCulture))
                        ElevationCount = ElevationCount + 1
                    End If
                End If

                NewOutArray(xx, RecNum) = FileArray(xx, FieldLocNum)

                If xx = 199 Then
                    line = line
                End If
NextField:
                RecNum = RecNum + 1
            Loop

            If xx = 0 Then
                If CupFileExtn = ".LXC" Then
                    ' For .lxc, the first line skipped when reading is replaced by LxcHeader,
                    ' ahead of the column header.
                    newcupfile.Writeline(LxcHeader)
                End If
                newcupfile.Writeline(cupheader)
            Else
                FileLine = ""
                ColNum = 1
                Do While ColNum <> 16
                    FileLine = FileLine + NewOutArray(xx, ColNum)
                    ColNum += 1
                Loop
                ' A row of 15 empty fields is exactly 15 commas and is not written. Any joined row
                ' containing "name," is also left out, which drops the source header in row 1.
                If Microsoft.VisualBasic.Len(FileLine) > 15 Then
                    If InStr(FileLine, "name,") = 0 Then
                        newcupfile.Writeline(FileLine)
                    End If
                End If
            End If

            ProgressBar1.Value = xx

            ' The current waypoint name is shown without its quotes and trailing comma, using the
            ' same Mid trim as the log line.
            If Microsoft.VisualBasic.Len(NewOutArray(xx, 1)) > 0 Then AirportProcessing.Text = Microsoft.VisualBasic.Mid(NewOutArray(xx, 1), 2, Microsoft.VisualBasic.Len(NewOutArray(xx, 1)) - 3)
            ProgressBar1.Refresh()

            NewRecordCount += 1
            xx += 1
        Loop
        ' Any task section is written last, after all waypoint rows.
        If Oldcup <> "" Then newcupfile.Writeline(Oldcup)

        ' Closed first, so that the copy and Notepad see every line.
        newcupfile.close()
        If ElevationCount > 0 Then
            Elevationfile.close()
        End If

        ' The csv is copied under the source's extension, so the result exists both as
        ' -ReWritten.csv and as -ReWritten.cup or -ReWritten.lxc.
        fso.copyfile(CupPathName & Microsoft.VisualBasic.Left(CupFileName, Microsoft.VisualBasic.Len(CupFileName) - 4) & "-ReWritten.csv", CupPathName & Microsoft.VisualBasic.Left(CupFileName, Microsoft.VisualBasic.Len(CupFileName) - 4) & "-ReWritten" & CupFileExtn)

        ResultText = "Your fixed .CUP/.LXC file " + vbCrLf + vbCrLf + Microsoft.VisualBasic.Left(CupFileName, Microsoft.VisualBasic.Len(CupFileName) - 4) & "-ReWritten" + CupFileExtn + vbCrLf + vbCrLf + " is now available in the folder" + vbCrLf + vbCrLf + CupPathName + vbCrLf + vbCrLf
#Disable Warning BC42016 ' Conversion from 'String' to 'Object' is implied.

        If ElevationCount > 0 Then
            ResultText = ResultText + vbCrLf & ElevationCount & " Elevations have been added to the re-written file!" + vbCrLf + vbCrLf + "These can be reviewed in the file" + vbCrLf + vbCrLf + CupPathName + Microsoft.VisualBasic.Left(CupFileName, Len(CupFileName) - 4) & "-ReWritten-Added Elevations.txt"
        End If
#Enable Warning BC42016 ' Conversion from 'String' to 'Object' is implied.
        AirportProcessing.Text = ""
#Disable Warning BC42016 ' Conversion from 'String' to 'Object' is implied.
        CupFileLabel.Text = Microsoft.VisualBasic.Left(CupFileName, Microsoft.VisualBasic.Len(CupFileName) - 4) & "-ReWritten" + CupFileExtn
#Enable Warning BC42016 ' Conversion from 'String' to 'Object' is implied.
        CupFilePathLabel.Text = CupPathName
        ' CurrentCupFile now points at the rewritten file in the source folder.
        CurrentCupFile = CupFilePathLabel.Text + CupFileLabel.Text

        If ElevationCount > 0 Then
            ' Removing the four-character extension from CurrentCupFile gives the same name
            ' created above. For example, "Club-ReWritten.cup" becomes "Club-ReWritten-Added
            ' Elevations.txt".
            Process.Start("notepad.exe", """" & Microsoft.VisualBasic.Left(CurrentCupFile, Len(CurrentCupFile) - 4) & "-Added Elevations.txt""")
        End If

        CancelButton1.Visible = False
        ' ResultButton is placed 10% in from the left and 16% down, and covers 75% of the form's
        ' width and 45% of its height.
        ResultButton.Location = New Point(Me.Width * 0.1, Me.Height * 0.16)
        ResultButton.Width = Me.Width * 0.75
        ResultButton.Height = Me.Height * 0.45
        ResultButton.Visible = True
        ResultButton.BringToFront()
#Disable Warning BC42016 ' Conversion from 'Double' to 'Integer' is implied.
        ' OkButton sits inside ResultButton's lower right: 100 pixels in from its right edge and
        ' 14 pixels above its bottom.
        OkButton.Location = New Point(Me.Width * 0.1 + ResultButton.Width - 100, ResultButton.Bottom - (OkButton.Height + 14))
#Enable Warning BC42016 ' Conversion from 'Double' to 'Integer' is implied.
        OkButton.Visible = True
        OkButton.BringToFront()
        ProgressBar1.Refresh()
        ' FinishedProcess receives the summary, which includes the added-elevations note when any
        ' were added.
        FinishedProcess(ResultText)
        OkButton.Select()
    End Sub

End Class
