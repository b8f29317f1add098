Imports System.IO.Compression

Public Class GoogleMapsTests
    Public Const Header As String = "name,code,country,lat,lon,elev,style,rwdir,rwlen,rwwidth,freq,desc,date,userdata,pics"

    <Fact>
    Public Sub CreateCupXDownloadsTwoZoomsForEachWaypointAndTheOverviewMap()
        Dim home = NewHome()
        Dim cup = Path.Combine(home, "Alps.cup")
        File.WriteAllLines(cup, {Header,
            """Alpha Field"",""ALPHA"",DE,4735.100N,01020.250E,820.0m,2,090,800.0m,20.0m,""123.500"",""Grass strip"",,,",
            """Bravo Hill"",""BRAVO"",DE,4755.100N,01020.250E,980.0m,3,,,,""122.000"",""Hill top"",,,",
            """Charlie"",""CHARL"",AT,4712.300N,01105.700E,1200.0m,1,,,,,,,,",
            "-----Related Tasks-----"})
        WriteIni(home, cup)
        Using form = StartForm()
            Click(form, "CreateCupBtn")
            Assert.Empty(MessageBoxTexts)
            Assert.Contains("3 Waypoints have been included", Result(form))
        End Using
        Dim rows = File.ReadAllLines(Path.Combine(home, "Alps Updated.cup")).Skip(1).Take(3).ToList()
        Dim pics = rows.Select(Function(r) r.Substring(r.LastIndexOf(",") + 1).Trim(""""c).Split(";"c)).ToList()
        Assert.Equal({"4735N01020E-Alpha Field-Z14.jpg", "4735N01020E-Alpha Field-Z13.jpg"}, pics(0))
        Assert.All(pics, Sub(p) Assert.Equal(2, p.Length))
        Dim pictures = CupXArchives(Path.Combine(home, "Alps Updated.cupx"))(0)
        Assert.Equal(pics.SelectMany(Function(p) p).Select(Function(p) "pics/" & p).OrderBy(Function(p) p), pictures.Entries.Select(Function(e) e.FullName.Replace("\", "/")).OrderBy(Function(p) p))
        Assert.True(New FileInfo(Path.Combine(home, "CupXMapImage.jpg")).Length > 1000)
    End Sub
End Class
