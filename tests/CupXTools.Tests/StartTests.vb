Public Class StartTests

    <Fact>
    Public Sub FirstStartWritesTheIniAndAsksForAKey_LaterStartsShowTheSavedSettings()
        Dim home = NewHome()
        Using form = StartForm()
            Assert.True(File.Exists(Path.Combine(home, "Documents", "CupX Tools", "CupX Tools.ini")))
            Assert.Contains("You MUST have a valid Google Maps API Key", Result(form))
            Click(form, "InsertButton")
            Control(form, "APIKey").Text = ApiKey & "X"
            Click(form, "OKButton3")
            Assert.False(Control(form, "InsertButton").Visible)
        End Using
        Assert.Contains("GoogleAPIKey = " & ApiKey & "X", File.ReadAllText(Path.Combine(home, "Documents", "CupX Tools", "CupX Tools.ini")))

        Dim cup = Path.Combine(home, "Alps.cup")
        File.WriteAllText(cup, "name,code,country,lat,lon,elev,style,rwdir,rwlen,rwwidth,freq,desc,date,userdata,pics" & vbCrLf)
        WriteIni(home, cup, zoom:=12)
        Using form = StartForm()
            Assert.Equal("Alps.cup", Control(form, "CupFileLabel").Text)
            Assert.Equal(Win(home) & "\", Control(form, "CupFilePathLabel").Text)
            Assert.Equal(ApiKey, Control(form, "APILabel").Text)
            Assert.Equal("12", Control(form, "ZoomTextBox1").Text)
            Assert.Equal("2", Control(form, "ImageNum").Text)
            Assert.Equal("1", Control(form, "ZoomStepTextBox").Text)
            Assert.False(Control(form, "InsertButton").Visible)
        End Using
    End Sub
End Class
