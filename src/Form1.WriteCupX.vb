Imports System.IO
Imports System.IO.Compression

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Sub ExtractWidth()
        ' The row 2 latitude (column 4) ending in "S" with a longitude below 90 selects the
        ' compact layout. NamibiaRun is only ever raised here and never cleared.
        If Microsoft.VisualBasic.Right(OriginalData(2, 4), 1) = "S" And Microsoft.VisualBasic.Left(OriginalData(2, 5), 3) * 1 < 90 Then
            NamibiaRun = 1
        End If
        ' Offsets for "x<ww>m" or "x <ww>m". In the compact case "x25m" gives m 3 past x and reads
        ' 2 chars at x+1. Otherwise "x 25m" gives m 4 past x and reads at x+2. Only two-digit
        ' widths are matched.
        If NamibiaRun = 1 Then
            ParseRwyWidth1 = 3
            ParseRwyWidth2 = 1
        Else
            ParseRwyWidth1 = 4
            ParseRwyWidth2 = 2
        End If
        n = 2
        Do While n < NumberOfLines
            RwyWidth1 = 0
            RwyWidth2 = 0
            ' Column 12 is the desc field, searched for up to two "AxWm" dimension pairs. The
            ' larger width goes to rwwidth (column 10).
            a = OriginalData(n, 12)
            bb = InStr(1, a, "x", 0) 'finds the loc of the x
            c = InStr(bb + 1, a, "m", 0) 'finds the loc of the m. C denotes it is the second element in the array
            If bb > 0 And c > 0 Then
                If c - bb = ParseRwyWidth1 Then
                    If IsNumeric(Mid(a, bb + ParseRwyWidth2, 1)) Then
                        RwyWidth1 = Mid(a, bb + ParseRwyWidth2, 2)
                        ' Looks for a second runway dimension after the first "x"; if none is
                        ' found RwyWidth2 stays 0.
                        bb = InStr(bb + 1, a, "x", 0)
                        c = InStr(bb + 1, a, "m", 0)
                        If c - bb = ParseRwyWidth1 Then
                            If IsNumeric(Mid(a, bb + ParseRwyWidth2, 1)) Then
                                RwyWidth2 = Mid(a, bb + ParseRwyWidth2, 2)
                            End If
                        End If
                        ' With "x25m" and "x18m" the larger value 25 is written as "25.0m".
                        If RwyWidth1 > RwyWidth2 Then
                            OriginalData(n, 10) = RwyWidth1 + ".0m"
                        Else
                            OriginalData(n, 10) = RwyWidth2 + ".0m"
                        End If
                    End If
                End If
            End If
            n += 1
        Loop
    End Sub

    Public Sub WriteFile()
        CurrentCupFile = CupFilePathLabel.Text & CupFileLabel.Text
        TextFilePath = Microsoft.VisualBasic.Left(CurrentCupFile, InStrRev(CurrentCupFile, "\"))
        GoogleAPIKey = APILabel.Text
        Lat1 = TextBoxLat1.Text
        Lat2 = TextBoxLat2.Text
        Long1 = TextBoxLong1.Text
        Long2 = TextBoxLong2.Text
        ZoomLevel = ZoomTextBox1.Text
        NumImages = CInt(ImageNum.Text)
        WriteVariables()

        fso = CreateObject("Scripting.FileSystemObject")
        PicsPath = TextFilePath & "New Images\pics"
        QuoteChar = Chr(34)
        FileName = CurrentCupFile
        CorrectFrequencies()

        'Following code extracts runway width from notes if said data is there
        If Microsoft.VisualBasic.Left(Microsoft.VisualBasic.Right(CurrentCupFile, 5), 1) = "-" Then
            a = a
            ExtractWidth()
        End If
        GetGoogleMapsImages()

        MyFile = File.CreateText(TextFilePath & "points.cup")

        If LxcHeader = "" Then
            FileKey = ".cup"
        Else
            FileKey = ".lxc"
        End If

        ' Second file denoting a file updated with boarder BS
        If CheckBox1.Checked Then
            BoarderBoxString = Lat1 & Long1 & Lat2 & Long2
            ' Drops the last four characters (the extension) and appends the box corners so the
            ' output name records the filter that was used.
            MyFile2 = File.CreateText(Microsoft.VisualBasic.Left(CurrentCupFile, Len(CurrentCupFile) - 4) & " Updated Box " & BoarderBoxString & FileKey)

        Else
            MyFile2 = File.CreateText(Microsoft.VisualBasic.Left(CurrentCupFile, Len(CurrentCupFile) - 4) & " Updated" & FileKey)

        End If

        If LxcHeader <> "" Then
            MyFile2.writeline(LxcHeader)
        End If
        MyFile.writeline("name,code,country,lat,lon,elev,style,rwdir,rwlen,rwwidth,freq,desc,date,userdata,pics")
        MyFile2.writeline("name,code,country,lat,lon,elev,style,rwdir,rwlen,rwwidth,freq,desc,date,userdata,pics")

        ' t is the 1-based column (1..15) of the current row, and tt flags that the Related Tasks
        ' section has been reached. c accumulates the comma-joined row.
        t = 1
        tt = 0
        IncludedWaypoints = 0

        xx = ""
        c = Nothing

        n = 2

        If Microsoft.VisualBasic.Right(OriginalData(2, 4), 1).Contains("S") And CInt(Microsoft.VisualBasic.Left(OriginalData(2, 5), 3) * 1) < 90 Then
            NamibiaRun = 1
        Else
            NamibiaRun = 0
        End If

        ' Each pass handles one cell. The GoTo below skips the row advance, so n moves on only
        ' once a row is finished or rejected.
        Do While n < NumberOfLines + 1

            b = Microsoft.VisualBasic.Trim(OriginalData(n, t))

            ' b is the entry in each cell then being read on.

            If InStr(1, b, "Related Tasks") > 0 Or tt = 1 Then   'if at a related tasks stage then writes to file
                tt = 1

                MyFile.writeline(b)
                MyFile2.writeline(b)
            ElseIf b = "" And t = 1 Then
                xx = ""
                Exit Do
            Else

                'if not a related tasks section, will test to see if current waypoint within set boarder specified. If it is, then writes to file

                LatPos = CInt(Microsoft.VisualBasic.Left(OriginalData(n, 4), 2) * 1) ' Changes it from a string to a number...
                LongPos = CInt(Microsoft.VisualBasic.Left(OriginalData(n, 5), 3) * 1)

                If CheckBox1.Checked Then
                    BoarderBoxString = Lat1 & Long1 & Lat2 & Long2
                    Lat3 = CInt(Microsoft.VisualBasic.Left(Lat1, 2))
                    Lat4 = CInt(Microsoft.VisualBasic.Left(Lat2, 2))
                    Long3 = CInt(Microsoft.VisualBasic.Left(Long1, 3))
                    Long4 = CInt(Microsoft.VisualBasic.Left(Long2, 3))

                    x = 0
                    ' x counts the two corner tests, and a row is kept only when it is inside both
                    ' corners. For example, a box of 30..35 / 015..020 keeps 33/017.
                    If LatPos >= Lat3 And LongPos >= Long3 Then
                        x = x + 1
                    End If
                    If LatPos <= Lat4 And LongPos <= Long4 Then
                        x = x + 1
                    End If

                Else
                    x = 2
                End If
                If Not CheckBox1.Checked Then
                    x = 2
                End If

                ' AU rows whose code does not start with "Y" are always excluded, box or not.
                If Not Microsoft.VisualBasic.Left(OriginalData(n, 2), 1).Contains("Y") And UCase(OriginalData(n, 3)) = "AU" Then
                    x = 0
                End If

                If x >= 2 Then
                    c = c & OriginalData(n, t) & ","
                    t += 1
                    ' After column 15 the trailing comma is removed and the full row is written to
                    ' both files.
                    If t > 15 Then
                        c = Microsoft.VisualBasic.Left(c, Len(c) - 1)
                        MyFile.writeline(c)
                        MyFile2.writeline(c)
                        IncludedWaypoints += 1
                    Else
                        GoTo NextColumn
                    End If
                End If

            End If

            t = 1
            n += 1
            xx = c
            c = ""
NextColumn:
            a = ""
        Loop


        ' Adds the section marker to points.cup only, and only when no Related Tasks section was
        ' copied from the source.
        If xx <> "-----Related Tasks-----" And tt = 0 Then
            MyFile.writeline("-----Related Tasks-----")
        End If
        MyFile.Close()
        MyFile2.Close()

        ' Needs points.cup closed above, and BoarderBoxString set, before packing.
        CreateCupXFile()
        ProgressBar1.Value = ProgressBarMax
    End Sub

    Public Sub CreateCupXFile()
        If CheckBox1.Checked Then
            ' Mirrors the naming used for MyFile2 so the .cupx sits beside the updated .cup.
            FileName2 = Microsoft.VisualBasic.Left(CurrentCupFile, Len(CurrentCupFile) - 4) & " Updated Box " & BoarderBoxString & ".cupx"
        Else
            FileName2 = Microsoft.VisualBasic.Left(CurrentCupFile, Len(CurrentCupFile) - 4) & " Updated.cupx"
        End If

        UnzipBtn.Text = "Choose CupX File Name First"

        TextFilePath = Microsoft.VisualBasic.Left(CurrentCupFile, InStrRev(CurrentCupFile, "\"))

        CupFileName = TextFilePath & "points.cup"
        ImageFolderLocation = TextFilePath & "New Images\pics"
        ImageFolderLocationRoot = TextFilePath & "New Images"

        ' Stale zips are removed because ZipFile.CreateFromDirectory throws if its target already
        ' exists.
        If Dir(TextFilePath & "points.zip") <> "" Then
            Kill(TextFilePath & "points.zip")
        End If
        If Dir(TextFilePath & "pictures.zip") <> "" Then
            Kill(TextFilePath & "pictures.zip")
        End If

        ' An empty file is created first so that Update mode has an archive to open and add the
        ' points.cup entry to, stored under its bare file name.
        MyFile = File.CreateText(TextFilePath & "points.zip")
        MyFile.Close()

        Using zipToOpen As New FileStream(TextFilePath & "points.zip", FileMode.OpenOrCreate)
            Using archive As New ZipArchive(zipToOpen, ZipArchiveMode.Update)
                archive.CreateEntryFromFile(CupFileName, IO.Path.GetFileName(CupFileName), CompressionLevel.Optimal)
            End Using
        End Using

        ' The whole New Images folder is archived, including its pics subfolder.
        ZipFile.CreateFromDirectory(ImageFolderLocationRoot, TextFilePath & "pictures.zip")

        strPicsZip = TextFilePath & "pictures.zip"
        strCupZip = TextFilePath & "points.zip"
        strCupxFile = FileName2

        ZipFiles(strCupxFile, strPicsZip, strCupZip)

    End Sub
End Class
