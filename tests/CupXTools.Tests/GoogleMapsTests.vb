''' <summary>
''' Runs Create CupX File and Format Fix through Form1 against the local Google Maps server, then
''' checks the rewritten .cup, the downloaded pictures and the two archives of the .cupx. Two tests
''' run in a decimal-comma culture, where numbers must still leave the program with decimal points.
''' </summary>
Public Class GoogleMapsTests

    <Fact>
    Public Sub CreateCupXDownloadsTwoZoomsForEachWaypointAndTheOverviewMap_InADecimalCommaCulture()
        Dim home = NewHome()
        Dim cupx As String = Nothing
        ' The lambda assigns the captured cupx, so the path is still at hand after the culture is
        ' restored.
        WithDecimalComma(Sub() cupx = CreateCupX(home))
        Dim rows = File.ReadAllLines(Path.Combine(home, "Alps Updated.cup")).Skip(1).Take(3).ToList()
        Assert.Contains(",""123.500"",", rows(0))
        ' The pics column is last, so everything after the last comma, unquoted and split at
        ' semicolons, is one waypoint's picture names.
        Dim pics = rows.Select(Function(r) r.Substring(r.LastIndexOf(",") + 1).Trim(""""c).Split(";"c)).ToList()
        ' WriteIni's zoom 13, two images and zoom step 1 give zoom 14 first and then 13.
        ' 4735N01020E is Alpha's position cut to whole degrees and minutes.
        Assert.Equal({"4735N01020E-Alpha Field-Z14.jpg", "4735N01020E-Alpha Field-Z13.jpg"}, pics(0))
        Assert.All(pics, Sub(p) Assert.Equal(2, p.Length))
        Dim archives = CupXArchives(cupx)
        Assert.Equal(pics.SelectMany(Function(p) p).Select(Function(p) "pics/" & p).OrderBy(Function(p) p), archives(0).Entries.Select(Function(e) e.FullName.Replace("\", "/")).OrderBy(Function(p) p))
        ' &HFF is the first byte of a JPEG, so the picture entry holds image data and not an error
        ' text.
        Assert.Equal(&HFF, archives(0).Entries(0).Open().ReadByte())
        Using points As New StreamReader(archives(1).GetEntry("points.cup").Open())
            ' Only the header and the three waypoint lines are compared, each split at line feeds.
            Assert.Equal(File.ReadAllText(Path.Combine(home, "Alps Updated.cup")).Split(vbLf).Take(4), points.ReadToEnd().Split(vbLf).Take(4))
        End Using
        Assert.True(New FileInfo(Path.Combine(home, "CupXMapImage.jpg")).Length > 1000)
    End Sub

    <Fact>
    Public Sub CreateCupXWithBoundariesKeepsOnlyTheWaypointsInsideTheBox()
        Dim home = NewHome()
        Dim cupx = CreateCupX(home, {"46N", "009E", "47N", "010E"})
        Dim names = File.ReadAllLines(Path.Combine(home, "Alps Updated Box 46N009E47N010E.cup")).Skip(1).Take(3).Select(Function(l) l.Split(","c)(0))
        Assert.Equal({"""Alpha Field""", """Bravo Hill""", "-----Related Tasks-----"}, names)
        Dim archives = CupXArchives(cupx)
        ' Two kept waypoints with two zooms each give four pictures.
        Assert.Equal(4, archives(0).Entries.Count)
        Using points As New StreamReader(archives(1).GetEntry("points.cup").Open())
            Assert.DoesNotContain("Charlie", points.ReadToEnd())
        End Using
    End Sub

    <Fact>
    Public Sub CreateCupXOfMoreThan5000Lines_ThenWithNoImagesForEachWaypoint()
        Dim home = NewHome()
        CreateCupX(home, taskLines:=5000)
        Assert.Equal(5000, File.ReadAllLines(Path.Combine(home, "points.cup")).Count(Function(l) l.StartsWith("""Alps Task""")))
        Using form = StartForm()
            Control(form, "ImageNum").Text = "0"
            Click(form, "CreateCupBtn")
            Assert.Contains("0 NEW GOOGLE IMAGES", Result(form))
        End Using
        Assert.All(File.ReadAllLines(Path.Combine(home, "Alps Updated.cup")).Skip(1).Take(3), Sub(row) Assert.EndsWith(",""""", row))
    End Sub

    <Fact>
    Public Sub ASecondCreateInOneSessionDownloadsFreshImages()
        Dim home = NewHome()
        CreateCupX(home)
        Using form = StartForm()
            Click(form, "CreateCupBtn")
            Click(form, "OkButton")
            Click(form, "CreateCupBtn")
        End Using
        Dim images = Directory.GetFiles(Path.Combine(home, "Downloaded Google Images")).Select(Function(f) Convert.ToBase64String(File.ReadAllBytes(f)))
        ' Each picture shows its own centre and zoom, so six different contents mean three
        ' waypoints by two zooms, each file holding its own image.
        Assert.Equal(6, images.Distinct().Count())
    End Sub

    <Fact>
    Public Sub FormatFixFillsAnEmptyElevationAndListsIt_InADecimalCommaCulture()
        Dim home = NewHome()
        Dim cup = Path.Combine(home, "Club.cup")
        File.WriteAllLines(cup, {Header, """Echo Field"",""ECHO"",DE,4735.100N,01020.250E,,2,090,800m,,""123.500"",""Grass"",,,"})
        WriteIni(home, cup, elevation:=True)
        WithDecimalComma(Sub()
                             Using form = StartForm()
                                 ClickAndChoose(form, "FixLxcCup", cup)
                                 Click(form, "OkButton4")
                                 Assert.Empty(MessageBoxTexts)
                                 Assert.Contains("1 Elevations have been added", Result(form))
                             End Using
                         End Sub)
        ' Echo is at 4735.100N 01020.250E: 47 + 35.1/60 = 47.585 and 10 + 20.25/60 = 10.3375. The
        ' server gives 200 + 1500·|sin 47.585°·cos 20.675°| ≈ 200 + 1500·0.7383·0.9357 ≈ 1236.09.
        Dim row = File.ReadAllLines(Path.Combine(home, "Club-ReWritten.CUP"))(1).Split(","c)
        ' The stand-in's elevation for 47.585, 10.3375, which the URL must hold with decimal points.
        Assert.Equal("1236.09m", row(5))
        ' The runway length written as 800m comes back as 800.0m.
        Assert.Equal("800.0m", row(8))
        Assert.Contains("Echo Field" & vbTab & vbTab & row(5) & vbTab & vbTab & "47.585" & vbTab & "10.3375", File.ReadAllText(Path.Combine(home, "Club-ReWritten-Added Elevations.txt")))
    End Sub
End Class
