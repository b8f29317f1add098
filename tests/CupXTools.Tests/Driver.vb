<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs Form1 as the program does: shown, so that Form1_Load runs, with the stand-ins of stubs/ on PATH
''' and the Google Maps stand-in serving on 127.0.0.1.
''' </summary>
Module Driver
    Public ReadOnly RepoRoot As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../.."))
    Public Const ApiKey As String = "AIzaTestKeyForTheStandIn0123456789abcd"
    Public ReadOnly MessageBoxTexts As New List(Of String)
    Public Const Header As String = "name,code,country,lat,lon,elev,style,rwdir,rwlen,rwwidth,freq,desc,date,userdata,pics"
    Private standIn As Process
    Private watchdog As Timer

    ''' <summary>A new empty folder for USERPROFILE and the test's files.</summary>
    Function NewHome() As String
        Dim home = Path.Combine(Path.GetTempPath(), "cupx-tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(home)
        Environment.SetEnvironmentVariable("USERPROFILE", home)
        Return home
    End Function

    ''' <summary>The path as the program writes it, with "\" separators.</summary>
    Function Win(path As String) As String
        Return path.Replace("/", "\")
    End Function

    Sub WriteIni(home As String, cupFile As String, Optional elevation As Boolean = False, Optional images As Integer = 2, Optional zoom As Integer = 13)
        Directory.CreateDirectory(Path.Combine(home, "Documents", "CupX Tools"))
        File.WriteAllLines(Path.Combine(home, "Documents", "CupX Tools", "CupX Tools.ini"), {
            "CurrentCupFile = " & Win(cupFile), "PreviousCupFile = ", "GoogleAPIKey = " & ApiKey,
            "Lat1 = ", "Lat2 = ", "Long1 = ", "Long2 = ", "ZoomLevel = " & zoom, "NumImages = " & images,
            "UseBoundaries = False", "ElevationAPIActive = " & elevation, "ZoomStep = 1"})
    End Sub

    Function StartForm() As Form1
        If standIn Is Nothing Then StartStandIns()
        MessageBoxTexts.Clear()
        Dim form As New Form1()
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    Private Sub StartStandIns()
        Dim stubs = Path.Combine(RepoRoot, "stubs", "bin")
        Environment.SetEnvironmentVariable("PATH", stubs & Path.PathSeparator & Environment.GetEnvironmentVariable("PATH"))
        ' Mono starts a managed program found on PATH under its bare name, so it must be in the working folder too.
        Environment.CurrentDirectory = stubs
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        standIn = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(stubs, "GoogleMapsStandIn.exe") & """ " & port) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
        standIn.StandardOutput.ReadLine()
        AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() standIn.Kill()
        Environment.SetEnvironmentVariable("GOOGLE_MAPS_API_SITE", "http://127.0.0.1:" & port)
        ' A message box would wait for a user: it is noted and closed, and the test sees the note.
        watchdog = New Timer() With {.Interval = 300}
        AddHandler watchdog.Tick, Sub()
                                      For Each open As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                          If open.GetType().Name.Contains("MessageBox") Then
                                              MessageBoxTexts.Add(String.Join(" ", open.Controls.Cast(Of Control)().Select(Function(c) c.Text)) & open.Text)
                                              open.Close()
                                          End If
                                      Next
                                  End Sub
        watchdog.Start()
    End Sub

    Function Control(form As Form1, name As String) As Control
        Return form.Controls.Find(name, True).Single()
    End Function

    ''' <summary>Clicks a button of the form, as a user does: only a visible, enabled one reacts.</summary>
    Sub Click(form As Form1, name As String)
        CType(Control(form, name), Button).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>Clicks the button and answers the file dialog it opens with the file given, as a user types it.</summary>
    Sub ClickAndChoose(form As Form1, name As String, file As String)
        Dim answer As New Timer() With {.Interval = 200}
        AddHandler answer.Tick, Sub()
                                    Dim dialog = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().FullName.Contains("CommonDialog"))
                                    If dialog Is Nothing Then Return
                                    answer.Stop()
                                    dialog.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                                    dialog.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open").PerformClick()
                                End Sub
        answer.Start()
        Click(form, name)
        answer.Stop()
    End Sub

    ''' <summary>
    ''' Alps.cup, of three waypoints, a blank line and a task (its line taskLines times), made into Alps Updated.cupx
    ''' by Create CupX File; its path. With a box (Lat1, Long1, Lat2, Long2), the boundaries are typed in and ticked
    ''' first, and the file is named after the box; the tests' box keeps Alpha and Bravo.
    ''' </summary>
    Function CreateCupX(home As String, Optional box As String() = Nothing, Optional taskLines As Integer = 1) As String
        Dim cup = Path.Combine(home, "Alps.cup")
        File.WriteAllLines(cup, {Header,
            """Alpha Field"",""ALPHA"",DE,4735.100N,01020.250E,820.0m,2,090,800.0m,20.0m,""123.500"",""Grass strip"",,,",
            """Bravo Hill"",""BRAVO"",DE,4755.100N,01020.250E,980.0m,3,,,,"""",""Hill top"",,,",
            """Charlie"",""CHARL"",AT,4712.300N,01105.700E,1200.0m,1,,,,,,,,", "",
            "-----Related Tasks-----"}.Concat(Enumerable.Repeat("""Alps Task"",""???"",""ALPHA"",""BRAVO"",""ALPHA""", taskLines)))
        WriteIni(home, cup)
        Using form = StartForm()
            If box IsNot Nothing Then
                Dim boxes = {"TextBoxLat1", "TextBoxLong1", "TextBoxLat2", "TextBoxLong2"}
                For i = 0 To 3
                    Control(form, boxes(i)).Text = box(i)
                Next
                CType(Control(form, "CheckBox1"), CheckBox).Checked = True
            End If
            Click(form, "CreateCupBtn")
            Assert.Empty(MessageBoxTexts)
            Assert.Contains(If(box Is Nothing, "3", "2") & " Waypoints have been included", Result(form))
        End Using
        Return Path.Combine(home, "Alps Updated" & If(box Is Nothing, "", " Box " & String.Join("", box)) & ".cupx")
    End Function

    ''' <summary>The two zip archives a .cupx joins: pictures, then points (each ends with its 22-byte end record).</summary>
    Function CupXArchives(cupx As String) As ZipArchive()
        Dim bytes = File.ReadAllBytes(cupx)
        Dim split = Enumerable.Range(0, bytes.Length - 4).First(Function(i) bytes(i) = &H50 AndAlso bytes(i + 1) = &H4B AndAlso bytes(i + 2) = 5 AndAlso bytes(i + 3) = 6) + 22
        Return {New ZipArchive(New MemoryStream(bytes, 0, split)), New ZipArchive(New MemoryStream(bytes, split, bytes.Length - split))}
    End Function

    ''' <summary>Runs the steps in a culture whose decimal separator is a comma.</summary>
    Sub WithDecimalComma(steps As Action)
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            steps()
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    ''' <summary>The text the result panel shows.</summary>
    Function Result(form As Form1) As String
        Return Control(form, "ResultButton").Text
    End Function
End Module
