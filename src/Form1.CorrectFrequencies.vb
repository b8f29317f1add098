' Rewrites a waypoint file into a normalised copy, TempForChecking.cup under TextFilePath, after
' preparing the image folders beside it. When a CupX picture archive has just been unpacked, it
' rebuilds Protected Images from that archive and moves each file that CheckIfGoogleImage marks
' with IsGoogleImage = 4 into Downloaded Google Images. The waypoint pass finds each column's
' position in the source header, then rebuilds every line field by field. Quoted names and
' descriptions stay whole across inner commas, runway lengths and frequencies get fixed decimals,
' and "Copy of" picture names are emptied and logged to Picture Errors.txt. Each line's fields
' also go into OriginalData, whose latitude and longitude columns give the bounds passed to
' GetLatLongCoord.
Imports System.IO
Imports System.Threading
Imports System.Media
Imports System.IO.Compression
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D

Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' FinishedUnpacking = 1 means TextFilePath was already set by unpacking, and the waypoint file
    ''' is then read from that folder under CurrentCupFile's file name; otherwise it is read at
    ''' CurrentCupFile itself. The flag is cleared before parsing, so a later call takes the second
    ''' path unless something sets it again.
    ''' </summary>
    Sub CorrectFrequencies()

        If Not FinishedUnpacking = 1 Then
            ' Keeps the trailing backslash: for C:\Cups\alps.cup the last \ is at 8 and Left
            ' returns C:\Cups\, so the folder names below can be appended directly.
            TextFilePath = Strings.Left(CurrentCupFile, InStrRev(CurrentCupFile, "\"))
        End If

        ImageFolderLocation = TextFilePath & "New Images\pics\"
        ImageFolderLocation2 = TextFilePath & "Protected Images\"
        ImageFolderLocation3 = TextFilePath & "Downloaded Google Images\"

        ' ReDim discards earlier rows. Rows are waypoint lines (n), one for each line of the file
        ' read below and one empty row after them, and columns are output fields (p).
        ReDim OriginalData(Math.Max(5000, File.ReadAllLines(If(FinishedUnpacking = 1, TextFilePath & Mid(CurrentCupFile, InStrRev(CurrentCupFile, "\") + 1, 500), CurrentCupFile)).Length + 1), 20)

        t = 0
        n = 0

        ProgressBar1.Maximum = 10
        ProgressBar1.Value = 3

        Dim FinishedFile As Object
        Dim Count2 As Object
        Dim ImageFile As Object
        Dim c As Integer

        ' Folder housekeeping runs only when a file is named in either label and cup files are not
        ' being switched; ChangingCupFiles is cleared further down either way.
        If ChangingCupFiles <> 1 Then
            If Not CupFilePathLabel.Text = "" Or Not CupXFileLabel.Text = "" Then
                If Not IO.Directory.Exists(ImageFolderLocation) Then
                    IO.Directory.CreateDirectory(ImageFolderLocation)
                End If


                If Not IO.Directory.Exists(ImageFolderLocation2) Then
                    IO.Directory.CreateDirectory(ImageFolderLocation2)
                End If

                ' Kill with a wildcard throws when nothing matches, and Directory.Delete without
                ' recursion fails if subfolders remain; both errors are swallowed, and the folder
                ' is recreated empty just below.
                If IO.Directory.Exists(TextFilePath & "Downloaded Google Images") Then
                    Try
                        Kill(TextFilePath & "Downloaded Google Images\*.*")
                        IO.Directory.Delete(TextFilePath & "Downloaded Google Images")
                    Catch
                    End Try
                End If


                If Not IO.Directory.Exists(ImageFolderLocation3) Then
                    IO.Directory.CreateDirectory(ImageFolderLocation3)
                End If

                p = 0
                ' Counting first keeps Kill from running on an empty folder, where it would throw.
                p = IO.Directory.GetFiles(ImageFolderLocation).Count
                If p > 0 Then
                    Try
                        Kill(ImageFolderLocation & "*.*")
                    Catch
                    End Try
                End If

                If ChangingCupFiles = 1 Then
                    p = 0
                    p = IO.Directory.GetFiles(ImageFolderLocation2).Count
                    If p > 0 Then
                        If IO.File.Exists(TextFilePath & "Protected Images.zip") Then
                            IO.File.Delete(TextFilePath & "Protected Images.zip")
                        End If
                        ZipFile.CreateFromDirectory(ImageFolderLocation2, TextFilePath & "Protected Images.zip")
                    End If
                End If

                ' Runs only right after unpacking, while the unzip button still shows its prompt
                ' text, and rebuilds Protected Images from the archive named after CupXName.
                If FinishedUnpacking = 1 And UnzipBtn.Text = "Choose CupX File Name First" Then
                    ' The pics subfolder and the loose files are cleared first, so only what the
                    ' archive holds is there after extraction.
                    If IO.Directory.Exists(TextFilePath & "Protected Images\pics") Then
                        Try
                            Kill(TextFilePath & "Protected Images\pics\*.*")
                            IO.Directory.Delete(TextFilePath & "Protected Images\pics")
                        Catch
                        End Try
                    End If

                    If IO.Directory.Exists(TextFilePath & "Protected Images") Then
                        Try
                            Kill(TextFilePath & "Protected Images\*.*")
                        Catch
                        End Try
                    End If

                    ProgressBar1.Value = 6

                    AirportProcessing.Text = "Unpacking Protected Images. Please Wait"
                    AirportProcessing.Update()

                    Try
                        ' The archive is TextFilePath & CupXName & " Pics.zip"; if extraction
                        ' fails a message is shown and the steps after still run on whatever the
                        ' folder holds.
                        ZipFile.ExtractToDirectory(TextFilePath & CupXName & " " & "Pics.zip", TextFilePath & "Protected Images")
                    Catch
                        MsgBox("Zip File Error Here")
                    End Try

                    ProgressBar1.Value = 9

                    AirportProcessing.Text = "Moving Protected Images. Please Wait"
                    AirportProcessing.Update()

                    Try
                        ' With overwrite True, images in pics replace same-named ones in Protected
                        ' Images and end up one level up; errors such as a missing pics folder are
                        ' ignored.
                        My.Computer.FileSystem.MoveDirectory(TextFilePath & "Protected Images\pics", TextFilePath & "Protected Images", True)
                    Catch
                    End Try

                    Count2 = 0
                    ' Value is 9 here and grows by one per image, so a maximum of file count + 10
                    ' keeps it in range: 40 files give a maximum of 50 and a final value of 49.
                    ProgressBar1.Maximum = IO.Directory.GetFiles(ImageFolderLocation2).Count + 10

                    FinishedFile = fso.GetFolder(ImageFolderLocation2)
                    For Each ImageFile In FinishedFile.Files
                        ' CheckIfGoogleImage gets the file name through the shared field a and
                        ' answers through IsGoogleImage.
                        a = ImageFile.Name
                        AirportProcessing.Text = "Processing Image " & a
                        ProgressBar1.Value += 1
                        AirportProcessing.Update()
                        CheckIfGoogleImage()
                        If IsGoogleImage = 4 Then
                            My.Computer.FileSystem.MoveFile(ImageFolderLocation2 & a, ImageFolderLocation3 & a)
                            Count2 += 1
                        End If
                    Next

                    AirportProcessing.Text = ""
                    AirportProcessing.Update()
                    Try
                        ' Cuts \pics\ off ImageFolderLocation, so C:\Cups\New Images\pics\ becomes
                        ' C:\Cups\New Images, and deletes that folder with everything in it.
                        IO.Directory.Delete(Strings.Left(ImageFolderLocation, InStrRev(ImageFolderLocation, "\pics") - 1), True)
                    Catch
                    End Try
                End If


            End If
        End If

        ChangingCupFiles = 0

        ProgressBar1.Value = 8

        QuoteChar = Chr(34)

        FilePath = TextFilePath & "TempForChecking.cup"

        FilePath3 = TextFilePath & "Picture Errors.txt"

        If FinishedUnpacking = 1 Then
            MyDataFile = fso.OpenTextFile(TextFilePath & Mid(CurrentCupFile, InStrRev(CurrentCupFile, "\") + 1, 500))
        Else
            MyDataFile = fso.OpenTextFile(CurrentCupFile)
        End If

        ' CreateText replaces any earlier TempForChecking.cup and Picture Errors.txt; these two
        ' writers and the reader are closed together at the end.
        MyFile2 = File.CreateText(FilePath)

        MyFile3 = File.CreateText(TextFilePath & "Picture Errors.txt")

        FinishedUnpacking = 0
        n = 1
        n1 = 0
        n2 = 1
        tt = 0
        MinLat = 0
        MaxLat = 0
        MinLong = 0
        MaxLong = 0

        LxcHeader = ""

        CopyOfPicsRemoved = 0

        ' LXC files carry one extra line before the column header; it is kept in LxcHeader, and
        ' this method does not write it out.
        If UCase(Strings.Right(CurrentCupFile, 4)) = ".LXC" Then
            LxcHeader = MyDataFile.Readline
        End If

        ' a now holds the source column header. The four checks below are substring searches, so a
        ' flag is 1 only when that name appears nowhere in the header line.
        a = MyDataFile.Readline

        RunWayWidthWarning = 0

        If InStr(1, a, "rwwidth") = 0 Then
            RunWayWidthWarning = 1
        End If

        DateWarning = 0

        If InStr(1, a, "date") = 0 Then
            DateWarning = 1
        End If

        UserDataWarning = 0

        If InStr(1, a, "userdata") = 0 Then
            UserDataWarning = 1
        End If

        PicsWarning = 0

        If InStr(1, a, "pics") = 0 Then
            PicsWarning = 1
        End If

        ' The output always gets this full 15-column header, whatever order or count of columns
        ' the source has.
        MyFile2.writeline("name,code,country,lat,lon,elev,style,rwdir,rwlen,rwwidth,freq,desc,date,userdata,pics")

        n = 1

        ' The first pass (n = 1) reads nothing and parses the header already in a; each later pass
        ' reads one line. A file holding only its header ends the loop before that first pass, so
        ' the column indices keep their earlier values.
        While MyDataFile.AtEndOfStream = 0
            If n = 1 Then
                tt = 1
                ' n1 sits on the previous comma (0 at the start) and tt is the 1-based column
                ' number. For name,code,freq, name is column 1 and code 2; when no comma remains
                ' n2 becomes 5000, so Mid takes the rest, freq, as column 3, and the check below
                ' then exits. A column that is not found keeps whatever index it held before.
                n2 = InStr(n1 + 1, a, ",")

                While Not (n2 = 0)
                    b = Mid(a, n1 + 1, (n2 - n1) - 1)
                    If b = "name" Then
                        NameNum = tt
                    End If
                    If b = "freq" Then
                        FreqNum = tt
                    End If
                    If b = "rwwidth" Then
                        WidthNum = tt
                    End If
                    If b = "desc" Then
                        DescNum = tt
                    End If
                    If b = "date" Then
                        DateNum = tt
                    End If
                    If b = "userdata" Then
                        UserDataNum = tt
                    End If
                    If b = "pics" Then
                        PicsNum = tt
                    End If

                    If n2 = 5000 Then
                        Exit While
                    End If
                    n1 = n2

                    n2 = InStr(n1 + 1, a, ",")
                    If n2 = 0 Then
                        n2 = 5000
                    End If
                    tt += 1
                End While

                ' tt back to 0 means the data lines start outside the task section.
                tt = 0
                b = Mid(a, n1 + 1, 500)
            Else
                a = MyDataFile.Readline

                ' Turns each empty quoted field into an empty one, so a,"",b becomes a,,b and a
                ' bare pair of quotes never reaches the quote handling or Decimal.Parse below.
                If InStr(1, a, ","""",") > 0 Then
                    a = Replace(a, ","""",", ",,", 1)
                End If

                ' Once a Related Tasks marker is seen, tt stays 1, and every later line is copied
                ' to the output unchanged and kept whole in column 1 of its row. A marker at the
                ' very start of a line fails the test above 1, goes to the field loop, which sets
                ' tt, and an empty line is written in its place.
                If InStr(1, a, "---Related Tasks---") > 1 Or tt = 1 Then
                    p = 1
                    tt = 1
                    MyFile2.writeline(a)
                    OriginalData(n, 1) = a
                Else
                    ' A line without a comma, such as a blank one, holds no waypoint: it is skipped
                    ' and n stays on its row. Only a task marker goes on.
                    If InStr(1, a, ",") = 0 And InStr(1, a, "Related Tasks") = 0 Then Continue While
                    AirportProcessing.Text = "Processing Turnpoint " & Split(a, ",")(0)
                    AirportProcessing.Update()
                    ' t counts source columns and p output columns (1 to 15). They advance
                    ' together except where a branch below moves p forward to realign a column,
                    ' and the loop ends when p reaches 16. n1 is the start of the current field
                    ' and n2 the comma that ends it.
                    t = 1
                    n1 = 1
                    n2 = InStr(n1 + 1, a, ",")
                    x = ""

                    p = 1

                    While Not (p = 16)
                        If InStr(1, a, "Related Tasks") > 0 Then
                            b = a
                            tt = 1
                            Exit While
                        End If

                        If Not n2 = 0 Then
                            If n1 = n2 Then
                                b = ""
                            Else
                                ' A field runs from n1 up to, but not including, the comma at n2;
                                ' two adjacent commas give n1 = n2 and an empty field.
                                b = Mid(a, n1, n2 - n1)
                            End If

                            ' A 0 in the eighth source column (rwdir in the written header)
                            ' becomes empty.
                            If t = 8 And b = "0" Then
                                b = ""
                            End If

                            If t = NameNum Then

                                ' And binds tighter than Or, so this reads: starts with a quote,
                                ' or ends with one and is not empty. The field is then widened to
                                ' one past the next quote after n1 + 1, so commas inside the
                                ' quotes stay in it: "Hill, North",HN first splits at 6 as "Hill,
                                ' then the closing quote at 13 gives n2 = 14 and the whole quoted
                                ' name. With no further quote, it falls back to the next comma.
                                If Strings.Left(b, 1).Contains(QuoteChar) Or Strings.Right(b, 1).Contains(QuoteChar) And Not (b = "") Then
                                    n2 = InStr(n1 + 1, a, QuoteChar) + 1
                                    If n2 = 1 Then
                                        n2 = InStr(n1 + 1, a, ",")
                                    End If
                                    b = Mid(a, n1, n2 - n1)
                                End If

                                ' Wrapping and then stripping one pair of quotes leaves a fully
                                ' quoted field as it was: "Hill, North" becomes ""Hill, North""
                                ' and then "Hill, North" again.
                                If Strings.Left(b, 1).Contains(QuoteChar) Or Strings.Right(b, 1).Contains(QuoteChar) Then
                                    b = QuoteChar & b & QuoteChar
                                End If

                                If Strings.Left(b, 2).Contains(QuoteChar & QuoteChar) Then
                                    b = Mid(b, 2, Len(b) - 2)
                                End If
                            ElseIf t = FreqNum - 1 Or t = FreqNum - 2 Then
                                If UCase(Strings.Right(b, 2)).Contains("MM") Then
                                    b = Strings.Left(b, Len(b) - 1)
                                End If

                                If InStr(1, b, ".0") = 0 Then
                                    If UCase(Strings.Right(b, 1)).Contains("M") And Not (b = "") Then
                                        b = Decimal.Parse(Strings.Left(b, Len(b) - 1), CultureInfo.InvariantCulture).ToString("0.0", CultureInfo.InvariantCulture) & "m"
                                    End If
                                    If UCase(Strings.Right(b, 2)).Contains("FT") And Not (b = "") Then
                                        b = Decimal.Parse(Strings.Left(b, Len(b) - 2), CultureInfo.InvariantCulture).ToString("0.0", CultureInfo.InvariantCulture) & "ft"
                                    End If
                                End If
                            ElseIf t = FreqNum - 1 And p = 10 Then

                                If RunWayWidthWarning = 0 Then
                                    b = ""
                                End If
                            ElseIf t = FreqNum Then
                                ' A quoted frequency is widened to its closing quote, so a decimal
                                ' comma is read whole. The first comma becomes a point, the quotes
                                ' are dropped, and the number is rewritten with three decimals and
                                ' quoted again: "122,5" gives "122.500". p is then set to 11, the
                                ' freq column of the written header; an unquoted frequency is
                                ' passed through as it is.
                                If Strings.Left(b, 1).Contains(QuoteChar) Or Strings.Right(b, 1).Contains(QuoteChar) And Not b = "" Then
                                    n2 = InStr(n1 + 1, a, QuoteChar) + 1
                                    b = Mid(a, n1, n2 - n1)
                                    c = InStr(1, b, ",")
                                    If c > 0 Then
                                        b = Strings.Left(b, c - 1) & "." & Mid(b, c + 1, 20)
                                    End If
                                    If Strings.Left(b, 1).Contains(QuoteChar) Then
                                        b = Mid(b, 2, Len(b) - 2)
                                    End If
                                    b = Decimal.Parse(b, CultureInfo.InvariantCulture).ToString("0.000", CultureInfo.InvariantCulture)
                                    b = QuoteChar & b & QuoteChar
                                    p = 11
                                End If
                            ElseIf t = DescNum Then
                                If Strings.Left(b, 1).Contains(QuoteChar) Or Strings.Right(b, 1).Contains(QuoteChar) And Not (b = "") Then
                                    n2 = InStr(n1 + 1, a, QuoteChar) + 1
                                    If n2 = 1 Then
                                        n2 = InStr(n1 + 1, a, ",")
                                    End If
                                    b = Mid(a, n1, n2 - n1)
                                End If
                                If Strings.Left(b, 1).Contains(QuoteChar) Or Strings.Right(b, 1).Contains(QuoteChar) Then
                                    b = QuoteChar & b & QuoteChar
                                End If
                                If Strings.Left(b, 2).Contains(QuoteChar & QuoteChar) Then
                                    b = Mid(b, 2, Len(b) - 2)
                                End If
                                If Not t = 12 Then
                                    p = 12
                                End If
                            Else
                                ' Quotes around the second column are dropped: "ABC" becomes ABC.
                                If t = 2 Then
                                    If Strings.Left(b, 1).Contains(QuoteChar) Or Strings.Right(b, 1).Contains(QuoteChar) Then
                                        b = Mid(b, 2, Len(b) - 2)
                                    End If
                                End If
                                If t > 2 Then
                                    If Not n1 = 1 Then
                                        If n6 = ",," Then
                                            n1 = n1
                                            n2 = n1
                                            b = ""
                                        End If
                                    End If
                                End If
                            End If
                        End If

                        ' Output columns 13 to 15 are emptied when the source header lacks date,
                        ' userdata or pics; this tests p before the lines below move p to the
                        ' matching source column.
                        If DateWarning = 1 And p = 13 Then
                            b = ""
                        End If

                        If UserDataWarning = 1 And p = 14 Then
                            b = ""
                        End If

                        If PicsWarning = 1 And p = 15 Then
                            b = ""
                        End If

                        ' When t reaches the source column for date, userdata or pics, p moves to
                        ' that output column, so these columns fill 13 to 15 even when they sit
                        ' elsewhere in the source.
                        If t = DateNum Then
                            p = 13
                        End If

                        If t = UserDataNum Then
                            p = 14
                        End If

                        If t = PicsNum Then
                            p = 15
                        End If

                        ' A picture value containing Copy of is counted, and name - value is
                        ' logged to Picture Errors.txt. The name is the text between the first two
                        ' quotes of the line, so "Alpha",... logs Alpha; the line is expected to
                        ' begin with a quoted name.
                        If p = 15 And PicsWarning <> 1 And Not b = "" Then
                            If t = PicsNum Then
                                If InStr(1, b, "Copy of") > 0 Then
                                    CopyOfPicsRemoved += 1
                                    MyFile3.writeline(Mid(a, 2, InStr(3, a, Chr(34)) - 2) & " - " & b)
                                    b = ""
                                End If

                                ' Quotes the value unless both ends already hold a quote, so
                                ' pic1.jpg becomes "pic1.jpg", and a value emptied above is
                                ' written as a quoted empty field.
                                If Not Strings.Left(b, 1).Contains(QuoteChar) Or Not Strings.Right(b, 1).Contains(QuoteChar) Then
                                    b = QuoteChar & b & QuoteChar
                                End If
                            End If
                        End If

                        ' Every pass adds the field and a comma, so the last comma is cut before
                        ' the line is written.
                        x = x & b & ","

                        If Not b = "," Then
                            OriginalData(n, p) = b
                        End If

                        ' The next field starts just after the comma. With no comma left, n2 is
                        ' set 500 past n1 so Mid takes the rest of the line; later passes start
                        ' past the end, get empty fields, and pad the line until p reaches 16.
                        n1 = n2 + 1
                        n2 = InStr(n1, a, ",")
                        t += 1
                        p += 1
                        If n2 = 0 Then
                            n2 = 500 + n1
                        End If

                    End While

                    ' The marker line writes a blank line here; a rebuilt line of two characters
                    ' or fewer is not written at all.
                    If tt = 1 Then
                        MyFile2.writeline()
                    Else
                        If Len(x) > 2 Then
                            MyFile2.writeline(Strings.Left(x, Len(x) - 1))
                        End If

                        x = Nothing

                        ' Latitude is read from column 4 as its first four characters, negative
                        ' when it ends in S: 5107.830N gives 5107 and 3345.000S gives -3345. The
                        ' first waypoint seeds both bounds while MinLat is still 0.
                        If n > 1 Then
                            c = 0
                            If MinLat = 0 Then
                                If Strings.Right(OriginalData(n, 4), 1) = "S" Then
                                    MinLat = CInt(Strings.Left(OriginalData(n, 4), 4)) * -1
                                Else
                                    MinLat = CInt(Strings.Left(OriginalData(n, 4), 4))
                                End If
                                MaxLat = MinLat
                            End If
                            If Strings.Right(OriginalData(n, 4), 1) = "S" Then
                                c = CInt(Strings.Left(OriginalData(n, 4), 4)) * -1
                            Else
                                c = CInt(Strings.Left(OriginalData(n, 4), 4))
                            End If
                            If MinLat > c Then
                                MinLat = c
                            End If
                            If MaxLat < c Then
                                MaxLat = c
                            End If
                        End If

                        ' Longitude takes five characters from column 5, negative for W:
                        ' 00123.456W gives -123.
                        If n > 1 Then
                            c = 0
                            If MinLong = 0 Then
                                If Strings.Right(OriginalData(n, 5), 1) = "W" Then
                                    MinLong = CInt(Strings.Left(OriginalData(n, 5), 5)) * -1
                                Else
                                    MinLong = CInt(Strings.Left(OriginalData(n, 5), 5))
                                End If
                                MaxLong = MinLong
                            End If
                            If Strings.Right(OriginalData(n, 5), 1) = "W" Then
                                c = CInt(Strings.Left(OriginalData(n, 5), 5)) * -1
                            Else
                                c = CInt(Strings.Left(OriginalData(n, 5), 5))
                            End If
                            If MinLong > c Then
                                MinLong = c
                            End If
                            If MaxLong < c Then
                                MaxLong = c
                            End If
                        End If
                    End If
                End If
            End If
            ' n counts the header pass too, so the first waypoint lands in row 2.
            n += 1
        End While

        ' Dividing by 100 puts the leading digits before the point: 5107 becomes 51.07 and -123
        ' becomes -1.23.
        MinLat = MinLat / 100
        MaxLat = MaxLat / 100
        MinLong = MinLong / 100
        MaxLong = MaxLong / 100

        ' When CheckBox1 is ticked and all four entries are filled in, they replace the computed
        ' bounds as whole numbers from the first two characters of each latitude and three of each
        ' longitude, negative for S or W: a Lat1 starting 45 and ending in S gives -45.
        If CheckBox1.Checked Then
            If Not Lat1 = "" And Not Lat2 = "" And Not Long1 = "" And Not Long2 = "" Then
                If Strings.Right(Lat1, 1) = "S" Then
                    MinLat = CInt(Strings.Left(Lat1, 2)) * -1
                Else
                    MinLat = CInt(Strings.Left(Lat1, 2))
                End If

                If Strings.Right(Lat2, 1) = "S" Then
                    MaxLat = CInt(Strings.Left(Lat2, 2)) * -1
                Else
                    MaxLat = CInt(Strings.Left(Lat2, 2))
                End If

                If Strings.Right(Long1, 1) = "W" Then
                    MinLong = CInt(Strings.Left(Long1, 3)) * -1
                Else
                    MinLong = CInt(Strings.Left(Long1, 3))
                End If

                If Strings.Right(Long2, 1) = "W" Then
                    MaxLong = CInt(Strings.Left(Long2, 3)) * -1
                Else
                    MaxLong = CInt(Strings.Left(Long2, 3))
                End If
            End If
        End If

        ' n ends one past the last row used: a header and three waypoints leave n at 5, and
        ' skipped comma-less lines do not count.
        NumberOfLines = n

        a = OriginalData(1, 1)

        GetLatLongCoord(MinLat, MaxLat, MinLong, MaxLong)

        CorrectionMessage = "Finished Correcting" & vbCr & vbLf

        ' The note appears only when at least one Copy of picture name was emptied above.
        If CopyOfPicsRemoved > 0 Then
            CorrectionMessage = CorrectionMessage & "NOTE:- " & CopyOfPicsRemoved & " " & Chr(34) & "Copy of pics" & Chr(34) & " Filenames Removed - not valid!"
        End If

        ' All three streams are closed here, after the bounds and message are set.
        MyFile2.close()

        MyFile3.close()

        MyDataFile.close()

        ProgressBar1.Value = 10

    End Sub
End Class
