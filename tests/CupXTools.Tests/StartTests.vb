''' <summary>
''' Starts Form1 on fresh home folders and checks how it writes and reads CupX Tools.ini: the first
''' start, saving and restoring the settings, showing the version, and entries it refuses. Each test
''' reads the ini file back, or reads the controls the form filled from it.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub FirstStartWritesTheIniAndAsksForAKey_LaterStartsShowTheSavedSettings()
        Dim home = NewHome()
        Using form = StartForm()
            Assert.True(File.Exists(Path.Combine(home, "Documents", "CupX Tools", "CupX Tools.ini")))
            Assert.Contains("You MUST have a valid Google Maps API Key", Result(form))
            Click(form, "InsertButton")
            ' ApiKey is 38 characters, so one more letter makes the 39 the key field accepts.
            Control(form, "APIKey").Text = ApiKey & "X"
            Click(form, "OKButton3")
            Assert.False(Control(form, "InsertButton").Visible)
        End Using
        Assert.Contains("GoogleAPIKey = " & ApiKey & "X", File.ReadAllText(Path.Combine(home, "Documents", "CupX Tools", "CupX Tools.ini")))

        Dim cup = Path.Combine(home, "Alps.cup")
        File.WriteAllText(cup, "name,code,country,lat,lon,elev,style,rwdir,rwlen,rwwidth,freq,desc,date,userdata,pics" & vbCrLf)
        ' WriteIni overwrites the ini of the first part, so the second start reads the test key
        ' and zoom 12.
        WriteIni(home, cup, zoom:=12)
        Using form = StartForm()
            Assert.Equal("Alps.cup", Control(form, "CupFileLabel").Text)
            ' The folder label keeps the backslash form and ends with one.
            Assert.Equal(Win(home) & "\", Control(form, "CupFilePathLabel").Text)
            Assert.Equal(ApiKey, Control(form, "APILabel").Text)
            Assert.Equal("12", Control(form, "ZoomTextBox1").Text)
            Assert.Equal("2", Control(form, "ImageNum").Text)
            Assert.Equal("1", Control(form, "ZoomStepTextBox").Text)
            Assert.False(Control(form, "InsertButton").Visible)
        End Using
    End Sub

    <Fact>
    Public Sub SaveWritesTheBoxesToTheIni_RestoreBringsThemBack()
        Dim home = NewHome()
        WriteIni(home, "")
        Using form = StartForm()
            Control(form, "ZoomTextBox1").Text = "15"
            Control(form, "TextBoxLat1").Text = "46n"
            Click(form, "SaveIniBtn")
            Dim ini = File.ReadAllLines(Path.Combine(home, "Documents", "CupX Tools", "CupX Tools.ini"))
            Assert.Contains("ZoomLevel = 15", ini)
            ' The lower-case 46n typed in is saved in upper case.
            Assert.Contains("Lat1 = 46N", ini)
            Assert.Contains("GoogleAPIKey = " & ApiKey, ini)
            Control(form, "ZoomTextBox1").Text = "9"
            ' Restore reads the ini back, so the 9 typed after saving gives way to the saved 15.
            Click(form, "RestoreButton")
            Assert.Equal("15", Control(form, "ZoomTextBox1").Text)
        End Using
    End Sub

    <Fact>
    Public Sub ClickingTheVersionLabelShowsTheVersion()
        NewHome()
        Using form = StartForm()
            ' A label has no PerformClick, so the protected OnClick is called by reflection to
            ' raise its Click event.
            GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Control(form, "VersionLabel"), {EventArgs.Empty})
            Assert.Equal("CupX Tools Version 1.0", Result(form))
            Assert.True(Control(form, "ResultButton").Visible)
        End Using
    End Sub

    <Fact>
    Public Sub RefusedEntries_NoCupFile_AKeyOfOtherThan39Characters_ABadBoundaryLetter()
        Dim home = NewHome()
        WriteIni(home, "")
        Using form = StartForm()
            Click(form, "CreateCupBtn")
            Assert.Contains("Sorry, please select a .cup file first", Result(form))
            Click(form, "OkButton")

            Click(form, "APIButton")
            Click(form, "InsertButton")
            ' Forty characters is one over the accepted length, so the ini keeps the key that
            ' WriteIni put there.
            Control(form, "APIKey").Text = ApiKey & "XY"
            Click(form, "OKButton3")
            Assert.Contains("GoogleAPIKey = " & ApiKey, File.ReadAllLines(Path.Combine(home, "Documents", "CupX Tools", "CupX Tools.ini")))

            Control(form, "TextBoxLat1").Text = "46x"
            ' Setting Text in code raises TextChanged as typing would, and the form clears the box
            ' at once.
            Assert.Equal("", Control(form, "TextBoxLat1").Text)
            Control(form, "TextBoxLong2").Text = "009x"
            Assert.Equal("", Control(form, "TextBoxLong2").Text)
        End Using
    End Sub
End Class
