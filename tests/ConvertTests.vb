Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports Xunit

Public Class ConvertTests

    ''' <summary>
    ''' Writes plain text under a video extension so that ffmpeg finds no stream in it; the work
    ''' folder is created first, and the file is rewritten on each call.
    ''' </summary>
    Private Function NoVideo() As String
        Dim FileName As String = Path.Combine(WorkFolder, "novideo.avi")
        Directory.CreateDirectory(WorkFolder)
        File.WriteAllText(FileName, "this is no video")
        Return FileName
    End Function

    <Fact>
    Public Sub OnlyAVideoPassesTestVideoValid()
        Dim Wizard As PellaVik.Mainfrm = StartWizard()
        ' The clip made with ffmpeg must pass, while the text file must fail the same check.
        Assert.True(Wizard.TestVideoValid(MakeClip("first.avi")))
        Assert.False(Wizard.TestVideoValid(NoVideo))
        Wizard.Close()
    End Sub

    <Fact>
    Public Sub TwoFilesBecomeADvdVideoFolder()
        Dim Folder As String = ConvertedFolder()
        Dim Titles As String = Path.Combine(Folder, "VIDEO_TS")
        ' The table of contents appears only if dvdauthor ran with -T after the encodes.
        Assert.True(File.Exists(Path.Combine(Titles, "VIDEO_TS.IFO")), "dvdauthor -T wrote no table of contents")
        Assert.True(File.Exists(Path.Combine(Titles, "VTS_01_1.VOB")))

        Dim LogText As String = File.ReadAllText(Path.Combine(Application.StartupPath, "LOG", "log.txt"))
        ' Keeps only the PAL encode commands; Last then takes the latest matching line for each
        ' clip, should the log hold more than one.
        Dim Encodes As String() = LogText.Split(CChar(vbLf)).Where(Function(Line) Line.Contains("ffmpeg.exe -i") AndAlso Line.Contains("-target pal-dvd")).ToArray()
        Dim First As String = Encodes.Last(Function(Line) Line.Contains("first.avi"))
        ' The options are those that ConvertedFolder chose: High Quality and 16:9, with no borders
        ' found on the first clip.
        Assert.Contains("-b 9000000 -aspect 16:9 ", First)
        Assert.Contains("-croptop 0 -cropbottom 0 ", First)
        ' The letterboxed clip has 60 black rows above and below its picture, and the test allows
        ' a border of 50 to 60 rows on each side, so the border found may fall short of the full
        ' 60.
        Dim Borders As Match = Regex.Match(Encodes.Last(Function(Line) Line.Contains("letterboxed.avi")), "-croptop (\d+) -cropbottom (\d+) ")
        Assert.InRange(CInt(Borders.Groups(1).Value), 50, 60)
        Assert.InRange(CInt(Borders.Groups(2).Value), 50, 60)
        ' With Loop checked, the dvdauthor command carries a post command that jumps back to
        ' chapter 1.
        Assert.Contains("-i post=""jump chapter 1;""", LogText)

        ' ffprobe prints its stream summary on standard error, and the path is single-quoted
        ' because Mono splits the argument string as a POSIX shell does.
        Dim Probe As Process = Process.Start(New ProcessStartInfo("ffprobe", "'" & Path.Combine(Titles, "VTS_01_1.VOB") & "'") With {.UseShellExecute = False, .RedirectStandardError = True})
        Dim Report As String = Probe.StandardError.ReadToEnd()
        ' 720x576 is the PAL frame, and SAR 64:45 gives 720×64 / (576×45) = 46080 / 25920 ≈ 1.78,
        ' which is 16:9.
        Assert.Contains("720x576 [SAR 64:45 DAR 16:9]", Report)
    End Sub

    <Fact>
    Public Sub CancelStopsTheConversion()
        Dim Output As String = Path.Combine(WorkFolder, "cancelled")
        Directory.CreateDirectory(Output)
        Dim Wizard As PellaVik.Mainfrm = StartWizard()
        Wizard.OpenF.FileName = MakeClip("first.avi")
        Wizard.LB.Items.Add(Wizard.OpenF.FileName)
        ShowConvertStep(Wizard, Output)
        Wizard.cmdStart.PerformClick()
        ' Abort is clicked straight after Start, while the first encode is still running.
        Wizard.cmdAbort.PerformClick()
        Assert.True(WaitFor(Function() Wizard.lblStat.Text = "Cancelled."))
        ' Cancelling leaves the wizard on step 2 instead of moving on to the drive step.
        Assert.Equal(2, CurrentStep)
        ' No DVD-Video folder named after the clip may remain.
        Assert.False(Directory.Exists(Path.Combine(Output, "DVD-VIDEO - first")))
        Wizard.Close()
    End Sub

    <Fact>
    Public Sub StartStopsOnAFileWithoutSizeOrDuration()
        ' A raw H.264 stream has a size, but ffmpeg gives its duration as N/A.
        For Each FileName As String In {NoVideo(), MakeClip("stream.h264")}
            Dim Wizard As PellaVik.Mainfrm = StartWizard()
            Wizard.OpenF.FileName = FileName
            Wizard.LB.Items.Add(Wizard.OpenF.FileName)
            ShowConvertStep(Wizard, WorkFolder)
            ' Start ends here with a message box that blocks until it is closed, so the click runs
            ' on its own thread while CloseMessageBox closes the box from the test thread.
            Dim Click As New Threading.Thread(AddressOf Wizard.cmdStart.PerformClick)
            Click.Start()
            Assert.Equal("Error creating DVD", CloseMessageBox())
            Click.Join()
            ' After the error, Start is enabled again so the user can retry.
            Assert.True(Wizard.cmdStart.Enabled)
            Wizard.Close()
        Next
    End Sub

End Class
