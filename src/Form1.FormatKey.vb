' Checks that the chosen waypoint file is a .CUP or .LXC file, and writes a FormatKey.txt that
' maps each field name to its column number in that file. The form-wide FixHeader value chooses
' both the numbering and what happens next. With 0, 1 or 99, a fresh key is written and
' RewriteCupLxcFile runs at once. With any other value, the user gets a prompt panel to edit the
' key, and an existing key is kept rather than overwritten. The prompt panel is ResultButton sized
' relative to the form, with buttons set near its bottom-right corner, and FinishedProcess
' receives the message.
Imports System.ComponentModel
Imports System.IO
Imports System.Net.Http
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Sub FixCupLxcFileFormat()
        ' The extension is the last four characters, uppercased, so "route.cup" gives ".CUP". The
        ' result is held in the shared field a.
        a = UCase(Microsoft.VisualBasic.Right(CupFileName, 4))
        ' The check fails when the dialog has no file name or the extension matches neither type.
        If OpenCupFile.FileName = "" OrElse (a <> ".CUP" AndAlso a <> ".LXC") Then
            ResultText = "You must select a .CUP or .LXC file!" & vbNewLine _
           & vbNewLine _
           & "Click Cancel to Abort, then try again...." & vbNewLine _
           & vbNewLine
            ' The panel is sized from the form, so an 800x600 form gives a panel at (160,180) that
            ' is 480 wide and 150 high.
            ResultButton.Location = New Point(Width * 0.2, Height * 0.3)
            ResultButton.Width = Width * 0.6
            ResultButton.Height = Height * 0.25
            ResultButton.Visible = True
            ResultButton.BringToFront()

            ' OK sits 100 px and Cancel 260 px left of the panel's right edge, both raised by OK's
            ' height plus 14 above its bottom.
            OkButton.Location = New Point(Width * 0.2 + ResultButton.Width - 100, ResultButton.Bottom - (OkButton.Height + 14))
            OkButton.Visible = True
            OkButton.BringToFront()
            CancelButton1.Location = New Point(Width * 0.2 + ResultButton.Width - 260, ResultButton.Bottom - (OkButton.Height + 14))
            CancelButton1.Visible = True
            CancelButton1.BringToFront()
            FinishedProcess(ResultText)

            OkButton.Select()
            CancelButton1.Visible = True
            OkButton.Visible = True
            ' After the first display, the panel moves to fixed coordinates with height 250, keeps
            ' the width set above, and FinishedProcess runs again with the same text.
            ResultButton.Location = New Point(175, 113)
            ResultButton.Height = 250
            OkButton.Select()
            FinishedProcess(ResultText)
        End If
    End Sub
    Sub WriteFormatKey()
        ' The existing key is only kept for FixHeader values other than 0, 1 and 99; for those
        ' three it is rebuilt.
        If fso.fileexists(CupPathName & "FormatKey.txt") And FixHeader > 1 And Not FixHeader = 99 Then
            ResultText = "The Format.txt file has previously been created. Click the OK Button to open it for editing as required. Save and Close the file afterwards to continued the process" & vbNewLine _
            & vbNewLine _
            & "or Click Cancel to Abort now...." & vbNewLine _
            & vbNewLine

            ResultButton.Location = New Point(Width * 0.1, Height * 0.16)
            ResultButton.Width = Width * 0.75
            ResultButton.Height = Height * 0.45
            ResultButton.Visible = True
            ResultButton.BringToFront()
            OkButton.Visible = False
            CancelButton1.Visible = True
            CancelButton1.BringToFront()

            ' Here both buttons are placed using OKButton6's height, because OKButton6 replaces
            ' the hidden OkButton.
            CancelButton1.Location = New Point(Width * 0.1 + ResultButton.Width - 260, ResultButton.Bottom - (OKButton6.Height + 14))
            OKButton6.Location = New Point(Width * 0.1 + ResultButton.Width - 100, ResultButton.Bottom - (OKButton6.Height + 14))
            OKButton6.Visible = True
            OKButton6.BringToFront()
            FinishedProcess(ResultText)
            OKButton6.Select()
            Exit Sub
        End If
        ' The True argument overwrites any earlier key file.
        Dim keyFile = fso.CreateTextFile(CupPathName & "FormatKey.txt", True)
        keyFile.Writeline("METHOD:- Number Fields as they exist in YOUR CUP FILE. Place an X to REPRESENT ANY MISSING FIELDS in YOUR CUP FILE.")
        keyFile.Writeline("         IE:- If you only have 13 FIELDS in your CUP FILE YOUR CUP FILE, number the EXISTING FIELDS 1-13,")
        keyFile.Writeline("              and place an X ADJACENT TO THE TWO MISSING FIELDS IN THIS FILE!")
        keyFile.Writeline("              SAVE AND CLOSE THIS FILE TO CONTINUE!")
        keyFile.Writeline("name 1")
        keyFile.Writeline("code 2")
        keyFile.Writeline("country 3")
        keyFile.Writeline("lat 4")
        keyFile.Writeline("lon 5")
        keyFile.Writeline("elev 6")
        keyFile.Writeline("style 7")
        keyFile.Writeline("rwdir 8")
        keyFile.Writeline("rwlen 9")
        ' With FixHeader 1 the key numbers 13 fields: rwwidth and date get X, and freq through
        ' pics shift down to 10 to 13.
        If Not FixHeader = 1 Then
            keyFile.Writeline("rwwidth 10")
        Else
            keyFile.Writeline("rwwidth X")
        End If
        If Not FixHeader = 1 Then
            keyFile.Writeline("freq 11")
        Else
            keyFile.Writeline("freq 10")
        End If
        If Not FixHeader = 1 Then
            keyFile.Writeline("desc 12")
        Else
            keyFile.Writeline("desc 11")
        End If
        ' FixHeader 99 marks only date as X while the other fields keep 1 to 12, 14 and 15.
        If FixHeader = 1 Or FixHeader = 99 Then
            keyFile.Writeline("date X")
        Else
            keyFile.Writeline("date 13")
        End If
        If Not FixHeader = 1 Then
            keyFile.Writeline("userdata 14")
        Else
            keyFile.Writeline("userdata 12")
        End If
        If Not FixHeader = 1 Then
            keyFile.Writeline("pics 15")
        Else
            keyFile.Writeline("pics 13")
        End If
        keyFile.Close()
        ' These layouts need no editing, so the rewrite starts straight away with the generated
        ' key.
        If FixHeader = 1 Or FixHeader = 99 Then
            RewriteCupLxcFile()
            Exit Sub
        End If
        ' FixHeader 0 also skips the edit prompt; only the remaining values fall through to it.
        If FixHeader = 0 Then RewriteCupLxcFile() : Exit Sub
        ResultText = "The required Format.txt file has been created for you. Click the OK Button to open it for editing as required. Save and Close the file afterwards to continued the process" & vbNewLine _
            & vbNewLine _
            & "or Click Cancel to Abort now...." & vbNewLine _
            & vbNewLine

        ResultButton.Location = New Point(Width * 0.1, Height * 0.16)
        ResultButton.Width = Width * 0.75
        ResultButton.Height = Height * 0.45
        ResultButton.Visible = True
        ResultButton.BringToFront()
        OkButton.Visible = False
        CancelButton1.Visible = True
        CancelButton1.BringToFront()

        CancelButton1.Location = New Point(Width * 0.1 + ResultButton.Width - 260, ResultButton.Bottom - (OkButton.Height + 14))
        OKButton6.Location = New Point(Width * 0.1 + ResultButton.Width - 100, ResultButton.Bottom - (OkButton.Height + 14))
        OKButton6.Visible = True
        OKButton6.BringToFront()
        FinishedProcess(ResultText)
        OKButton6.Select()
    End Sub

End Class
