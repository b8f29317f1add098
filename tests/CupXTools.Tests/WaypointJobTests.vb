''' <summary>
''' Tests drive the waypoint tool's form end to end: each test sets up a folder from NewHome, writes
''' input files and an ini with WriteIni, opens the form with StartForm, and presses named controls,
''' sometimes through a file chooser. Afterwards the test checks label text, the result text and the
''' files written into that folder. The tests cover picking a file, format fixes, unpacking and
''' repacking CupX archives, and image reports. Several steps reuse one form, so the order of clicks
''' inside a Using block is part of each case.
''' </summary>
Public Class WaypointJobTests

    <Fact>
    Public Sub SelectCupFileShowsItsNameAndFolder()
        Dim home = NewHome()
        Dim cup = Path.Combine(home, "Alps.cup")
        ' A 15-field row under Header, so the file needs no format fix and selecting it only
        ' updates the labels and the ini.
        File.WriteAllLines(cup, {Header, """Alpha Field"",""ALPHA"",DE,4735.100N,01020.250E,820.0m,2,090,800.0m,20.0m,""123.500"",""Grass"",,,"})
        WriteIni(home, "")
        Using form = StartForm()
            ClickAndChoose(form, "SelectCupBtn", cup)
            Assert.Equal("Alps.cup", Control(form, "CupFileLabel").Text)
            ' The folder label keeps a trailing backslash, separate from the file name label.
            Assert.Equal(Win(home) & "\", Control(form, "CupFilePathLabel").Text)
        End Using
        ' Checked after the Using block ends, so it tests what is left in the ini once the form is
        ' disposed.
        Assert.Contains("CurrentCupFile = " & Win(cup), File.ReadAllText(Path.Combine(home, "Documents", "CupX Tools", "CupX Tools.ini")))
    End Sub

    <Fact>
    Public Sub FormatFixOfAThirteenColumnFileGivesFifteenColumns()
        Dim home = NewHome()
        Dim cup = Path.Combine(home, "Old.cup")
        ' Thirteen columns: no runway width and one fewer trailing field. In the expected output
        ' an empty field appears after rwlen and another at the end. Delta's rwlen "650m" becomes
        ' "650.0m", but Foxtrot's elevation "510m" stays as written. Foxtrot's quoted empty
        ' frequency becomes a bare empty field.
        File.WriteAllLines(cup, {"name,code,country,lat,lon,elev,style,rwdir,rwlen,freq,desc,userdata,pics",
            """Delta Strip"",""DELTA"",DE,4830.500N,01210.250E,,2,090,650m,""123.450"",""Grass"",,",
            """Foxtrot"",""FOX"",DE,4831.500N,01211.250E,510m,1,,,"""",""Field"",,",
            "-----Related Tasks-----", """Delta Task"",""DELTA"",""FOX""", "Options,NoStart=12:00:00"})
        WriteIni(home, "")
        Using form = StartForm()
            ClickAndChoose(form, "FixLxcCup", cup)
            ' The first result only reports the old format; the rewrite happens when OkButton4
            ' confirms it.
            Assert.Contains("older SeeYou Format", Result(form))
            Click(form, "OkButton4")
            Assert.Contains("Old-ReWritten.CUP", Result(form))
        End Using
        ' The task section after the marker line, and the Options line, must come through
        ' unchanged.
        Assert.Equal({Header,
            """Delta Strip"",""DELTA"",DE,4830.500N,01210.250E,,2,090,650.0m,,""123.450"",""Grass"",,,",
            """Foxtrot"",""FOX"",DE,4831.500N,01211.250E,510m,1,,,,,""Field"",,,",
            "-----Related Tasks-----", """Delta Task"",""DELTA"",""FOX""", "Options,NoStart=12:00:00"},
            File.ReadAllLines(Path.Combine(home, "Old-ReWritten.CUP")))
    End Sub

    <Fact>
    Public Sub FormatFixOfAnLxcFileKeepsItsWaypoints_AlsoMoreThan5000()
        Dim home = NewHome()
        Dim lxc = Path.Combine(home, "Club.lxc")
        ' The leading "<!name=" line and the header must survive in place, ahead of the waypoint
        ' rows.
        File.WriteAllLines(lxc, {"<!name=Club Sites;version=01.12.2026", Header,
            """Golf"",""GOLF"",DE,4735.100N,01020.250E,820.0m,2,090,800.0m,20.0m,""123.500"",""Grass"",,,",
            """Hotel"",""HOTEL"",DE,4755.100N,01020.250E,980.0m,3,,,,""122.000"",""Hill"",,,"}.Concat(
            Enumerable.Repeat("""India"",""INDIA"",DE,4755.100N,01020.250E,980.0m,3,,,,,,,,", 5000)))
        WriteIni(home, "")
        Using form = StartForm()
            ClickAndChoose(form, "FixLxcCup", lxc)
            Click(form, "OkButton4")
        End Using
        Dim lines = File.ReadAllLines(Path.Combine(home, "Club-ReWritten.LXC"))
        Assert.StartsWith("<!name=", lines(0))
        Assert.Equal(Header, lines(1))
        ' Only the first field of each row is compared, which checks that no row is dropped,
        ' duplicated or reordered.
        Assert.Equal({"""Golf""", """Hotel"""}.Concat(Enumerable.Repeat("""India""", 5000)), lines.Skip(2).Select(Function(l) l.Split(","c)(0)))
    End Sub

    <Fact>
    Public Sub SelectingAFileWithAnUnknownHeaderRewritesItThroughTheFormatKey_WithItsOwnLatLonColumnsAndElevation()
        Dim home = NewHome()
        Dim cup = Path.Combine(home, "Odd.cup")
        ' The unknown header has lat and lon in columns 3 and 4 and country in column 5. The
        ' elevation field is empty, so with elevation enabled the tool has to supply one.
        File.WriteAllLines(cup, {"name,code,lat,lon,country,elev,style,rwdir,rwlen,rwwidth,freq,desc,date,userdata,pics", """India"",""INDIA"",4735.100N,01020.250E,DE,,2,090,800.0m,20.0m,""123.500"",""Grass"",,,"})
        WriteIni(home, "", elevation:=True)
        Using form = StartForm()
            ClickAndChoose(form, "SelectCupBtn", cup)
            ' OkButton4 produces FormatKey.txt, which the test edits before OKButton6 applies it.
            Click(form, "OkButton4")
            Dim key = Path.Combine(home, "FormatKey.txt")
            ' The user numbers the fields as they stand in the file, and leaves a blank line at the end.
            File.WriteAllText(key, File.ReadAllText(key).Replace("country 3", "country 5").Replace("lat 4", "lat 3").Replace("lon 5", "lon 4") & Environment.NewLine)
            Click(form, "OKButton6")
            ' The rewritten file becomes the current file shown in the label.
            Assert.Equal("Odd-ReWritten.CUP", Control(form, "CupFileLabel").Text)
        End Using
        Dim lines = File.ReadAllLines(Path.Combine(home, "Odd-ReWritten.CUP"))
        Assert.Equal(Header, lines(0))
        ' The elevation value itself is not fixed here, only its form: digits, two decimals and
        ' "m".
        Assert.Matches("^""India"",""INDIA"",DE,4735.100N,01020.250E,\d+\.\d\dm,2,090,800.0m,20.0m,""123.500"",""Grass"",,,$", lines(1))
        ' The log line holds the name, the added elevation and the position in decimal degrees.
        ' For example, 4735.100N gives 47 + 35.1/60 = 47.585, and 01020.250E gives 10 + 20.25/60 =
        ' 10.3375.
        Assert.Contains("India" & vbTab & vbTab & lines(1).Split(","c)(5) & vbTab & vbTab & "47.585" & vbTab & "10.3375", File.ReadAllText(Path.Combine(home, "Odd-ReWritten-Added Elevations.txt")))
    End Sub

    <Fact>
    Public Sub UnpackAddExtraImagesAndRepack()
        Dim home = NewHome()
        Dim cupx = CreateCupX(home)
        Dim unpacked = Path.Combine(home, "Unpacked Data")
        Using form = StartForm()
            ClickAndChoose(form, "SelectUnzipBtn", cupx)
            Assert.Contains("Finished Unpacking", Result(form))
            ' The two archives inside the CupX must come out byte for byte as the Pics and Cup
            ' zips.
            Assert.Equal(File.ReadAllBytes(Path.Combine(home, "pictures.zip")), File.ReadAllBytes(Path.Combine(unpacked, "Alps Updated Pics.zip")))
            Assert.Equal(File.ReadAllBytes(Path.Combine(home, "points.zip")), File.ReadAllBytes(Path.Combine(unpacked, "Alps Updated Cup.zip")))
            Assert.Equal(3, File.ReadAllLines(Path.Combine(unpacked, "Alps Updated Unpacked.cup")).Count(Function(l) l.Contains(".jpg")))
            Assert.Equal(6, Directory.GetFiles(Path.Combine(unpacked, "Downloaded Google Images")).Length)

            Click(form, "OkButton")
            ' After OkButton, the same UnzipBtn is relabelled and now runs the add-extra-images
            ' step.
            Assert.Equal("Add Extra Images", Control(form, "UnzipBtn").Text)
            File.Copy(Path.Combine(home, "CupXMapImage.jpg"), Path.Combine(unpacked, "Protected Images", "own.jpg"))
            Dim cup = Path.Combine(unpacked, "Alps Updated Unpacked.cup")
            ' The custom image is put first in Alpha's picture list, separated by a semicolon from
            ' the existing name.
            File.WriteAllText(cup, File.ReadAllText(cup).Replace("""4735N01020E-Alpha", """own.jpg;4735N01020E-Alpha"))
            Click(form, "UnzipBtn")
            Assert.Contains("added to the " & Win(unpacked) & "\Protected Images folder", Result(form))
            Click(form, "OKButton2")
            Assert.Contains("6 New GOOGLE IMAGES have been downloaded And inserted! 1 New CUSTOM IMAGE/S have been inserted as well!", Result(form))
            Assert.EndsWith(vbCrLf & "Alps Updated Unpacked Updated.cup", Result(form))
        End Using
        Dim pictures = CupXArchives(Path.Combine(unpacked, "Alps Updated Unpacked Updated.cupx"))(0)
        ' The 6 downloaded images and the 1 custom image give 7 entries in the first archive of
        ' the updated CupX.
        Assert.Equal(7, pictures.Entries.Count)
        Assert.Contains(pictures.Entries, Function(e) e.Name = "own.jpg")

        Using form = StartForm()
            ClickAndChoose(form, "RezipBtn", Path.Combine(unpacked, "Alps Updated Pics.zip"))
            Assert.Contains("Finished Re-Packing", Result(form))
        End Using
        ' Repacking the unpacked Pics zip must rebuild a CupX identical to the one first unpacked.
        Assert.Equal(File.ReadAllBytes(cupx), File.ReadAllBytes(Path.Combine(unpacked, "Alps Updated Re-Zipped.cupx")))
    End Sub

    <Fact>
    Public Sub ImageStatusWritesTheThreeReports_AlsoWithNoOrOneProtectedImage()
        Dim home = NewHome()
        Dim cup = Path.Combine(home, "Alps.cup")
        ' A file with only the header and no images, so the first run counts zero protected
        ' images.
        File.WriteAllLines(cup, {Header})
        WriteIni(home, cup)
        Using form = StartForm()
            Click(form, "Reports")
            Click(form, "Continue1")
            Assert.Contains("Protected Folder = 0", Result(form))
        End Using

        CreateCupX(home)
        Dim protectedImages = Path.Combine(home, "Protected Images")
        ' One-byte contents; the checks here concern only file names. This name matches a
        ' referenced image and spare.jpg matches none.
        File.WriteAllBytes(Path.Combine(protectedImages, "4735N01020E-Alpha Field-Z14.jpg"), {1})
        File.WriteAllBytes(Path.Combine(protectedImages, "spare.jpg"), {1})
        WriteIni(home, Path.Combine(home, "Alps Updated.cup"))
        Using form = StartForm()
            Click(form, "Reports")
            Click(form, "Continue1")
            Assert.Contains("Protected Folder = 2", Result(form))
            ' Six image references are counted in Alps Updated.cup, the file the ini now points
            ' at.
            Assert.Contains("Waypoint File Choosen = 6", Result(form))
            Assert.Contains("NOT REFERENCED in Waypoint File=1", Result(form))
        End Using
        Assert.Contains("spare.jpg", File.ReadAllText(Path.Combine(home, "Images in the Protected Folder.txt")))
        Assert.Contains(vbTab & "4712N01106E-Charlie-Z13.jpg", File.ReadAllText(Path.Combine(home, "Images REFERENCED in the Alps Updated.cup Cup File.txt")))
        ' This report starts with a count line and a blank line, then lists the file names.
        Assert.Equal({"These 1 Images are NOT REFERENCED in the Waypoint File Alps Updated.cup", "", "spare.jpg"}, File.ReadAllLines(Path.Combine(home, "Images NOT REFERENCED in the Alps Updated.cup Cup File.txt")).Take(3))

        File.Delete(Path.Combine(protectedImages, "spare.jpg"))
        ' A fresh form run after spare.jpg is deleted must count no unreferenced images.
        Using form = StartForm()
            Click(form, "Reports")
            Click(form, "Continue1")
            Assert.Contains("NOT REFERENCED in Waypoint File=0", Result(form))
        End Using
    End Sub
End Class
