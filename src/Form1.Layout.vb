Partial Public Class Form1
    Inherits Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(Form1))
        OpenCupFile = New OpenFileDialog()
        SelectCupBtn = New Button()
        ProgressBar1 = New ProgressBar()
        CreateCupBtn = New Button()
        Label1 = New Label()
        TextBoxLat1 = New TextBox()
        TextBoxLong2 = New TextBox()
        TextBoxLat2 = New TextBox()
        TextBoxLong1 = New TextBox()
        Label2 = New Label()
        APIKey = New TextBox()
        CheckBox1 = New CheckBox()
        SaveIniBtn = New Button()
        RestoreButton = New Button()
        Label3 = New Label()
        ZoomTextBox1 = New TextBox()
        PictureBox1 = New PictureBox()
        Label5 = New Label()
        Label6 = New Label()
        ImageNum = New TextBox()
        UnzipBtn = New Button()
        ExitBtn = New Button()
        SelectUnzipBtn = New Button()
        OpenCUPXFile = New OpenFileDialog()
        ReZipB1 = New Button()
        OpenForRezip = New OpenFileDialog()
        RezipBtn = New Button()
        GroupBox1 = New GroupBox()
        GroupBox2 = New GroupBox()
        Label4 = New Label()
        ZoomStepTextBox = New TextBox()
        FixLxcCup = New Button()
        Label7 = New Label()
        CupFilePathLabel = New Label()
        CupFileLabel = New Label()
        OkButton5 = New Button()
        OkButton4 = New Button()
        ResultButton = New Button()
        Continue1 = New Button()
        CancelButton1 = New Button()
        OKButton2 = New Button()
        OkButton = New Button()
        SelectFile1 = New Button()
        GroupBox3 = New GroupBox()
        CupXFileLabel = New Label()
        Label8 = New Label()
        HelpButton1 = New Button()
        Label9 = New Label()
        APIButton = New Button()
        CupXErrorProvider = New ErrorProvider(components)
        ZipErrorProvider = New ErrorProvider(components)
        CreateErrorProvider = New ErrorProvider(components)
        VersionLabel = New Label()
        OKButton3 = New Button()
        InstructionsButton = New Button()
        InsertButton = New Button()
        APILabel = New Label()
        AirportProcessing = New Label()
        CheckBox2 = New CheckBox()
        Reports = New Button()
        Button1 = New Button()
        Button2 = New Button()
        Button3 = New Button()
        Button4 = New Button()
        Button5 = New Button()
        OKButton6 = New Button()
        CType(PictureBox1, ComponentModel.ISupportInitialize).BeginInit()
        GroupBox1.SuspendLayout()
        GroupBox2.SuspendLayout()
        GroupBox3.SuspendLayout()
        CType(CupXErrorProvider, ComponentModel.ISupportInitialize).BeginInit()
        CType(ZipErrorProvider, ComponentModel.ISupportInitialize).BeginInit()
        CType(CreateErrorProvider, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' OpenCupFile
        ' 
        OpenCupFile.DefaultExt = "cup"
        OpenCupFile.Filter = ".Cup or .Lxc|*.cup;*.lxc"
        ' 
        ' SelectCupBtn
        ' 
        SelectCupBtn.BackColor = Color.FromArgb(CByte(192), CByte(255), CByte(192))
        SelectCupBtn.Font = New Font("Arial Narrow", 9F, FontStyle.Bold)
        SelectCupBtn.Location = New Point(584, 31)
        SelectCupBtn.Margin = New Padding(2, 4, 2, 4)
        SelectCupBtn.Name = "SelectCupBtn"
        SelectCupBtn.Size = New Size(194, 70)
        SelectCupBtn.TabIndex = 5
        SelectCupBtn.Text = "Select Cup or Lxc File to Process"
        SelectCupBtn.UseVisualStyleBackColor = False
        ' 
        ' ProgressBar1
        ' 
        ProgressBar1.Location = New Point(184, 680)
        ProgressBar1.Margin = New Padding(2, 4, 2, 4)
        ProgressBar1.Name = "ProgressBar1"
        ProgressBar1.Size = New Size(576, 29)
        ProgressBar1.TabIndex = 9
        ' 
        ' CreateCupBtn
        ' 
        CreateCupBtn.BackColor = Color.FromArgb(CByte(192), CByte(255), CByte(192))
        CreateCupBtn.Font = New Font("Arial Narrow", 9F, FontStyle.Bold)
        CreateCupBtn.Location = New Point(520, 464)
        CreateCupBtn.Margin = New Padding(2, 4, 2, 4)
        CreateCupBtn.Name = "CreateCupBtn"
        CreateCupBtn.Size = New Size(258, 112)
        CreateCupBtn.TabIndex = 8
        CreateCupBtn.Text = "Create CupX File"
        CreateCupBtn.UseVisualStyleBackColor = False
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.BackColor = SystemColors.Info
        Label1.BorderStyle = BorderStyle.Fixed3D
        Label1.Location = New Point(46, 680)
        Label1.Margin = New Padding(2, 0, 2, 0)
        Label1.Name = "Label1"
        Label1.Size = New Size(130, 32)
        Label1.TabIndex = 4
        Label1.Text = "Progress Bar"
        ' 
        ' TextBoxLat1
        ' 
        TextBoxLat1.Location = New Point(10, 236)
        TextBoxLat1.Margin = New Padding(2, 4, 2, 4)
        TextBoxLat1.Name = "TextBoxLat1"
        TextBoxLat1.Size = New Size(46, 32)
        TextBoxLat1.TabIndex = 1
        ' 
        ' TextBoxLong2
        ' 
        TextBoxLong2.Location = New Point(72, 284)
        TextBoxLong2.Margin = New Padding(2, 4, 2, 4)
        TextBoxLong2.Name = "TextBoxLong2"
        TextBoxLong2.Size = New Size(58, 32)
        TextBoxLong2.TabIndex = 4
        ' 
        ' TextBoxLat2
        ' 
        TextBoxLat2.Location = New Point(8, 284)
        TextBoxLat2.Margin = New Padding(2, 4, 2, 4)
        TextBoxLat2.Name = "TextBoxLat2"
        TextBoxLat2.Size = New Size(40, 32)
        TextBoxLat2.TabIndex = 3
        ' 
        ' TextBoxLong1
        ' 
        TextBoxLong1.Location = New Point(72, 236)
        TextBoxLong1.Margin = New Padding(2, 4, 2, 4)
        TextBoxLong1.Name = "TextBoxLong1"
        TextBoxLong1.Size = New Size(58, 32)
        TextBoxLong1.TabIndex = 2
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Font = New Font("Arial Narrow", 9F, FontStyle.Bold)
        Label2.Location = New Point(4, 197)
        Label2.Margin = New Padding(2, 0, 2, 0)
        Label2.Name = "Label2"
        Label2.Size = New Size(392, 25)
        Label2.TabIndex = 11
        Label2.Text = "Latitude & Longitude Boundaries (If Required)"
        ' 
        ' APIKey
        ' 
        APIKey.BackColor = Color.FromArgb(CByte(255), CByte(255), CByte(192))
        APIKey.Location = New Point(780, 671)
        APIKey.Margin = New Padding(2, 4, 2, 4)
        APIKey.Name = "APIKey"
        APIKey.Size = New Size(524, 35)
        APIKey.TabIndex = 7
        ' 
        ' CheckBox1
        ' 
        CheckBox1.AutoSize = True
        CheckBox1.Font = New Font("Arial Narrow", 9F, FontStyle.Bold)
        CheckBox1.Location = New Point(156, 289)
        CheckBox1.Margin = New Padding(2, 4, 2, 4)
        CheckBox1.Name = "CheckBox1"
        CheckBox1.Size = New Size(370, 29)
        CheckBox1.TabIndex = 13
        CheckBox1.Text = "Check to use Lat and Long Boundaries"
        CheckBox1.UseVisualStyleBackColor = True
        ' 
        ' SaveIniBtn
        ' 
        SaveIniBtn.BackColor = Color.FromArgb(CByte(192), CByte(255), CByte(192))
        SaveIniBtn.Font = New Font("Arial Narrow", 9F, FontStyle.Bold)
        SaveIniBtn.Location = New Point(544, 304)
        SaveIniBtn.Margin = New Padding(2, 4, 2, 4)
        SaveIniBtn.Name = "SaveIniBtn"
        SaveIniBtn.Size = New Size(233, 118)
        SaveIniBtn.TabIndex = 14
        SaveIniBtn.Text = "CLICK to Save Cup file path, Google API Key and other Variables"
        SaveIniBtn.UseVisualStyleBackColor = False
        ' 
        ' RestoreButton
        ' 
        RestoreButton.BackColor = Color.FromArgb(CByte(192), CByte(255), CByte(192))
        RestoreButton.Font = New Font("Arial Narrow", 9F, FontStyle.Bold)
        RestoreButton.Location = New Point(584, 184)
        RestoreButton.Margin = New Padding(2, 4, 2, 4)
        RestoreButton.Name = "RestoreButton"
        RestoreButton.Size = New Size(194, 73)
        RestoreButton.TabIndex = 16
        RestoreButton.Text = "Restore Previous Variables"
        RestoreButton.UseVisualStyleBackColor = False
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Font = New Font("Arial Narrow", 9F, FontStyle.Bold)
        Label3.ImageAlign = ContentAlignment.MiddleRight
        Label3.Location = New Point(156, 331)
        Label3.Margin = New Padding(2, 0, 2, 0)
        Label3.Name = "Label3"
        Label3.Size = New Size(330, 25)
        Label3.TabIndex = 18
        Label3.Text = "Set Max Zoom Level (Recommend 13)"
        ' 
        ' ZoomTextBox1
        ' 
        ZoomTextBox1.Location = New Point(88, 329)
        ZoomTextBox1.Margin = New Padding(2, 4, 2, 4)
        ZoomTextBox1.Name = "ZoomTextBox1"
        ZoomTextBox1.Size = New Size(42, 32)
        ZoomTextBox1.TabIndex = 20
        ' 
        ' PictureBox1
        ' 
        PictureBox1.BorderStyle = BorderStyle.FixedSingle
        PictureBox1.Location = New Point(48, 49)
        PictureBox1.Margin = New Padding(2, 4, 2, 4)
        PictureBox1.Name = "PictureBox1"
        PictureBox1.Size = New Size(715, 624)
        PictureBox1.SizeMode = PictureBoxSizeMode.Zoom
        PictureBox1.TabIndex = 12
        PictureBox1.TabStop = False
        ' 
        ' Label5
        ' 
        Label5.Font = New Font("Arial Narrow", 9F, FontStyle.Bold)
        Label5.ForeColor = Color.Black
        Label5.Location = New Point(32, 912)
        Label5.Margin = New Padding(2, 0, 2, 0)
        Label5.MaximumSize = New Size(480, 75)
        Label5.MinimumSize = New Size(480, 75)
        Label5.Name = "Label5"
        Label5.Size = New Size(480, 75)
        Label5.TabIndex = 22
        Label5.Text = "Software by Alex Morgan (alex.morgan@mail.example) Springfield."
        ' 
        ' Label6
        ' 
        Label6.AutoSize = True
        Label6.Font = New Font("Arial Narrow", 9F, FontStyle.Bold)
        Label6.Location = New Point(160, 379)
        Label6.Margin = New Padding(2, 0, 2, 0)
        Label6.Name = "Label6"
        Label6.Size = New Size(321, 25)
        Label6.TabIndex = 23
        Label6.Text = "Number of Google Images (Max of 4)"
        ' 
        ' ImageNum
        ' 
        ImageNum.Location = New Point(90, 376)
        ImageNum.Margin = New Padding(2, 4, 2, 4)
        ImageNum.Name = "ImageNum"
        ImageNum.Size = New Size(42, 32)
        ImageNum.TabIndex = 24
        ' 
        ' UnzipBtn
        ' 
        UnzipBtn.Location = New Point(352, 40)
        UnzipBtn.Margin = New Padding(2, 4, 2, 4)
        UnzipBtn.Name = "UnzipBtn"
        UnzipBtn.Size = New Size(320, 40)
        UnzipBtn.TabIndex = 25
        UnzipBtn.Text = "Choose CupX File Name First"
        UnzipBtn.UseVisualStyleBackColor = True
        ' 
        ' ExitBtn
        ' 
        ExitBtn.Font = New Font("Microsoft Sans Serif", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ExitBtn.ForeColor = Color.Red
        ExitBtn.Location = New Point(1432, 904)
        ExitBtn.Margin = New Padding(2, 4, 2, 4)
        ExitBtn.Name = "ExitBtn"
        ExitBtn.Size = New Size(106, 86)
        ExitBtn.TabIndex = 26
        ExitBtn.Text = "Exit"
        ExitBtn.UseVisualStyleBackColor = True
        ' 
        ' SelectUnzipBtn
        ' 
        SelectUnzipBtn.Location = New Point(8, 40)
        SelectUnzipBtn.Margin = New Padding(2, 4, 2, 4)
        SelectUnzipBtn.Name = "SelectUnzipBtn"
        SelectUnzipBtn.Size = New Size(320, 40)
        SelectUnzipBtn.TabIndex = 27
        SelectUnzipBtn.Text = "Select CupX File to UNPACK"
        SelectUnzipBtn.UseVisualStyleBackColor = True
        ' 
        ' OpenCUPXFile
        ' 
        OpenCUPXFile.Filter = "CUPX Files|*.cupx"
        ' 
        ' ReZipB1
        ' 
        ReZipB1.Location = New Point(352, 40)
        ReZipB1.Margin = New Padding(2, 4, 2, 4)
        ReZipB1.Name = "ReZipB1"
        ReZipB1.Size = New Size(314, 40)
        ReZipB1.TabIndex = 30
        ReZipB1.Text = "Choose Zip File Name First"
        ReZipB1.UseVisualStyleBackColor = True
        ReZipB1.Visible = False
        ' 
        ' OpenForRezip
        ' 
        OpenForRezip.Filter = "Choose Zipped File to Start|*.zip"
        ' 
        ' RezipBtn
        ' 
        RezipBtn.Location = New Point(8, 40)
        RezipBtn.Margin = New Padding(2, 4, 2, 4)
        RezipBtn.Name = "RezipBtn"
        RezipBtn.Size = New Size(320, 40)
        RezipBtn.TabIndex = 31
        RezipBtn.Text = "Select File to REPACK"
        RezipBtn.UseVisualStyleBackColor = True
        ' 
        ' GroupBox1
        ' 
        GroupBox1.BackColor = SystemColors.Control
        GroupBox1.Controls.Add(SelectUnzipBtn)
        GroupBox1.Controls.Add(UnzipBtn)
        GroupBox1.FlatStyle = FlatStyle.Popup
        GroupBox1.Font = New Font("Arial Narrow", 9F, FontStyle.Bold)
        GroupBox1.ForeColor = Color.Red
        GroupBox1.Location = New Point(32, 808)
        GroupBox1.Margin = New Padding(2, 4, 2, 4)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Padding = New Padding(2, 4, 2, 4)
        GroupBox1.Size = New Size(688, 94)
        GroupBox1.TabIndex = 32
        GroupBox1.TabStop = False
        GroupBox1.Text = "CupX Unpack Controls"
        ' 
        ' GroupBox2
        ' 
        GroupBox2.BackColor = SystemColors.Control
        GroupBox2.Controls.Add(Label4)
        GroupBox2.Controls.Add(ZoomStepTextBox)
        GroupBox2.Controls.Add(FixLxcCup)
        GroupBox2.Controls.Add(Label7)
        GroupBox2.Controls.Add(CupFilePathLabel)
        GroupBox2.Controls.Add(ImageNum)
        GroupBox2.Controls.Add(Label6)
        GroupBox2.Controls.Add(ZoomTextBox1)
        GroupBox2.Controls.Add(Label3)
        GroupBox2.Controls.Add(RestoreButton)
        GroupBox2.Controls.Add(SaveIniBtn)
        GroupBox2.Controls.Add(CheckBox1)
        GroupBox2.Controls.Add(Label2)
        GroupBox2.Controls.Add(TextBoxLong1)
        GroupBox2.Controls.Add(TextBoxLat2)
        GroupBox2.Controls.Add(TextBoxLong2)
        GroupBox2.Controls.Add(TextBoxLat1)
        GroupBox2.Controls.Add(CreateCupBtn)
        GroupBox2.Controls.Add(SelectCupBtn)
        GroupBox2.Controls.Add(CupFileLabel)
        GroupBox2.FlatStyle = FlatStyle.Popup
        GroupBox2.Font = New Font("Arial Narrow", 9F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        GroupBox2.ForeColor = Color.Blue
        GroupBox2.Location = New Point(760, 47)
        GroupBox2.Margin = New Padding(2, 4, 2, 4)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Padding = New Padding(2, 4, 2, 4)
        GroupBox2.Size = New Size(800, 577)
        GroupBox2.TabIndex = 33
        GroupBox2.TabStop = False
        GroupBox2.Text = "CupX Creation Tools"
        ' 
        ' Label4
        ' 
        Label4.AutoSize = True
        Label4.Font = New Font("Arial Narrow", 9F, FontStyle.Bold)
        Label4.Location = New Point(160, 424)
        Label4.Margin = New Padding(4, 0, 4, 0)
        Label4.Name = "Label4"
        Label4.Size = New Size(413, 25)
        Label4.TabIndex = 40
        Label4.Text = "Number of Google ZOOM Steps (Recommend 1)"
        ' 
        ' ZoomStepTextBox
        ' 
        ZoomStepTextBox.Location = New Point(88, 421)
        ZoomStepTextBox.Margin = New Padding(4, 6, 4, 6)
        ZoomStepTextBox.Name = "ZoomStepTextBox"
        ZoomStepTextBox.Size = New Size(42, 32)
        ZoomStepTextBox.TabIndex = 39
        ' 
        ' FixLxcCup
        ' 
        FixLxcCup.BackColor = Color.Yellow
        FixLxcCup.Location = New Point(232, 464)
        FixLxcCup.Margin = New Padding(2, 4, 2, 4)
        FixLxcCup.Name = "FixLxcCup"
        FixLxcCup.Size = New Size(238, 110)
        FixLxcCup.TabIndex = 38
        FixLxcCup.UseVisualStyleBackColor = False
        ' 
        ' Label7
        ' 
        Label7.ForeColor = Color.Red
        Label7.Location = New Point(4, 64)
        Label7.Margin = New Padding(2, 0, 2, 0)
        Label7.Name = "Label7"
        Label7.Size = New Size(324, 31)
        Label7.TabIndex = 37
        Label7.Text = "Current CupFile Name and Path"
        ' 
        ' CupFilePathLabel
        ' 
        CupFilePathLabel.ForeColor = Color.Black
        CupFilePathLabel.Location = New Point(4, 144)
        CupFilePathLabel.Margin = New Padding(2, 0, 2, 0)
        CupFilePathLabel.Name = "CupFilePathLabel"
        CupFilePathLabel.Size = New Size(772, 29)
        CupFilePathLabel.TabIndex = 36
        ' 
        ' CupFileLabel
        ' 
        CupFileLabel.ForeColor = Color.Black
        CupFileLabel.Location = New Point(4, 106)
        CupFileLabel.Margin = New Padding(2, 0, 2, 0)
        CupFileLabel.Name = "CupFileLabel"
        CupFileLabel.Size = New Size(772, 31)
        CupFileLabel.TabIndex = 35
        ' 
        ' OkButton5
        ' 
        OkButton5.ForeColor = Color.Red
        OkButton5.Location = New Point(290, 12)
        OkButton5.Margin = New Padding(2, 4, 2, 4)
        OkButton5.Name = "OkButton5"
        OkButton5.Size = New Size(64, 61)
        OkButton5.TabIndex = 55
        OkButton5.Text = "OK"
        OkButton5.UseVisualStyleBackColor = True
        ' 
        ' OkButton4
        ' 
        OkButton4.Location = New Point(371, 752)
        OkButton4.Margin = New Padding(2, 4, 2, 4)
        OkButton4.Name = "OkButton4"
        OkButton4.Size = New Size(64, 61)
        OkButton4.TabIndex = 54
        OkButton4.Text = "OK"
        OkButton4.UseVisualStyleBackColor = True
        ' 
        ' ResultButton
        ' 
        ResultButton.BackColor = Color.White
        ResultButton.FlatAppearance.BorderColor = Color.Red
        ResultButton.FlatAppearance.BorderSize = 4
        ResultButton.FlatAppearance.MouseDownBackColor = Color.White
        ResultButton.FlatAppearance.MouseOverBackColor = Color.White
        ResultButton.FlatStyle = FlatStyle.Flat
        ResultButton.Location = New Point(48, 727)
        ResultButton.Margin = New Padding(2, 4, 2, 4)
        ResultButton.Name = "ResultButton"
        ResultButton.Size = New Size(1028, 244)
        ResultButton.TabIndex = 44
        ResultButton.Text = "Button1"
        ResultButton.UseVisualStyleBackColor = False
        ' 
        ' Continue1
        ' 
        Continue1.Location = New Point(512, 751)
        Continue1.Margin = New Padding(2, 4, 2, 4)
        Continue1.Name = "Continue1"
        Continue1.Size = New Size(124, 61)
        Continue1.TabIndex = 58
        Continue1.Text = "Continue"
        Continue1.UseVisualStyleBackColor = True
        ' 
        ' CancelButton1
        ' 
        CancelButton1.Location = New Point(816, 864)
        CancelButton1.Margin = New Padding(2, 4, 2, 4)
        CancelButton1.Name = "CancelButton1"
        CancelButton1.Size = New Size(122, 61)
        CancelButton1.TabIndex = 47
        CancelButton1.Text = "Cancel"
        CancelButton1.UseVisualStyleBackColor = True
        ' 
        ' OKButton2
        ' 
        OKButton2.Location = New Point(714, 864)
        OKButton2.Margin = New Padding(2, 4, 2, 4)
        OKButton2.Name = "OKButton2"
        OKButton2.Size = New Size(64, 61)
        OKButton2.TabIndex = 46
        OKButton2.Text = "OK"
        OKButton2.UseVisualStyleBackColor = True
        ' 
        ' OkButton
        ' 
        OkButton.Location = New Point(968, 864)
        OkButton.Margin = New Padding(2, 4, 2, 4)
        OkButton.Name = "OkButton"
        OkButton.Size = New Size(64, 61)
        OkButton.TabIndex = 45
        OkButton.Text = "OK"
        OkButton.UseVisualStyleBackColor = True
        ' 
        ' SelectFile1
        ' 
        SelectFile1.Location = New Point(78, 760)
        SelectFile1.Margin = New Padding(2, 4, 2, 4)
        SelectFile1.Name = "SelectFile1"
        SelectFile1.Size = New Size(206, 61)
        SelectFile1.TabIndex = 59
        SelectFile1.Text = "Select Another File"
        SelectFile1.UseVisualStyleBackColor = True
        ' 
        ' GroupBox3
        ' 
        GroupBox3.Controls.Add(RezipBtn)
        GroupBox3.Controls.Add(ReZipB1)
        GroupBox3.Font = New Font("Arial Narrow", 9F, FontStyle.Bold)
        GroupBox3.ForeColor = Color.FromArgb(CByte(64), CByte(0), CByte(0))
        GroupBox3.Location = New Point(736, 808)
        GroupBox3.Margin = New Padding(2, 4, 2, 4)
        GroupBox3.Name = "GroupBox3"
        GroupBox3.Padding = New Padding(2, 4, 2, 4)
        GroupBox3.Size = New Size(680, 94)
        GroupBox3.TabIndex = 34
        GroupBox3.TabStop = False
        GroupBox3.Text = "CupX Repack Controls"
        ' 
        ' CupXFileLabel
        ' 
        CupXFileLabel.Location = New Point(242, 760)
        CupXFileLabel.Margin = New Padding(2, 0, 2, 0)
        CupXFileLabel.Name = "CupXFileLabel"
        CupXFileLabel.Size = New Size(1198, 38)
        CupXFileLabel.TabIndex = 35
        ' 
        ' Label8
        ' 
        Label8.Font = New Font("Arial Narrow", 9F, FontStyle.Bold)
        Label8.Location = New Point(32, 763)
        Label8.Margin = New Padding(2, 0, 2, 0)
        Label8.Name = "Label8"
        Label8.Size = New Size(214, 38)
        Label8.TabIndex = 36
        Label8.Text = "Selected File Name:-"
        ' 
        ' HelpButton1
        ' 
        HelpButton1.BackColor = Color.FromArgb(CByte(192), CByte(255), CByte(255))
        HelpButton1.Font = New Font("Microsoft Sans Serif", 8F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        HelpButton1.ForeColor = Color.Red
        HelpButton1.Location = New Point(1432, 751)
        HelpButton1.Margin = New Padding(2, 4, 2, 4)
        HelpButton1.Name = "HelpButton1"
        HelpButton1.Size = New Size(106, 104)
        HelpButton1.TabIndex = 37
        HelpButton1.Text = "HELP!"
        HelpButton1.UseVisualStyleBackColor = False
        ' 
        ' Label9
        ' 
        Label9.Font = New Font("Arial Narrow", 9F, FontStyle.Bold Or FontStyle.Italic, GraphicsUnit.Point, CByte(0))
        Label9.Location = New Point(0, 8)
        Label9.Margin = New Padding(2, 0, 2, 0)
        Label9.Name = "Label9"
        Label9.Size = New Size(872, 36)
        Label9.TabIndex = 38
        Label9.Text = "This image is an approximation of the area covered by the selected Cup File or the set Boundaries"
        Label9.TextAlign = ContentAlignment.TopCenter
        ' 
        ' APIButton
        ' 
        APIButton.BackColor = SystemColors.Control
        APIButton.Font = New Font("Arial Narrow", 9F, FontStyle.Bold)
        APIButton.ForeColor = Color.Navy
        APIButton.Location = New Point(779, 638)
        APIButton.Margin = New Padding(2, 4, 2, 4)
        APIButton.Name = "APIButton"
        APIButton.Size = New Size(525, 41)
        APIButton.TabIndex = 39
        APIButton.Text = "Google API Key in use - (Click here to enter a different one)"
        APIButton.UseVisualStyleBackColor = False
        ' 
        ' CupXErrorProvider
        ' 
        CupXErrorProvider.BlinkStyle = ErrorBlinkStyle.AlwaysBlink
        CupXErrorProvider.ContainerControl = Me
        ' 
        ' ZipErrorProvider
        ' 
        ZipErrorProvider.ContainerControl = Me
        ' 
        ' CreateErrorProvider
        ' 
        CreateErrorProvider.ContainerControl = Me
        ' 
        ' VersionLabel
        ' 
        VersionLabel.Font = New Font("Arial Narrow", 9F, FontStyle.Bold)
        VersionLabel.Location = New Point(540, 912)
        VersionLabel.Margin = New Padding(2, 0, 2, 0)
        VersionLabel.MaximumSize = New Size(880, 75)
        VersionLabel.MinimumSize = New Size(880, 75)
        VersionLabel.Name = "VersionLabel"
        VersionLabel.Size = New Size(880, 75)
        VersionLabel.TabIndex = 48
        ' 
        ' OKButton3
        ' 
        OKButton3.Location = New Point(392, 872)
        OKButton3.Margin = New Padding(2, 4, 2, 4)
        OKButton3.Name = "OKButton3"
        OKButton3.Size = New Size(82, 61)
        OKButton3.TabIndex = 49
        OKButton3.Text = "OK"
        OKButton3.UseVisualStyleBackColor = True
        ' 
        ' InstructionsButton
        ' 
        InstructionsButton.Location = New Point(1211, 769)
        InstructionsButton.Margin = New Padding(2, 4, 2, 4)
        InstructionsButton.Name = "InstructionsButton"
        InstructionsButton.Size = New Size(158, 61)
        InstructionsButton.TabIndex = 50
        InstructionsButton.Text = "Instructions"
        InstructionsButton.UseVisualStyleBackColor = True
        ' 
        ' InsertButton
        ' 
        InsertButton.Location = New Point(1006, 769)
        InsertButton.Margin = New Padding(2, 4, 2, 4)
        InsertButton.Name = "InsertButton"
        InsertButton.Size = New Size(176, 61)
        InsertButton.TabIndex = 51
        InsertButton.Text = "Insert API Key"
        InsertButton.UseVisualStyleBackColor = True
        ' 
        ' APILabel
        ' 
        APILabel.BackColor = SystemColors.Control
        APILabel.Font = New Font("Arial Narrow", 9F, FontStyle.Bold)
        APILabel.ForeColor = Color.Navy
        APILabel.Location = New Point(779, 680)
        APILabel.Margin = New Padding(2, 0, 2, 0)
        APILabel.Name = "APILabel"
        APILabel.Size = New Size(525, 31)
        APILabel.TabIndex = 52
        ' 
        ' AirportProcessing
        ' 
        AirportProcessing.Location = New Point(160, 712)
        AirportProcessing.Margin = New Padding(4, 0, 4, 0)
        AirportProcessing.Name = "AirportProcessing"
        AirportProcessing.Size = New Size(576, 31)
        AirportProcessing.TabIndex = 53
        ' 
        ' CheckBox2
        ' 
        CheckBox2.AutoSize = True
        CheckBox2.BackColor = SystemColors.Control
        CheckBox2.Font = New Font("Arial Narrow", 9F, FontStyle.Bold)
        CheckBox2.ForeColor = Color.Navy
        CheckBox2.Location = New Point(781, 720)
        CheckBox2.Margin = New Padding(2, 4, 2, 4)
        CheckBox2.Name = "CheckBox2"
        CheckBox2.Size = New Size(518, 29)
        CheckBox2.TabIndex = 56
        CheckBox2.Text = "Click if you have enabled the Google Maps Elevation API"
        CheckBox2.UseVisualStyleBackColor = False
        ' 
        ' Reports
        ' 
        Reports.Font = New Font("Arial Narrow", 9F, FontStyle.Bold)
        Reports.Location = New Point(1432, 631)
        Reports.Margin = New Padding(2, 4, 2, 4)
        Reports.Name = "Reports"
        Reports.Size = New Size(106, 104)
        Reports.TabIndex = 57
        Reports.Text = "Get Image Status"
        Reports.UseVisualStyleBackColor = True
        ' 
        ' Button1
        ' 
        Button1.Location = New Point(952, 768)
        Button1.Margin = New Padding(2, 4, 2, 4)
        Button1.Name = "Button1"
        Button1.Size = New Size(64, 61)
        Button1.TabIndex = 45
        Button1.Text = "OK"
        Button1.UseVisualStyleBackColor = True
        Button1.Visible = False
        ' 
        ' Button2
        ' 
        Button2.Location = New Point(690, 776)
        Button2.Margin = New Padding(2, 4, 2, 4)
        Button2.Name = "Button2"
        Button2.Size = New Size(64, 61)
        Button2.TabIndex = 46
        Button2.Text = "OK"
        Button2.UseVisualStyleBackColor = True
        Button2.Visible = False
        ' 
        ' Button3
        ' 
        Button3.Location = New Point(792, 776)
        Button3.Margin = New Padding(2, 4, 2, 4)
        Button3.Name = "Button3"
        Button3.Size = New Size(122, 61)
        Button3.TabIndex = 47
        Button3.Text = "Cancel"
        Button3.UseVisualStyleBackColor = True
        Button3.Visible = False
        ' 
        ' Button4
        ' 
        Button4.Location = New Point(554, 881)
        Button4.Margin = New Padding(2, 4, 2, 4)
        Button4.Name = "Button4"
        Button4.Size = New Size(82, 61)
        Button4.TabIndex = 49
        Button4.Text = "OK"
        Button4.UseVisualStyleBackColor = True
        Button4.Visible = False
        ' 
        ' Button5
        ' 
        Button5.Location = New Point(78, 864)
        Button5.Margin = New Padding(2, 4, 2, 4)
        Button5.Name = "Button5"
        Button5.Size = New Size(206, 61)
        Button5.TabIndex = 59
        Button5.Text = "Select Another File"
        Button5.UseVisualStyleBackColor = True
        Button5.Visible = False
        ' 
        ' OKButton6
        ' 
        OKButton6.Location = New Point(1344, 674)
        OKButton6.Name = "OKButton6"
        OKButton6.Size = New Size(82, 61)
        OKButton6.TabIndex = 60
        OKButton6.Text = "OK"
        OKButton6.UseVisualStyleBackColor = True
        ' 
        ' Form1
        ' 
        AutoScaleDimensions = New SizeF(12F, 30F)
        AutoScaleMode = AutoScaleMode.Font
        AutoSizeMode = AutoSizeMode.GrowAndShrink
        ClientSize = New Size(1572, 1012)
        Controls.Add(OKButton6)
        Controls.Add(OkButton4)
        Controls.Add(Button4)
        Controls.Add(OKButton3)
        Controls.Add(CancelButton1)
        Controls.Add(OKButton2)
        Controls.Add(OkButton)
        Controls.Add(Continue1)
        Controls.Add(SelectFile1)
        Controls.Add(Button5)
        Controls.Add(Button3)
        Controls.Add(Button2)
        Controls.Add(Button1)
        Controls.Add(ResultButton)
        Controls.Add(Label5)
        Controls.Add(ExitBtn)
        Controls.Add(Reports)
        Controls.Add(CheckBox2)
        Controls.Add(AirportProcessing)
        Controls.Add(APILabel)
        Controls.Add(InsertButton)
        Controls.Add(InstructionsButton)
        Controls.Add(VersionLabel)
        Controls.Add(APIButton)
        Controls.Add(Label9)
        Controls.Add(HelpButton1)
        Controls.Add(Label8)
        Controls.Add(CupXFileLabel)
        Controls.Add(GroupBox3)
        Controls.Add(GroupBox2)
        Controls.Add(GroupBox1)
        Controls.Add(APIKey)
        Controls.Add(Label1)
        Controls.Add(ProgressBar1)
        Controls.Add(PictureBox1)
        Font = New Font("Segoe UI", 9F)
        FormBorderStyle = FormBorderStyle.Fixed3D
        Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Margin = New Padding(2, 4, 2, 4)
        MaximumSize = New Size(1600, 1080)
        MinimumSize = New Size(1600, 1080)
        Name = "Form1"
        RightToLeftLayout = True
        Text = "CupX Tools"
        WindowState = FormWindowState.Maximized
        CType(PictureBox1, ComponentModel.ISupportInitialize).EndInit()
        GroupBox1.ResumeLayout(False)
        GroupBox2.ResumeLayout(False)
        GroupBox2.PerformLayout()
        GroupBox3.ResumeLayout(False)
        CType(CupXErrorProvider, ComponentModel.ISupportInitialize).EndInit()
        CType(ZipErrorProvider, ComponentModel.ISupportInitialize).EndInit()
        CType(CreateErrorProvider, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()

    End Sub

End Class
