' Holds the designer-generated half of the main window: the button, checkbox, label and text box
' fields, plus a large pool of form-level state for the rest of the class. The state includes
' parsed data arrays, counters, paths, zoom and boundary values, and a shared HttpClient with a
' configurable Google Maps site. The constructor builds the controls, and Dispose releases the
' designer's component container before the base form's cleanup.
Imports System.IO.Compression
Imports System.Net.Http
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports Microsoft.VisualBasic.CompilerServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers declared with Handles clauses stay attached to whichever control is
    ''' assigned to each field.
    ''' </summary>
    Friend WithEvents OkButton4 As Button
    Friend WithEvents OkButton5 As Button
    Friend WithEvents CheckBox2 As CheckBox
    Friend WithEvents Reports As Button
    Friend WithEvents SelectFile1 As Button
    Friend WithEvents Continue1 As Button
    Friend WithEvents Label4 As Label
    Friend WithEvents ZoomStepTextBox As TextBox
    Friend WithEvents Button5 As Button
    Friend WithEvents Button4 As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents Button1 As Button
    Friend WithEvents OKButton6 As Button

    Public CupXVersionCurrent As String
    Public CupXVersionPast As String
    ''' <summary>
    ''' Fields declared without an As clause, like this one, are typed Object, so any value can be
    ''' stored and later conversions happen at run time.
    ''' </summary>
    Public CupXVersionDate
    Dim ElevationLocation As Integer
    Dim FrequencyLocation As Integer
    Dim Elevation As String
    Dim FixHeader As Integer
    Dim SeeYouLatOrLong As String
    Private ReadOnly CurrentImage As Image
    Dim CustomImage As Integer
    Dim InstructionsCheck
    Dim LxcHeader
    Dim ResultText As String
    Dim GoogleLat As Decimal
    Dim GoogleLong As Decimal
    Dim BoarderBoxString
    Dim NumberOfProtectedImages As Integer
    Dim ReferencedImagesInWaypointFile As Integer
    Dim WayPointImagesTagged As Integer
    Dim ZoomLevelStr As String
    Dim ZoomLevel As Integer
    Dim NumberOfWaypoints As Integer
    Dim ImageNotReferenced As Integer
    ''' <summary>
    ''' Visual Basic bounds are inclusive upper indexes, so this holds 5001 rows (0 to 5000) by 21
    ''' columns (0 to 20) of Object.
    ''' </summary>
    Dim OriginalData(5000, 20)
    ''' <summary>
    ''' ReadOnly fixes only the array reference; its 16 slots, 0 to 15, can still be written.
    ''' </summary>
    ReadOnly IniVariables(15)
    Dim SelectingFile As Integer
    ReadOnly ex
    Dim IsGoogleImage As Integer
    Dim ty As String
    Dim a As String
    Dim b As String
    Dim c As String
    Dim tt As String
    ReadOnly ScriptPath As String
    Dim CupPathName As String
    Dim CupFileName As String
    Dim CupFileExtn As String
    Dim PicsPath As String
    Dim strHDLocation As String
    Dim QuoteChar As String
    Dim JBExternalProcess As String
    ReadOnly CancelButton1Result As String
    Dim OKButtonResult As String
    ReadOnly index
    Dim PicsZipStart
    Dim EndRecordStart
    Dim CupZipStart
    Dim xCupXHeader
    Dim LastCupPath

    Dim RunWayWidthWarning
    Dim NameNum As Integer
    Dim DescNum As Integer
    Dim FreqNum As Integer
    Dim UserDataNum As Integer
    Dim PicsNum As Integer
    Dim bb As Integer
    Dim xx
    Dim IncludedWaypoints
    Dim xxx
    Dim FileName2
    Dim ImageFolderLocationRoot
    ReadOnly fc
    Dim p
    Dim ImageUrl As String
    Dim ImageData As Byte()
    Dim ImageContentType As String
    Dim response As HttpResponseMessage
    ReadOnly strCupName
    ''' <summary>
    ''' A single client instance is created with the form and reused for its HTTP requests, rather
    ''' than one per call.
    ''' </summary>
    ReadOnly client As HttpClient = New HttpClient()
    ''' <summary>
    ''' The Google Maps web services' site; GOOGLE_MAPS_API_SITE points it at another server.
    ''' </summary>
    ReadOnly GoogleMapsApiSite As String = If(Environ("GOOGLE_MAPS_API_SITE"), "https://maps.googleapis.com")
    Dim a2
    Dim a3
    ReadOnly a5
    Dim MyDataFile
    Dim MyFile2
    Dim FilePath
    ReadOnly n5
    ReadOnly n6
    Dim MinLat As Integer
    Dim MinLong As Integer
    Dim MaxLat As Integer
    Dim MaxLong As Integer
    Dim CopyOfPicsRemoved
    ReadOnly FilePath2
    Dim DateWarning
    Dim PicsWarning
    Dim CorrectionMessage
    Dim MyFile3
    Dim IniPath
    Dim UserDataWarning
    Dim UseBoundaries
    Dim ElevationAPIActive As String
    Dim MySearch1
    Dim MySearch2
    Dim CupXNameTemp
    Dim LatSpan
    Dim LongSpan
    Dim MapZoom
    ReadOnly strCupFile
    Dim FilePath3
    Dim strCupxFile
    Dim ImageFolderLocation3
    Dim MyFile5
    Dim MyFile6
    Dim RwyWidth1
    Dim RwyWidth2
    Dim ParseRwyWidth1
    Dim ParseRwyWidth2
    Dim DateNum
    Dim WidthNum

    Dim PreviousCupFile

    ''' <summary>
    ''' Runs the designer setup so the control fields above are populated before the form is used.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base form's Dispose run even if disposing the component
        ' container throws.
        Try
            ' When disposing is False, the call comes from finalization, so managed components are
            ' left alone; components is also Nothing when the designer added none.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
