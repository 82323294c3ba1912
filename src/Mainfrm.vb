' Turns one or more video files into a DVD-Video folder with ffmpeg and dvdauthor, then writes
' that folder to a blank disc with growisofs or packs it into an ISO image with mkisofs. The
' wizard position is held in CurrentStep; the Next and Back handlers change it and UpdateStep
' swaps the panels and button states to match. cmdStart_Click probes every listed file on the UI
' thread and then starts StartEncoding on thread th; cmdBurn_Click and cmdISO_Click start
' StartBurning or StartISO on thburn. These worker threads set control properties directly and
' poll the shared Abort flag, while CancelExit stops the form from closing during a disc or ISO
' job. Every external tool is run from the application startup folder, scratch files go to its
' temp subfolder, and user choices persist through GetSetting and WriteSetting under
' HKEY_CURRENT_USER.
Imports System.IO

Public Class Mainfrm

    ''' <summary>
    ''' Source frame size parsed from ffmpeg's "Video:" line as the first token of the form digits x
    ''' digits. cmdStart_Click and StartEncoding both overwrite it for every file, so after a loop
    ''' it holds the last file's values. StartEncoding uses it to scale border crops and to pick the
    ''' aspect ratio.
    ''' </summary>
    Public VideoWidth As Integer
    Public VideoHeight As Integer
    ''' <summary>
    ''' Text between "Duration: " and the next comma in ffmpeg's probe output, such as
    ''' "00:03:15.42". StartEncoding splits it on ":" to get the length in seconds.
    ''' </summary>
    Public Duration As String
    ''' <summary>
    ''' Duration parsed from the encoded temp MPEG. StartEncoding treats an empty value as a failed
    ''' encode.
    ''' </summary>
    Public DurationTemp As String
    ''' <summary>
    ''' Set by StartEncoding to 5 plus the rounded megabyte size of each VIDEO_TS file.
    ''' RefreshDrives compares it with DVDRSize and MaxSize to choose the media message and whether
    ''' writing is offered.
    ''' </summary>
    Public DVDSize As Integer
    ''' <summary>
    ''' Megabyte limits for DVDSize: up to DVDRSize any blank media is accepted, below MaxSize
    ''' double layer media is required, and from MaxSize up the write and ISO controls are hidden.
    ''' </summary>
    Public Const MaxSize As Integer = 8145
    Public Const DVDRSize As Integer = 4480
    ''' <summary>
    ''' True while StartBurning or StartISO runs. cmdBurn_Click and cmdISO_Click set it, and both
    ''' workers clear it when they finish. While it is True, FormClosing refuses to close and beeps.
    ''' </summary>
    Public CancelExit As Boolean = False
    ''' <summary>
    ''' th runs StartEncoding; thburn runs StartBurning or StartISO. Both are started as foreground
    ''' threads, so the process keeps running until they return, even after the form has closed.
    ''' </summary>
    Private th As Threading.Thread
    Private thburn As Threading.Thread
    ''' <summary>
    ''' Cooperative cancel flag. StartEncoding checks it in every polling loop. cmdAbort, CmdCancel
    ''' and form closing set it, and cmdStart_Click clears it before a new run.
    ''' </summary>
    Private Abort As Boolean = False
    ''' <summary>
    ''' DVD frame size used for the frame grabs, the border scan and the encode. StartEncoding sets
    ''' it to 720x576 for each file and lowers the height to 480 when NTSC is selected. GetendOfPic
    ''' scans upward from TargetHeight - 1, so it must match the grabbed image height.
    ''' </summary>
    Private TargetWidth As Integer = 720
    Private TargetHeight As Integer = 576
    Public reg As New CRegistry
    ''' <summary>
    ''' Number of consecutive CentralProcessor subkeys found at load, capped at 4. It is only used
    ''' to build threadStr.
    ''' </summary>
    Private CPUCount As Integer
    ''' <summary>
    ''' Write speeds as passed to growisofs -speed, kept at the same indexes as DropSpeed.Items.
    ''' RefreshDrives fills both lists with Insert(0, ...), and StartBurning looks up Speeds by
    ''' DropSpeed.SelectedIndex.
    ''' </summary>
    Public Speeds As New ArrayList
    ''' <summary>
    ''' Either empty or "-threads N " with a trailing space, because it is placed directly in front
    ''' of "-i" in ffmpeg command lines.
    ''' </summary>
    Private threadStr As String
    ''' <summary>
    ''' Sum of the rounded megabyte sizes of the encoded TEMP_n.mpg files. StartEncoding resets it
    ''' per run and uses it as the scale for authoring progress. StartEncoding and StartISO both
    ''' treat an output no larger than TotSize / 1.2 as a failure.
    ''' </summary>
    Private TotSize As Integer = 0

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
        ' Turning off the cross-thread check lets StartEncoding, StartBurning and StartISO assign
        ' label, progress bar and button properties from their own threads. With the check on,
        ' those accesses raise InvalidOperationException while a debugger is attached.
        Control.CheckForIllegalCrossThreadCalls = False
    End Sub

    ''' <summary>
    ''' Program entry point. Command-line arguments are ignored, and the message loop runs until the
    ''' form closes.
    ''' </summary>
    Public Shared Sub Main(ByVal CmdArgs() As String)
        Application.Run(New Mainfrm)
    End Sub

    ''' <summary>
    ''' During a disc or ISO job the close is cancelled. Otherwise Abort is raised so that a running
    ''' StartEncoding stops its external tool and returns. Because th is a foreground thread, the
    ''' process waits for that to happen.
    ''' </summary>
    Private Sub Mainfrm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If CancelExit Then
            e.Cancel = True
            Beep()
        Else
            Abort = True
        End If

    End Sub

    ''' <summary>
    ''' Returns True only when the startup temp folder exists, its files are deleted and a probe
    ''' file can be written and removed. The first file that cannot be deleted makes it return False
    ''' at once, leaving the remaining files in place. Subfolders are not touched. It runs at load,
    ''' before probing and validation, and whenever an abort kills a tool.
    ''' </summary>
    Public Function ClearCreateTempFolder() As Boolean
        'Clear temp folder
        If Directory.Exists(Application.StartupPath & "\temp") Then
            For Each tempFile As String In Directory.GetFiles(Application.StartupPath & "\temp") ' Enumerate all files in temp directory.
                Try
                    File.Delete(tempFile) ' Delete the file.
                Catch ex As Exception
                    Return False
                End Try
            Next
        Else
            Try
                Directory.CreateDirectory(Application.StartupPath & "\temp")
            Catch ex As Exception
                Return False
            End Try
        End If

        'Confirm is writing to temp folder
        Try
            Dim Writer As StreamWriter
            ' Writing and deleting t.txt proves the folder is writable, not just present. Any
            ' exception in these steps turns into False.
            Writer = File.CreateText(Application.StartupPath & "\temp\t.txt")
            Writer.WriteLine(" ")
            Writer.Flush()
            Writer.Close()
            File.Delete(Application.StartupPath & "\temp\t.txt")
        Catch ex As Exception
            Return False
        End Try

        Return True


    End Function

    Private Sub Mainfrm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Releases drive doors that an earlier run may have left locked.
        UnlockCDDrives()
        PID = Process.GetCurrentProcess.Id()
        ' Failure to create the settings key is ignored; reads then fall back to their default
        ' values.
        Try
            reg.CreateKey(CRegistry.RootKey.HKEY_CURRENT_USER, "SOFTWARE\PellaVik")
        Catch ex As Exception

        End Try

        ' Restores the loop, aspect and TV standard choices. Missing values read as "0", so 16:9
        ' and NTSC are chosen by default. Setting Checked can fire the CheckedChanged handlers,
        ' which write the same settings back.
        If GetSetting("Loop", "0") = "1" Then
            chkLoop.Checked = True
        Else
            chkLoop.Checked = False
        End If

        If GetSetting("43", "0") = "1" Then
            Rad43.Checked = True
        Else
            Rad169.Checked = True
        End If
        If GetSetting("PAL", "0") = "1" Then
            RadPAL.Checked = True
        Else
            RadNTSC.Checked = True
        End If

        ' Probes CentralProcessor\0, \1 and so on, stopping at the first missing subkey, so at
        ' most 17 are counted.
        For x As Integer = 0 To 16
            If reg.KeyExists(CRegistry.RootKey.HKEY_LOCAL_MACHINE, "HARDWARE\DESCRIPTION\System\CentralProcessor\" & x.ToString) Then
                CPUCount += 1
            Else
                Exit For
            End If
        Next
        ' Examples: 0 or 1 processors give an empty threadStr; 2 give "-threads 2 "; 3 give
        ' "-threads 3 "; 8 are capped to 4 and give "-threads 4 ".
        If CPUCount = 0 Or CPUCount = 1 Then
            CPUCount = 1
            threadStr = ""
        End If
        If CPUCount >= 4 Then
            CPUCount = 4
            threadStr = "-threads 4 "
        Else
            If CPUCount >= 2 Then
                threadStr = "-threads " & CPUCount.ToString & " "
            End If
        End If

        ' Shows the panel for the starting value of CurrentStep.
        UpdateStep()

        ' If the temp folder is unusable, Next is disabled, so the wizard cannot reach the steps
        ' that need it.
        If ClearCreateTempFolder() = False Then
            lblstart.Text = "Error: Could not access temporary folder." & vbCrLf & vbCrLf & "Ensure you have administrator privelages."
            CmdNext.Enabled = False
        End If


    End Sub

    ''' <summary>
    ''' Recording the old step lets UpdateStep tell a forward move (PreviousStep &lt;= CurrentStep)
    ''' from a backward one. Folder dialogs are shown only on forward moves.
    ''' </summary>
    Private Sub CmdNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdNext.Click
        PreviousStep = CurrentStep
        CurrentStep += 1
        UpdateStep()
    End Sub

    ''' <summary>
    ''' Every UpdateStep branch that shows a panel calls this first, so at most one of the four
    ''' panels is visible at a time.
    ''' </summary>
    Public Sub HideAllPanels()
        Panel1.Visible = False
        Panel3.Visible = False
        Panel4.Visible = False
        Panel7.Visible = False
    End Sub

    ''' <summary>
    ''' Maps CurrentStep to a panel and button set: 0 shows Panel1, 1 shows Panel3, 2 asks for the
    ''' output folder and shows Panel4, 3 calls ShowPanel7, and 4 and 7 reset to 0 by calling
    ''' itself. Step 5 hides every panel without showing another, and values it does not list change
    ''' nothing.
    ''' </summary>
    Public Sub UpdateStep()
        Select Case CurrentStep
            Case 0
                CmdBack.Enabled = False
                CmdNext.Enabled = True
                CmdCancel.Enabled = True
                HideAllPanels()
                Panel1.Visible = True
                Panel1.BringToFront()
                CmdCancel.Text = "Exit"
                CmdNext.Text = "Next >"
                Exit Select
            Case 1
                CmdBack.Enabled = True
                CmdNext.Enabled = True
                CmdCancel.Enabled = True
                CmdCancel.Text = "Exit"
                CmdNext.Text = "Next >"
                HideAllPanels()
                Panel3.Visible = True
                Panel3.BringToFront()
                Exit Select
            Case 2
                ' The dialog opens preselected on the saved "FolderBrowse" path. Cancel returns to
                ' step 1 with PreviousStep = 2; case 1 shows no dialog, so the recursive call does
                ' not prompt again. Going back from step 3 leaves PreviousStep = 3, which is
                ' greater than 2, so the dialog is skipped and the existing FB2.SelectedPath is
                ' reused.
                If PreviousStep <= CurrentStep Then
                    FB2.Description = "Select Output Folder"

                    FB2.SelectedPath = GetSetting("FolderBrowse")
                    If FB2.ShowDialog() = DialogResult.Cancel Then
                        PreviousStep = 2
                        CurrentStep = 1
                        UpdateStep()
                        Exit Sub
                    End If
                    WriteSetting("FolderBrowse", FB2.SelectedPath)
                End If
                CmdBack.Enabled = True
                ' Next stays disabled on this step. StartEncoding itself moves the wizard on after
                ' a successful run.
                CmdNext.Enabled = False
                CmdCancel.Enabled = True
                CmdCancel.Text = "Exit"
                CmdNext.Text = "Next >"
                HideAllPanels()
                cmdAbort.Visible = False
                ProgEncode.Value = 0
                lblStat.Text = ""
                Panel4.Visible = True
                Panel4.BringToFront()
                ' Mono stacks the Start button under the label beside it.
                cmdStart.BringToFront()
                Exit Select
            Case 3
                ShowPanel7()
                Exit Select
            Case 4
                ' Reached by pressing "New >" on step 3. It resets both step counters and calls
                ' itself, so case 0 redraws the first panel.
                CurrentStep = 0
                PreviousStep = 0
                CmdBack.Enabled = False
                CmdNext.Enabled = True
                CmdCancel.Enabled = True
                CmdCancel.Text = "Exit"
                CmdNext.Text = "Next >"
                CurrentStep = 0
                PreviousStep = 0
                UpdateStep()
                Exit Select
            Case 5
                ' A forward arrival asks for a folder, and Cancel drops back to step 3.
                If PreviousStep <= CurrentStep Then
                    FB2.Description = "Select Output Folder"
                    If FB2.ShowDialog() = DialogResult.Cancel Then
                        PreviousStep = 3
                        CurrentStep = 3
                        UpdateStep()
                        Exit Sub
                    End If
                End If
                CmdBack.Enabled = True
                CmdNext.Enabled = True
                CmdCancel.Enabled = True
                CmdCancel.Text = "Exit"
                CmdNext.Text = "Start"
                HideAllPanels()

                Exit Select
            Case 7
                CurrentStep = 0
                PreviousStep = 0
                UpdateStep()
                Exit Select
        End Select

    End Sub

    ''' <summary>
    ''' Clamps at step 0. Because PreviousStep ends up greater than CurrentStep, case 2 skips the
    ''' folder dialog when returning from step 3.
    ''' </summary>
    Private Sub CmdBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdBack.Click
        PreviousStep = CurrentStep
        CurrentStep -= 1
        If CurrentStep < 0 Then CurrentStep = 0
        UpdateStep()
    End Sub

    ''' <summary>
    ''' Abort is set before Close, so an encoding thread stops even though FormClosing may still
    ''' cancel the close while CancelExit is True.
    ''' </summary>
    Private Sub CmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Abort = True
        Me.Close()
    End Sub

    Private Sub lblstat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Label5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub TrackBar1_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Fills DropDrive from the WMI Win32_CDROMDrive class, each entry as the Drive property, a
    ''' space and the Name property. The other methods use the first two characters as the drive
    ''' argument, for example "E:". The saved "Drive" text is reselected on an exact match, and
    ''' otherwise the first drive is chosen. Setting SelectedIndex fires
    ''' DropDrive_SelectedIndexChanged, which saves the choice and calls RefreshDrives to inspect
    ''' the media.
    ''' </summary>
    Public Sub ShowPanel7()
        cmdBurn.Enabled = False
        Progburn.Value = 0
        lblstat2.Text = ""
        lblBlank.Text = ""
        DropDrive.Items.Clear()

        Dim objSearcher As New Management.ManagementObjectSearcher("Select * from Win32_CDROMDrive")
        '/// Declare cDrive as ManagementObject
        Dim cDrive As System.Management.ManagementObject
        For Each cDrive In objSearcher.Get

            DropDrive.Items.Add(cDrive("Drive").ToString & " " & cDrive("Name").ToString)
        Next

        Dim DriveFound As Boolean = False
        For i2 As Integer = 0 To DropDrive.Items.Count - 1
            If GetSetting("Drive") = DropDrive.Items.Item(i2).ToString Then
                DropDrive.SelectedIndex = i2
                DriveFound = True
                Exit For
            End If
        Next

        ' With no drives the list stays empty and nothing is selected, so RefreshDrives is not
        ' triggered from here.
        If DropDrive.Items.Count <> 0 And DriveFound = False Then
            DropDrive.SelectedIndex = 0
        End If

        CmdBack.Enabled = True
        CmdNext.Enabled = True
        CmdCancel.Enabled = True
        CmdCancel.Text = "Exit"
        ' Next from step 3 lands in case 4, which restarts the wizard, so the button reads "New
        ' >".
        CmdNext.Text = "New >"
        HideAllPanels()
        Panel7.Visible = True
        Panel7.BringToFront()
    End Sub

    ''' <summary>
    ''' Shows Panel4 with the step 1 button state, without the folder prompt or progress reset that
    ''' case 2 of UpdateStep performs.
    ''' </summary>
    Public Sub ShowPanel4()
        CmdBack.Enabled = True
        CmdNext.Enabled = True
        CmdCancel.Enabled = True
        CmdCancel.Text = "Exit"
        CmdNext.Text = "Next >"
        HideAllPanels()
        Panel4.Visible = True
        Panel4.BringToFront()
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            ' Any failure to open the page through the shell is ignored.
            System.Diagnostics.Process.Start("http://www.videotools.example/VideoToDVD.aspx")
        Catch ex As Exception

        End Try


    End Sub

    Private Sub LinkLabel2_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        Try
            System.Diagnostics.Process.Start("http://www.videotools.example")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub LinkLabel3_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel3.LinkClicked
        About.ShowDialog()

    End Sub

    Private Sub ComboFormat_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub TrackBar1_Scroll_1(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub lblstat_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub txtPerc_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Runs ffmpeg on the first second of the file (-t 1) with the PAL DVD target, writing
    ''' temp\temp.mpg. The file counts as valid when that output exists afterwards. The temp folder
    ''' is emptied first so that a temp.mpg left by an earlier file cannot give a false True; the
    ''' result of that clearing is not checked. The call blocks the UI thread until ffmpeg exits and
    ''' returns False if ffmpeg cannot be started.
    ''' </summary>
    Function TestVideoValid(ByVal Filename As String) As Boolean
        ClearCreateTempFolder()
        Dim proc2 As New Process
        proc2.StartInfo.FileName = Path.Combine(Application.StartupPath, "ffmpeg.exe")
        proc2.StartInfo.Arguments = "-t 1 -i " & ControlChars.Quote & Filename & ControlChars.Quote & " -target pal-dvd " & ControlChars.Quote & Application.StartupPath & "\temp\temp.mpg" & ControlChars.Quote
        proc2.StartInfo.UseShellExecute = False
        proc2.StartInfo.WorkingDirectory = Application.StartupPath
        proc2.StartInfo.CreateNoWindow = True
        Log(Path.GetFileName(proc2.StartInfo.FileName) & " " & proc2.StartInfo.Arguments)
        Try
            proc2.Start()
        Catch ex As Exception
            Return False
        End Try

        proc2.WaitForExit()

        If File.Exists(Application.StartupPath & "\temp\temp.mpg") Then
            Return True
        Else
            Return False
        End If

    End Function

    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadGood.CheckedChanged

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Runs on thburn. It builds the same output folder path as StartEncoding and packs it into the
    ''' ISO path held in SF.FileName with mkisofs -dvd-video. An existing ISO is deleted first, and
    ''' if that fails mkisofs is never run. Success requires the ISO to exist and to be larger than
    ''' TotSize / 1.2 megabytes.
    ''' </summary>
    Sub StartISO()
        Dim x As Integer
        Dim message As String
        Dim progval As Integer
        Dim Abortd As Boolean

        lblstat2.Text = "Creating ISO..."
        Dim InName As String = OpenF.FileName

        ' OpenFileDialog.FileName is the first file picked in the last add dialog. Example:
        ' "C:\clips\my.trip.avi" has its first dot past position 1, is cut at the last dot to
        ' "C:\clips\my.trip", and then keeps the text after the last separator, "my.trip". That
        ' gives the folder name "DVD-VIDEO - my.trip".
        If InStr(InName, ".") > 1 Then
            InName = Mid(InName, 1, InStrRev(InName, ".") - 1)
        End If
        InName = Mid(InName, InStrRev(InName, Path.DirectorySeparatorChar) + 1)

        Dim OL As String = FB2.SelectedPath & "\DVD-VIDEO - " & InName

        Dim proc As New Process
        proc.StartInfo.FileName = Path.Combine(Application.StartupPath, "mkisofs.exe")
        proc.StartInfo.WorkingDirectory = Application.StartupPath
        proc.StartInfo.Arguments = "-dvd-video -o " & ControlChars.Quote & SF.FileName & ControlChars.Quote & " " & ControlChars.Quote & OL & ControlChars.Quote
        proc.StartInfo.UseShellExecute = False
        proc.StartInfo.RedirectStandardOutput = True
        proc.StartInfo.CreateNoWindow = True
        proc.StartInfo.RedirectStandardError = True
        Abortd = False
        Try
            If File.Exists(SF.FileName) Then
                File.Delete(SF.FileName)
            End If
        Catch ex As Exception
            Abortd = True
        End Try
        If Abortd = False Then
            Log(Path.GetFileName(proc.StartInfo.FileName) & " " & proc.StartInfo.Arguments)
            proc.Start()
            ' ReadLine blocks until mkisofs writes a line to stderr, so the label updates once per
            ' line. A line containing "estimate finish" starts with the percentage: the text
            ' before "%" is trimmed and rounded by CInt, so " 9.81% done, estimate finish ..."
            ' shows 10.
            While proc.HasExited = False
                message = proc.StandardError.ReadLine
                If InStr(message, "estimate finish") > 0 Then
                    progval = InStr(message, "%") - 1
                    x = CInt(Mid(message, 1, progval).Trim)
                    lblstat2.Text = "Creating ISO: " & x.ToString & "%"
                    Progburn.Value = x
                End If
                sleep(100)
            End While
            If File.Exists(SF.FileName) Then
                Dim FI As New FileInfo(SF.FileName)
                ' Example: with TotSize 3000 the ISO must exceed 2500 MB to count as complete.
                If (FI.Length / 1024 / 1024) > TotSize / 1.2 Then
                    Abortd = False
                Else
                    Abortd = True
                End If
            Else
                Abortd = True
            End If
        End If


        If Abortd = False Then
            lblstat2.Text = "Complete."
            MsgBox("ISO Creation Completed Succesfully" & vbCrLf & vbCrLf & "Click New to convert another video.", MsgBoxStyle.Information, "Success")
        Else
            lblstat2.Text = "Failed."
            MsgBox("ISO Creation Failed", MsgBoxStyle.Exclamation, "Failed")
        End If
        ' CancelExit is cleared so the form can close again. cmdBurn stays disabled until
        ' RefreshDrives finds suitable media again.
        lblstat2.Text = ""
        UnlockCDDrives()
        CancelExit = False
        DropDrive.Enabled = True
        cmdBurn.Enabled = False
        CmdRefresh.Enabled = True
        CmdCancel.Enabled = True
        cmdISO.Visible = True
        CmdNext.Enabled = True
        CmdBack.Enabled = True
        Progburn.Value = 0
        lblBlank.Text = ""

    End Sub

    ''' <summary>
    ''' Runs on thburn and writes the output folder with growisofs -Z to the drive given by the
    ''' first two characters of the DropDrive entry, at the speed in Speeds for the chosen DropSpeed
    ''' index. If stderr mentions "more than 50" (in any case), either while running or in the text
    ''' left after exit, it unlocks the drives, runs dvd+rw-mediainfo, waits, and starts a second
    ''' growisofs with an extra option. The result is then checked against the disc contents.
    ''' </summary>
    Sub StartBurning()
        Dim x As Integer
        Dim prevvalclosing As Integer
        Dim prevval As Integer

        Dim message As String
        Dim progval As Integer
        Dim Abortd As Boolean
        lblstat2.Text = "Writing..."
        Dim InName As String = OpenF.FileName

        If InStr(InName, ".") > 1 Then
            InName = Mid(InName, 1, InStrRev(InName, ".") - 1)
        End If
        InName = Mid(InName, InStrRev(InName, Path.DirectorySeparatorChar) + 1)

        Dim OL As String = FB2.SelectedPath & "\DVD-VIDEO - " & InName
        UnlockCDDrives()
        Dim proc As New Process
        proc.StartInfo.FileName = Path.Combine(Application.StartupPath, "growisofs.exe")
        proc.StartInfo.WorkingDirectory = Application.StartupPath
        proc.StartInfo.Arguments = "-v -dvd-compat -dvd-video -speed=" & Speeds.Item(DropSpeed.SelectedIndex).ToString & " -Z " & Mid(DropDrive.Items.Item(DropDrive.SelectedIndex).ToString, 1, 2) & " " & ControlChars.Quote & OL & ControlChars.Quote
        proc.StartInfo.UseShellExecute = False
        proc.StartInfo.RedirectStandardOutput = True
        proc.StartInfo.CreateNoWindow = True
        proc.StartInfo.RedirectStandardError = True
        Log(Path.GetFileName(proc.StartInfo.FileName) & " " & proc.StartInfo.Arguments)
        proc.Start()
        Try
            ' Raising the priority can fail, for instance if the process has already exited; that
            ' failure is ignored.
            proc.PriorityClass = ProcessPriorityClass.AboveNormal
        Catch ex As Exception

        End Try
        x = 0
        prevvalclosing = 0
        prevval = 0
        Abortd = False
        While proc.HasExited = False
            message = proc.StandardError.ReadLine
            ' The flag catches the phrase in lines read during the run. The lowercased tail read
            ' after exit is checked again below.
            If InStr(LCase(message), "more than 50") > 0 Then
                Abortd = True
            End If
            If InStr(message, "estimate finish") > 0 Then
                progval = InStr(message, "%") - 1
                prevval = x
                x = CInt(Mid(message, 1, progval).Trim)
                lblstat2.Text = "Writing: " & x.ToString & "%"
                Progburn.Value = x
            ElseIf Progburn.Value > 72 Then
                lblstat2.Text = "Closing Disc."
            End If
            sleep(100)
        End While
        ' ReadToEnd collects the stderr text not yet consumed. It is lowercased so the phrase
        ' checks below match any case, and it is passed to Log.
        Dim AllItems As String = LCase(proc.StandardError.ReadToEnd)
        Log(AllItems)
        If InStr(AllItems, "more than 50") > 0 OrElse Abortd = True Then
            sleep(1000)
            UnlockCDDrives()
            prevvalclosing = 0
            prevval = 0
            x = 0
            Progburn.Value = 0
            lblstat2.Text = "Writing..."
            sleep(4000)
            ' The retry uses new Process objects. dvd+rw-mediainfo is waited for, but its
            ' redirected output is never read.
            proc = New Process
            proc.StartInfo.FileName = Path.Combine(Application.StartupPath, "dvd+rw-mediainfo.exe")
            proc.StartInfo.Arguments = Mid(DropDrive.Items.Item(DropDrive.SelectedIndex).ToString, 1, 2)
            proc.StartInfo.WorkingDirectory = Application.StartupPath
            proc.StartInfo.UseShellExecute = False
            proc.StartInfo.RedirectStandardOutput = True
            proc.StartInfo.CreateNoWindow = True
            proc.StartInfo.RedirectStandardError = True
            Log(Path.GetFileName(proc.StartInfo.FileName) & " " & proc.StartInfo.Arguments)
            proc.Start()
            proc.WaitForExit()

            sleep(6000)

            proc = New Process
            proc.StartInfo.FileName = Path.Combine(Application.StartupPath, "growisofs.exe")
            proc.StartInfo.WorkingDirectory = Application.StartupPath
            proc.StartInfo.Arguments = "-v -use-the-force-luke=break:2036096 -dvd-compat -dvd-video -speed=" & Speeds.Item(DropSpeed.SelectedIndex).ToString & " -Z " & Mid(DropDrive.Items.Item(DropDrive.SelectedIndex).ToString, 1, 2) & " " & ControlChars.Quote & OL & ControlChars.Quote
            proc.StartInfo.WorkingDirectory = Application.StartupPath
            proc.StartInfo.UseShellExecute = False
            proc.StartInfo.RedirectStandardOutput = True
            proc.StartInfo.CreateNoWindow = True
            proc.StartInfo.RedirectStandardError = True
            Log(Path.GetFileName(proc.StartInfo.FileName) & " " & proc.StartInfo.Arguments)
            proc.Start()
            Try
                proc.PriorityClass = ProcessPriorityClass.AboveNormal
            Catch ex As Exception

            End Try

            While proc.HasExited = False
                Dim message1 As String = proc.StandardError.ReadLine
                If InStr(message1, "estimate finish") > 0 Then
                    Dim progval2 As Integer = InStr(message1, "%") - 1
                    prevval = x
                    x = CInt(Mid(message1, 1, progval2).Trim)
                    lblstat2.Text = "Writing: " & x.ToString & "%"
                    Progburn.Value = x
                ElseIf Progburn.Value > 72 Then
                    lblstat2.Text = "Closing Disk."
                End If
                sleep(50)
            End While
            ' AllItems now holds the retry's stderr tail, not lowercased, so the "write failed"
            ' test below is case-sensitive for this text.
            AllItems = proc.StandardError.ReadToEnd
            Log(AllItems)
        End If
        sleep(2000)
        ' The write fails if the stderr tail contains "write failed", if the drive door is still
        ' reported locked, if the disc's VIDEO_TS folder cannot be listed, or if any file in it is
        ' missing from OL\VIDEO_TS or differs in length from it. Only files present on the disc
        ' are compared.
        Dim numerror As Boolean = False

        If InStr(AllItems, "write failed") > 0 Then
            'some error
            numerror = True
        ElseIf IsDriveLocked(Mid(DropDrive.Items.Item(DropDrive.SelectedIndex).ToString, 1, 2)) Then
            numerror = True
        Else
            Try
                Dim arr1() As String
                ' The disc listing is reduced to bare file names and sorted, and each name is then
                ' looked up in both folders.
                arr1 = Directory.GetFiles(Path.GetFullPath(Mid(DropDrive.Items.Item(DropDrive.SelectedIndex).ToString, 1, 2) & "\VIDEO_TS"))
                For i2 As Integer = 0 To UBound(arr1)
                    arr1(i2) = Mid(arr1(i2), InStrRev(arr1(i2), Path.DirectorySeparatorChar) + 1)
                Next
                Array.Sort(arr1)

                For i2 As Integer = 0 To UBound(arr1)
                    Dim DestFileinfo As New System.IO.FileInfo(Path.GetFullPath(Mid(DropDrive.Items.Item(DropDrive.SelectedIndex).ToString, 1, 2) & "\VIDEO_TS\" & arr1(i2)))
                    Try
                        Dim inFileInfo As New System.IO.FileInfo(OL & "\VIDEO_TS\" & arr1(i2))
                        If DestFileinfo.Length <> inFileInfo.Length Then
                            numerror = True
                        End If
                    Catch ex As Exception
                        'error if not found (not written)
                        numerror = True
                    End Try
                Next i2
            Catch ex As Exception
                'drive not ready
                numerror = True
            End Try
        End If

        If numerror = False Then
            lblstat2.Text = "Complete."
            MsgBox("DVD Writing Completed Succsesfully" & vbCrLf & vbCrLf & "Click New to convert another video.", MsgBoxStyle.Information, "Writing Success")
        Else
            lblstat2.Text = "Failed."
            MsgBox("DVD Writing Failed", MsgBoxStyle.Exclamation, "Writing failed")
        End If
        ' Restores the burn panel controls. cmdBurn is left disabled, so a refresh must confirm
        ' blank media again before another write.
        UnlockCDDrives()
        CancelExit = False
        DropDrive.Enabled = True
        cmdBurn.Enabled = False
        cmdISO.Visible = True
        CmdRefresh.Enabled = True
        CmdCancel.Enabled = True
        CmdNext.Enabled = True
        CmdBack.Enabled = True
        Progburn.Value = 0
        lblBlank.Text = ""


    End Sub

    ''' <summary>
    ''' Locks the wizard while encoding and shows the abort button. CmdCancel stays enabled, so Exit
    ''' can still set Abort and close the form.
    ''' </summary>
    Sub DisableControlsForEncoding()
        cmdStart.Enabled = False
        CmdNext.Enabled = False
        CmdBack.Enabled = False
        cmdAbort.Visible = True
        ChkLetterBox.Enabled = False
        chkLoop.Enabled = False
    End Sub

    ''' <summary>
    ''' Undoes DisableControlsForEncoding except for CmdNext, which keeps whatever state it had.
    ''' </summary>
    Sub EnableControlsForEncoding()
        ProgEncode.Value = 0
        cmdAbort.Visible = False
        cmdStart.Enabled = True
        CmdBack.Enabled = True
        ChkLetterBox.Enabled = True
        chkLoop.Enabled = True
    End Sub

    ''' <summary>
    ''' Runs on th. For each path in LB.Items, in order, with pcount numbering from 1, it re-probes
    ''' the file, grabs two frames to find black borders, chooses the aspect ratio and padding,
    ''' encodes to temp\TEMP_n.mpg, confirms the result by probing it, and appends the file's
    ''' dvdauthor title options to ResStr. A single dvdauthor --title run then builds all titles
    ''' into the output folder, a size check follows, and dvdauthor -T finishes the folder before
    ''' the wizard moves to step 3. Any Abort stops the current tool and skips the remaining steps.
    ''' </summary>
    Sub StartEncoding()

        DisableControlsForEncoding()

        Dim proc As Process
        Dim ResStr As String
        Dim StartP As Integer
        Dim EndP As Integer

        Dim inp As String = ""
        Dim OL As String = OpenF.FileName

        If InStr(OL, ".") > 1 Then
            OL = Mid(OL, 1, InStrRev(OL, ".") - 1)
        End If
        OL = Mid(OL, InStrRev(OL, Path.DirectorySeparatorChar) + 1)

        OL = FB2.SelectedPath & "\DVD-VIDEO - " & OL

        ' make the areas for commands
        inp = inp & "<dvdauthor dest=" & ControlChars.Quote & OL & ControlChars.Quote & " jumppad=" & ControlChars.Quote & "yes" & ControlChars.Quote & ">"
        inp = inp & vbCrLf
        ' Only when more than one file is listed does inp receive a VMGM menu section.
        If LB.Items.Count > 1 Then
            inp = inp & "<vmgm>"
            inp = inp & "<menus>"
            inp = inp & "<video format=" & ControlChars.Quote & "PAL" & ControlChars.Quote & " resolution=" & ControlChars.Quote & "720x576" & ControlChars.Quote & " />"
            inp = inp & "<pgc entry=" & ControlChars.Quote & "title" & ControlChars.Quote & ">"
            inp = inp & vbCrLf
            inp = inp & "<vob file=" & ControlChars.Quote & "c:\\1.mpeg" & ControlChars.Quote & "/>"
            inp = inp & "<post>jump titleset 2 title 1;</post>"
            inp = inp & "</pgc>"
            inp = inp & "</menus>"
            inp = inp & "</vmgm>"
        End If

        ResStr = ""

        ' Reset for each run because it sizes the authoring progress and the success check.
        TotSize = 0

        Dim pcount As Integer = 0
        For Each itm As String In LB.Items
            Dim TotSec As Integer
            pcount += 1
            proc = New Process
            proc.StartInfo.FileName = Path.Combine(Application.StartupPath, "ffmpeg.exe")
            proc.StartInfo.WorkingDirectory = Application.StartupPath
            proc.StartInfo.Arguments = "-i " & ControlChars.Quote & itm & ControlChars.Quote
            proc.StartInfo.UseShellExecute = False
            proc.StartInfo.RedirectStandardOutput = True
            proc.StartInfo.CreateNoWindow = True
            proc.StartInfo.RedirectStandardError = True
            Log(Path.GetFileName(proc.StartInfo.FileName) & " " & proc.StartInfo.Arguments)
            Try
                proc.Start()
                Dim ProbeOutput As String = ""
                Try
                    ProbeOutput = proc.StandardError.ReadToEnd
                    proc.WaitForExit()
                    ' Scans each "x" after "Video:" until one has a digit on both sides, then
                    ' widens to the surrounding spaces. Example: "..., 640x480 [SAR 1:1 ...]"
                    ' gives "640x480", so width 640 and height 480. The token must be followed by
                    ' a space; if CInt throws, the empty Catch leaves the earlier width and
                    ' height.
                    StartP = InStr(ProbeOutput, "Video:")
                    If StartP > 1 Then
                        While InStr(StartP + 1, ProbeOutput, "x") > 0
                            StartP = InStr(StartP + 1, ProbeOutput, "x")
                            If StartP > 1 Then
                                If Mid(ProbeOutput, StartP - 1, 1) Like "[0-9]" And Mid(ProbeOutput, StartP + 1, 1) Like "[0-9]" Then
                                    Do Until Mid(ProbeOutput, StartP, 1) = " "
                                        StartP -= 1
                                    Loop
                                    StartP += 1
                                    EndP = StartP
                                    Do Until Mid(ProbeOutput, EndP, 1) = " "
                                        EndP += 1
                                    Loop
                                    Dim SizeText As String = Mid(ProbeOutput, StartP, EndP - StartP)
                                    VideoWidth = CInt(Split(SizeText, "x")(0))
                                    VideoHeight = CInt(Split(SizeText, "x")(1))
                                    Exit While
                                End If
                            End If
                        End While
                    End If
                    ' Skips to the space after "Duration:" and takes the text up to the next
                    ' comma, for example "00:03:15.42".
                    StartP = InStr(ProbeOutput, "Duration:")
                    If StartP > 1 Then
                        Do Until Mid(ProbeOutput, StartP, 1) = " "
                            StartP += 1
                        Loop
                        StartP += 1
                        EndP = StartP
                        Do Until Mid(ProbeOutput, EndP, 1) = ","
                            EndP += 1
                        Loop
                        Duration = Mid(ProbeOutput, StartP, EndP - StartP)
                    End If
                Catch ex As Exception

                End Try
            Catch ex As Exception

            End Try

            ' Created turns False once the form has closed, so the thread stops before touching
            ' any more controls.
            If Not Created Then Exit Sub
            Application.DoEvents()
            If Not Created Then Exit Sub

            ' The TV standard is read again for every file, and it sets both the ffmpeg -target
            ' name and the dvdauthor video format.
            Dim ProgStd As String = "pal-dvd"
            Dim TargetTVStd2 As String = "pal"
            TargetWidth = 720
            TargetHeight = 576
            If RadNTSC.Checked Then
                ProgStd = "ntsc-dvd"
                TargetTVStd2 = "ntsc"
                TargetHeight = 480
            End If
            Dim mins() As String = Split(Duration, ":")

            ' Duration is hh:mm:ss.xx, as cmdStart_Click checked; hours may pass 23. Only the
            ' first two characters of the seconds part are used. Example: "01:02:03.45" gives
            ' TotSec 3723.
            Dim StartDate As Date = New Date(2000, 1, 1).AddSeconds(CInt(mins(0)) * 3600 + CInt(mins(1)) * 60 + CInt(Mid(mins(2), 1, 2)))
            TotSec = Math.Abs(DateDiff(DateInterval.Second, StartDate, New Date(2000, 1, 1, 0, 0, 0)))

            ' NTotSec is the length in seconds divided by 8.6 and rounded. The two frame grabs
            ' seek to half and to two thirds of it. Example: 3723 s gives 433, so the seeks are at
            ' 216 s and 289 s.
            Dim NTotSec As Long = Math.Abs(DateDiff(DateInterval.Second, StartDate, New Date(2000, 1, 1, 0, 0, 0)))
            NTotSec = CInt(NTotSec / 8.6)

            lblStat.Text = "Removing Borders (1)..."
            ' Removing any old grab keeps a failed ffmpeg run from passing the File.Exists check
            ' below with a stale image. A failed delete is ignored.
            If File.Exists(Application.StartupPath & "\temp\temp.png") Then
                Try
                    File.Delete(Application.StartupPath & "\temp\temp.png")
                Catch ex As Exception

                End Try
            End If
            proc = New Process
            proc.StartInfo.FileName = Path.Combine(Application.StartupPath, "ffmpeg.exe")
            ' -ss follows -i, and -vframes 1 writes a single frame scaled by -s to the target
            ' size. The border scanners read their fixed pixel ranges from this image.
            proc.StartInfo.Arguments = threadStr & "-i " & ControlChars.Quote & itm & ControlChars.Quote & " -s " & TargetWidth.ToString & "x" & TargetHeight.ToString & " -ss " & CInt(NTotSec / 2).ToString & " -vframes 1 " & ControlChars.Quote & Application.StartupPath & "\temp\temp.png" & ControlChars.Quote
            proc.StartInfo.WorkingDirectory = Application.StartupPath
            proc.StartInfo.UseShellExecute = False
            proc.StartInfo.CreateNoWindow = True
            Log(Path.GetFileName(proc.StartInfo.FileName) & " " & proc.StartInfo.Arguments)
            proc.Start()
            ' Polls until ffmpeg exits. On Abort, CloseProc stops the process and the temp folder
            ' is cleared; the loop ends once the process is gone.
            While proc.HasExited = False
                sleep(400)
                If Abort Then
                    CloseProc(proc)
                    ClearCreateTempFolder()
                End If
            End While
            If Not Abort Then

                If File.Exists(Application.StartupPath & "\temp\temp2.png") Then
                    Try
                        File.Delete(Application.StartupPath & "\temp\temp2.png")
                    Catch ex As Exception

                    End Try
                End If
                lblStat.Text = "Removing Borders (2)..."
                proc = New Process
                proc.StartInfo.FileName = Path.Combine(Application.StartupPath, "ffmpeg.exe")
                proc.StartInfo.Arguments = threadStr & "-i " & ControlChars.Quote & itm & ControlChars.Quote & " -s " & TargetWidth.ToString & "x" & TargetHeight.ToString & " -ss " & CInt(NTotSec / 1.5).ToString & " -vframes 1 " & ControlChars.Quote & Application.StartupPath & "\temp\temp2.png" & ControlChars.Quote
                proc.StartInfo.WorkingDirectory = Application.StartupPath
                proc.StartInfo.UseShellExecute = False
                proc.StartInfo.CreateNoWindow = True
                Log(Path.GetFileName(proc.StartInfo.FileName) & " " & proc.StartInfo.Arguments)
                proc.Start()
                While proc.HasExited = False
                    sleep(400)
                    If Abort Then
                        CloseProc(proc)
                        ClearCreateTempFolder()
                    End If
                End While
                If Not Abort Then

                    lblStat.Text = "Removing Borders (3)..."
                    ' SY, EY, SXL and SXR are the top, bottom, left and right crop amounts in
                    ' source pixels. They stay 0, meaning no crop, unless both grabs exist and
                    ' show a border.
                    Dim SY As Integer = 0
                    Dim EY As Integer = 0
                    Dim SYX As Integer = 0
                    Dim EYX As Integer = 0
                    Dim SXL As Integer = 0
                    Dim SXR As Integer = 0
                    Dim SYTR As Integer = 0
                    Dim SYBL As Integer = 0
                    Dim SY2 As Integer = 0
                    Dim SXRA As Integer = 0
                    Dim SXRB As Integer = 0
                    Dim SXR2 As Integer = 0
                    Dim SXLA As Integer = 0
                    Dim SXLB As Integer = 0
                    Dim SXL2 As Integer = 0

                    If File.Exists(Application.StartupPath & "\temp\temp.png") = True And File.Exists(Application.StartupPath & "\temp\temp2.png") = True Then
                        ' Measures the top border of both grabs. Their average SY2 is used only as
                        ' a gate below.
                        SYTR = GetStartOfPic(Application.StartupPath & "\temp\temp.png")
                        SYBL = GetStartOfPic(Application.StartupPath & "\temp\temp2.png")
                        SY2 = Math.Abs(CInt(SYTR / 2 + SYBL / 2))


                        SXLA = GetStartOfPicX(Application.StartupPath & "\temp\temp.png")
                        SXLB = GetStartOfPicX(Application.StartupPath & "\temp\temp2.png")
                        SXRA = GetEndOfPicX(Application.StartupPath & "\temp\temp.png")
                        SXRB = GetEndOfPicX(Application.StartupPath & "\temp\temp2.png")
                        ' These two lines set both left values to the smaller of the pair, and the
                        ' next block does the same for the right. Example: SXLA 40 and SXLB 36
                        ' both become 36, so SXL2 is 36.
                        If SXLB < SXLA Then SXLA = SXLB
                        If SXLA < SXLB Then SXLB = SXLA
                        SXL2 = Math.Abs(CInt(SXLA / 2 + SXLB / 2))

                        If SXRB < SXRA Then SXRA = SXRB
                        If SXRA < SXRB Then SXRB = SXRA
                        SXR2 = Math.Abs(CInt(SXRA / 2 + SXRB / 2))


                        ' The top and bottom are cropped only when both grabs show a top border
                        ' larger than 1 pixel; the scanners return 0 when the first scanned row is
                        ' already bright. Taking the smaller border of the two frames keeps
                        ' picture that is visible in either frame.
                        If SY2 > 1 And SYBL > 1 And SYTR > 1 Then
                            SY = GetStartOfPic(Application.StartupPath & "\temp\temp2.png")
                            EY = GetendOfPic(Application.StartupPath & "\temp\temp2.png")

                            If GetStartOfPic(Application.StartupPath & "\temp\temp.png") < SY Then
                                SY = GetStartOfPic(Application.StartupPath & "\temp\temp.png")
                            End If

                            If GetendOfPic(Application.StartupPath & "\temp\temp.png") < EY Then
                                EY = GetendOfPic(Application.StartupPath & "\temp\temp.png")
                            End If
                            SYX = SY
                            EYX = EY
                            ' Converts rows measured on the target-size grab back to source rows
                            ' by dividing by TargetHeight / VideoHeight, then rounds odd values
                            ' down to even. Example: NTSC 480 target, 360 source, 60 measured rows
                            ' gives 45, which becomes 44.
                            SY = CInt(SY / (TargetHeight / VideoHeight))
                            EY = CInt(EY / (TargetHeight / VideoHeight))
                            If Not (SY / 2 = Int(SY / 2)) Then SY -= 1
                            If Not (EY / 2 = Int(EY / 2)) Then EY -= 1
                            If Not (SYX / 2 = Int(SYX / 2)) Then SYX -= 1
                            If Not (EYX / 2 = Int(EYX / 2)) Then EYX -= 1

                            SY2 = CInt((SY + EY) / 2)
                        End If

                        ' The left crop follows the same rule. Example: PAL width 720 and source
                        ' width 640 turn a measured 36 into 32, which is already even.
                        If SXL2 > 0 And SXLB > 0 And SXLA > 0 Then
                            SXL = GetStartOfPicX(Application.StartupPath & "\temp\temp2.png")


                            If GetStartOfPicX(Application.StartupPath & "\temp\temp.png") < SXL Then SXL = GetStartOfPicX(Application.StartupPath & "\temp\temp.png")
                            SXL = CInt(SXL / (TargetWidth / VideoWidth))
                            If Not (SXL / 2 = Int(SXL / 2)) Then SXL -= 1
                        End If

                        If SXR2 > 0 And SXRB > 0 And SXRA > 0 Then
                            SXR = GetEndOfPicX(Application.StartupPath & "\temp\temp2.png")
                            If GetEndOfPicX(Application.StartupPath & "\temp\temp.png") < SXR Then SXR = GetEndOfPicX(Application.StartupPath & "\temp\temp.png")
                            SXR = CInt(SXR / (TargetWidth / VideoWidth))
                            If Not (SXR / 2 = Int(SXR / 2)) Then SXR -= 1
                        End If
                    End If

                    Dim letterbox As Boolean = False

                    Dim BordString As String = ""
                    ' The four crop amounts, in source pixels, are passed to ffmpeg as separate
                    ' options.
                    BordString = "-croptop " & SY.ToString & " -cropbottom " & EY.ToString & " -cropleft " & SXL.ToString & " -cropright " & SXR.ToString & " "
                    lblStat.Text = "Encoding..."
                    Dim AspRat As String
                    ' The aspect ratio comes from the source width over the height left after
                    ' cropping. Example: 1920x1080 uncropped gives 1.78, so 16:9 without
                    ' letterbox; 1920 over 800 remaining rows gives 2.4, above 1.9, so letterbox
                    ' is set as well.
                    If VideoWidth / (VideoHeight - (SY + EY)) > 1.63 Then
                        AspRat = "16:9"
                    Else
                        AspRat = "4:3"
                    End If
                    If VideoWidth / (VideoHeight - (SY + EY)) > 1.9 Then
                        letterbox = True
                        AspRat = "16:9"
                    End If
                    ' With several files the user's 4:3 or 16:9 choice overrides the detected
                    ' ratio for all of them, and 4:3 also turns letterbox off.
                    If LB.Items.Count > 1 Then
                        If Rad169.Checked Then
                            AspRat = "16:9"
                        Else
                            AspRat = "4:3"
                            letterbox = False
                        End If
                    End If

                    Dim LetterString As String = ""
                    ' factor is the cropped source ratio divided by the display ratio, and the
                    ' padding is TargetHeight minus TargetHeight / factor, split between top and
                    ' bottom. Example: ratio 2.4 at 16:9 on PAL gives factor 1.35 and 149.3 rows,
                    ' so each half is CInt(74.67) = 75. The odd top then becomes 76 and the bottom
                    ' 74. Checking ChkLetterBox forces the factor to 1.333 or 1. A source narrower
                    ' than the display ratio gives negative margins, which are reset to 0.
                    Dim factor As Double = ((VideoWidth / (VideoHeight - (SY + EY))) / 1.7777777777777777#)
                    If AspRat = "4:3" Then
                        factor = ((VideoWidth / (VideoHeight - (SY + EY))) / 1.3333333333333333#)
                    End If
                    If ChkLetterBox.Checked Then
                        If letterbox Then
                            factor = 1.3333333333333333#
                        Else
                            factor = 1
                        End If
                    End If
                    Dim ByTarget As Double = TargetHeight - ((TargetHeight / factor))
                    Dim MarginTop As Integer
                    Dim MarginBottom As Integer
                    MarginBottom = CInt(ByTarget / 2)
                    MarginTop = CInt(ByTarget / 2)
                    If Not (MarginTop / 2 = Int(MarginTop / 2)) Then MarginTop += 1 : MarginBottom -= 1
                    If MarginTop < 0 Or MarginBottom < 0 Then
                        MarginTop = 0
                        MarginBottom = 0
                    End If

                    ' The width is TargetWidth plus both side crops, and the height is
                    ' TargetHeight minus both margins plus both vertical crops. -padbottom gets
                    ' MarginTop and -padtop gets MarginBottom. Continuing the example with no
                    ' crop: "-s 720x426 -padbottom 76 -padtop 74", and 426 + 150 = 576.
                    LetterString = "-s " & CStr(TargetWidth + SXL + SXR) & "x" & CStr(TargetHeight - (MarginTop + MarginBottom) + (SY + EY)) & " -padbottom " & CStr(MarginTop) & " -padtop " & CStr(MarginBottom) & " "

                    Dim MPGLengthStr As String = ""

                    ' Each quality radio gives a -b bitrate, while RadBest uses -sameq instead.
                    Dim bitrate As String = ""
                    If RadHigh.Checked Then bitrate = "9000000"
                    If RadGood.Checked Then bitrate = "6200000"
                    If RadStandard.Checked Then bitrate = "4600000"
                    If RadLong.Checked Then bitrate = "2150000"
                    If RadBest.Checked = False Then
                        bitrate = "-b " & bitrate
                    Else
                        bitrate = "-sameq"
                    End If

                    'set video conversion settings
                    Dim cmd As String

                    ' The command is put together from: thread option, input, DVD target, stereo
                    ' 48 kHz mp2 audio at 224k, video rate, aspect, size and padding, crop, and
                    ' the output temp\TEMP_n.mpg, where n is pcount.
                    cmd = threadStr & "-i " & ControlChars.Quote & itm & ControlChars.Quote & " " & "-target " & ProgStd & " " 'AVAILABLE PARAMETERS FOR NO MENU TYPE: PAL-DVD NTSC-DVD 
                    cmd = cmd & "-ac 2 " & "-acodec mp2 " & "-ar 48000 " & "-ab 224k " 'hi-fi
                    cmd = cmd & bitrate & " -aspect " & AspRat & " "
                    cmd = cmd & LetterString
                    cmd = cmd & BordString
                    cmd = cmd & ControlChars.Quote & Application.StartupPath & "\TEMP\TEMP_" & pcount.ToString & ".mpg" & ControlChars.Quote



                    ' Encoding uses the full 0 to 1000 range, split evenly between the files.
                    ProgEncode.Maximum = 1000
                    ProgEncode.Minimum = 0

                    proc = New Process
                    proc.StartInfo.FileName = Path.Combine(Application.StartupPath, "ffmpeg.exe")
                    proc.StartInfo.WorkingDirectory = Application.StartupPath
                    proc.StartInfo.Arguments = cmd
                    proc.StartInfo.UseShellExecute = False
                    proc.StartInfo.RedirectStandardOutput = True
                    proc.StartInfo.CreateNoWindow = True
                    proc.StartInfo.RedirectStandardError = True
                    Log(Path.GetFileName(proc.StartInfo.FileName) & " " & proc.StartInfo.Arguments)
                    proc.Start()

                    sleep(1400)
                    While proc.HasExited = False
                        Dim AllItems As String = proc.StandardError.ReadLine
                        ' Takes the text between "time=" and the next ".", for example
                        ' "time=125.40" gives 125 seconds. Example progress: the second of two
                        ' files, TotSec 600, at 300 s gives 500 + CInt(500 / 600 * 300) = 750,
                        ' shown as 75%.
                        If InStr(AllItems, "time=") > 0 Then
                            Dim StPosP As Integer = InStr(AllItems, "time=")
                            If StPosP > 1 Then
                                Do Until Mid(AllItems, StPosP, 1) = "="
                                    StPosP += 1
                                Loop
                                StPosP += 1
                                Dim EndPosP As Integer = StPosP
                                Do Until Mid(AllItems, EndPosP, 1) = "."
                                    EndPosP += 1
                                Loop
                                If Me.Created Then
                                    ProgEncode.Value = CInt((pcount - 1) * (1000 / LB.Items.Count)) + CInt((1000 / LB.Items.Count / TotSec) * CInt(Mid(AllItems, StPosP, EndPosP - StPosP)))
                                    ProgEncode.Update()
                                    lblStat.Text = "Encoding: " & CInt(100 / ProgEncode.Maximum * ProgEncode.Value).ToString & "%"
                                End If
                            End If
                        End If

                        If Me.Created Then
                            Application.DoEvents()
                            sleep(100)
                        End If
                        ' Abort stops ffmpeg, clears temp and leaves the loop. The checks that
                        ' follow then skip the rest of this file, and the For loop ends.
                        If Abort Then
                            CloseProc(proc)
                            ClearCreateTempFolder()
                            Exit While
                        End If
                    End While
                    ' Probing the encoded file checks the result. If no duration can be read, the
                    ' encode has failed, and the thread reports it, unlocks the controls and ends.
                    If Not Abort Then
                        DurationTemp = ""
                        proc = New Process
                        proc.StartInfo.FileName = Path.Combine(Application.StartupPath, "ffmpeg.exe")
                        proc.StartInfo.WorkingDirectory = Application.StartupPath
                        proc.StartInfo.Arguments = "-i " & ControlChars.Quote & Application.StartupPath & "\TEMP\TEMP_" & pcount.ToString & ".mpg" & ControlChars.Quote
                        proc.StartInfo.UseShellExecute = False
                        proc.StartInfo.RedirectStandardOutput = True
                        proc.StartInfo.CreateNoWindow = True
                        proc.StartInfo.RedirectStandardError = True
                        Log(Path.GetFileName(proc.StartInfo.FileName) & " " & proc.StartInfo.Arguments)
                        Try
                            proc.Start()
                            Dim ProbeOutput As String = ""
                            Try
                                ProbeOutput = proc.StandardError.ReadToEnd
                                proc.WaitForExit()
                                Dim StartP2 As Integer = InStr(ProbeOutput, "Duration:")
                                If StartP2 > 1 Then
                                    Do Until Mid(ProbeOutput, StartP2, 1) = " "
                                        StartP2 += 1
                                    Loop
                                    StartP2 += 1
                                    Dim EndP2 As Integer = StartP2
                                    Do Until Mid(ProbeOutput, EndP2, 1) = ","
                                        EndP2 += 1
                                    Loop
                                    DurationTemp = Mid(ProbeOutput, StartP2, EndP2 - StartP2)
                                End If
                            Catch ex As Exception

                            End Try
                        Catch ex As Exception

                        End Try
                        If DurationTemp = "" Then
                            MsgBox("The encoding process failed. The DVD cannot be created.", MsgBoxStyle.Information, "Encoding Failed.")
                            lblStat.Text = "Failed."

                            EnableControlsForEncoding()
                            Exit Sub
                        End If

                        ' The output folder is created once, before the first title is added.
                        If Not Directory.Exists(OL) Then
                            Try
                                Directory.CreateDirectory(OL)
                            Catch ex As Exception
                                MsgBox("Cannot create output Folder. The DVD cannot be created.", MsgBoxStyle.Information, "DVD creation failed.")
                                lblStat.Text = "Failed."
                                EnableControlsForEncoding()
                                Exit Sub
                            End Try
                        End If

                        ' The size is rounded to whole megabytes, so 734003200 bytes adds 700 to
                        ' TotSize.
                        Dim MPGFile As New System.IO.FileInfo(Application.StartupPath & "\temp\TEMP_" & pcount.ToString & ".mpg")
                        Dim MPGFileLength As Integer

                        MPGFileLength = CInt(MPGFile.Length / 1024 / 1024)
                        TotSize += MPGFileLength
                        Dim ChapLine As String = ""
                        ' Builds chapter marks every five minutes from 0 using TwoDigits for the
                        ' hour and minute. TotSec first gains 300, and each pass takes 300 away
                        ' while TotSec / 60 is above 5. Example: 720 s gives marks at 0, 5 and 10
                        ' minutes; 120 s gives one mark at 0; a length of 0 gives no marks, so no
                        ' -c option.
                        Dim SD As New Date(2000, 1, 1, 0, 0, 0)
                        TotSec += 300
                        While TotSec / 60 > 5
                            TotSec -= 300
                            If ChapLine <> "" Then ChapLine &= ","
                            ChapLine &= TwoDigits(SD.Hour) & ":" & TwoDigits(SD.Minute) & ":00.0"
                            SD = DateAdd(DateInterval.Minute, 5, SD)
                        End While
                        Dim loopstr As String = ""
                        ' Only the last file gets the post command that jumps back to chapter 1,
                        ' and only when looping is checked.
                        If LB.Items.Count = pcount And chkLoop.Checked Then
                            loopstr = " -i post=" & ControlChars.Quote & "jump chapter 1;" & ControlChars.Quote
                        End If
                        If ChapLine <> "" Then ChapLine = " -c " & ChapLine
                        inp = inp & "<titleset>"
                        inp = inp & vbCrLf
                        inp = inp & "<titles>"
                        inp = inp & vbCrLf
                        inp = inp & "<video format=" & ControlChars.Quote & TargetTVStd2 & ControlChars.Quote & " aspect=" & ControlChars.Quote & AspRat & ControlChars.Quote & " resolution=" & ControlChars.Quote & "720xfull" & ControlChars.Quote & " />"
                        inp = inp & vbCrLf
                        inp = inp & "<pgc>"
                        inp = inp & vbCrLf
                        inp = inp & "<vob " & ChapLine & "file=" & ControlChars.Quote & Application.StartupPath & "\TEMP\TEMP_" & pcount.ToString & ".mpg" & ControlChars.Quote & "/>"
                        inp = inp & vbCrLf
                        inp = inp & "<post>" & loopstr & "</post>"
                        inp = inp & vbCrLf
                        inp = inp & "</pgc>"
                        inp = inp & vbCrLf
                        inp = inp & "</titles>"
                        inp = inp & vbCrLf
                        inp = inp & "</titleset>"
                        inp = inp & vbCrLf

                        ' Each file adds one title to the final dvdauthor call, for example ' -c
                        ' ... -f "...\TEMP_1.mpg" -v pal+16:9+720xfull '.
                        ResStr = ResStr & ChapLine & loopstr & " -f " & ControlChars.Quote & Application.StartupPath & "\TEMP\TEMP_" & pcount.ToString & ".mpg" & ControlChars.Quote & " -v " & TargetTVStd2 & "+" & AspRat & "+720xfull "
                        proc = New Process
                        proc.StartInfo.FileName = Path.Combine(Application.StartupPath, "dvdauthor.exe")
                        proc.StartInfo.WorkingDirectory = Application.StartupPath
                        proc.StartInfo.Arguments = "--title" & ChapLine & " -f " & ControlChars.Quote & Application.StartupPath & "\TEMP\TEMP_" & pcount.ToString & ".mpg" & ControlChars.Quote & loopstr & " -v " & TargetTVStd2 & "+" & AspRat & "+720xfull -o " & ControlChars.Quote & OL & ControlChars.Quote
                        proc.StartInfo.UseShellExecute = False
                        proc.StartInfo.RedirectStandardOutput = True
                        proc.StartInfo.CreateNoWindow = True
                        proc.StartInfo.RedirectStandardError = True
                    End If

                End If
            End If
            If Abort Then Exit For
        Next

        If Not Abort Then
            inp = inp & "</dvdauthor>"
            inp = inp & vbCrLf

            ProgEncode.Value = 0


            proc = New Process
            proc.StartInfo.FileName = Path.Combine(Application.StartupPath, "dvdauthor.exe")
            proc.StartInfo.WorkingDirectory = Application.StartupPath

            ' A single dvdauthor run writes every title from ResStr into OL.
            proc.StartInfo.Arguments = "--title" & ResStr & " -o " & ControlChars.Quote & OL & ControlChars.Quote
            proc.StartInfo.UseShellExecute = False
            proc.StartInfo.RedirectStandardOutput = True
            proc.StartInfo.CreateNoWindow = True
            proc.StartInfo.RedirectStandardError = True
            Log(Path.GetFileName(proc.StartInfo.FileName) & " " & proc.StartInfo.Arguments)
            proc.Start()
            While proc.HasExited = False
                Dim AllItems As String = proc.StandardError.ReadLine
                ' Reads the megabyte count between the space after "at" and the "M". "STAT: VOBU"
                ' lines fill 0 to 900 as 900 / TotSize * MB; "STAT: fixing VOBU" lines fill 900 to
                ' 1000. Example with TotSize 1000: VOBU at 480MB shows 43%, and fixing at 500MB
                ' shows 95%.
                If InStr(AllItems, "STAT: fixing VOBU") > 0 Then
                    Dim StPosP As Integer = InStr(AllItems, "STAT: fixing VOBU")
                    If StPosP > 0 Then
                        StPosP = InStr(StPosP, AllItems, "at")
                        If StPosP > 1 Then
                            Do Until Mid(AllItems, StPosP, 1) = " "
                                StPosP += 1
                            Loop
                            StPosP += 1
                            Dim EndPosP As Integer = StPosP
                            Do Until Mid(AllItems, EndPosP, 1) = "M"
                                EndPosP += 1
                            Loop
                            If Me.Created Then
                                ProgEncode.Value = 900 + CInt((100 / TotSize) * CInt(Mid(AllItems, StPosP, EndPosP - StPosP)))
                                ProgEncode.Update()
                                lblStat.Text = "Authoring DVD: " & CInt(100 / ProgEncode.Maximum * ProgEncode.Value).ToString & "%"
                            End If
                        End If
                    End If
                End If
                If InStr(AllItems, "STAT: VOBU") > 0 Then
                    Dim StPosP As Integer = InStr(AllItems, "STAT: VOBU")
                    If StPosP > 0 Then
                        StPosP = InStr(StPosP, AllItems, "at")
                        If StPosP > 1 Then
                            Do Until Mid(AllItems, StPosP, 1) = " "
                                StPosP += 1
                            Loop
                            StPosP += 1
                            Dim EndPosP As Integer = StPosP
                            Do Until Mid(AllItems, EndPosP, 1) = "M"
                                EndPosP += 1
                            Loop
                            If Me.Created Then
                                ProgEncode.Value = CInt((900 / TotSize) * CInt(Mid(AllItems, StPosP, EndPosP - StPosP)))
                                ProgEncode.Update()
                                lblStat.Text = "Authoring DVD: " & CInt(100 / ProgEncode.Maximum * ProgEncode.Value).ToString & "%"
                            End If
                        End If
                    End If
                End If
                If Me.Created Then
                    Application.DoEvents()
                    sleep(100)
                End If
                ' On abort, DeleteFiles runs twice on the output folder; the second pass retries
                ' whatever the first could not remove.
                If Abort Then
                    CloseProc(proc)
                    ClearCreateTempFolder()
                    DeleteFiles(OL)
                    DeleteFiles(OL)
                    Exit While
                End If
            End While

            ' Totvidts and DVDSize both add the rounded megabytes of each VIDEO_TS file, and
            ' DVDSize starts at 5. Authoring counts as good only when Totvidts exceeds TotSize /
            ' 1.2; for example, TotSize 3000 needs more than 2500.
            Dim sizegood As Boolean = False
            Dim Totvidts As Integer = 0
            DVDSize = 5
            If Not Abort Then

                If Directory.Exists(OL & "\VIDEO_TS") Then
                    For Each txtfile As String In Directory.GetFiles(OL & "\VIDEO_TS")
                        Dim FI As New FileInfo(txtfile)
                        Totvidts += CInt(FI.Length / 1024 / 1024)
                        DVDSize += CInt(FI.Length / 1024 / 1024)
                    Next
                    If Totvidts > (TotSize / 1.2) Then
                        sizegood = True
                    End If

                End If

                If sizegood = False Then
                    MsgBox("DVD authoring failed. The DVD cannot be created.", MsgBoxStyle.Information, "DVD creation failed.")
                    DeleteFiles(OL)
                    DeleteFiles(OL)
                    lblStat.Text = "Failed."
                    EnableControlsForEncoding()
                    Exit Sub
                End If

                ' dvdauthor -T writes the table of contents for the titlesets already in OL. The
                ' loop only waits for it, and its output is not read.
                proc = New Process
                proc.StartInfo.FileName = Path.Combine(Application.StartupPath, "dvdauthor.exe")
                proc.StartInfo.WorkingDirectory = Application.StartupPath
                proc.StartInfo.Arguments = "-T -o " & ControlChars.Quote & OL & ControlChars.Quote
                proc.StartInfo.UseShellExecute = False
                proc.StartInfo.RedirectStandardOutput = True
                proc.StartInfo.CreateNoWindow = True
                proc.StartInfo.RedirectStandardError = True
                Log(Path.GetFileName(proc.StartInfo.FileName) & " " & proc.StartInfo.Arguments)
                proc.Start()
                While proc.HasExited = False
                    sleep(20)
                End While
            End If
        End If

        ' After an abort, controls are touched only if the form still exists. On success the
        ' wizard moves to step 3 through UpdateStep, which calls ShowPanel7 and so fills the drive
        ' list from this thread.
        If Abort Then
            If Me.Created Then
                EnableControlsForEncoding()
                lblStat.Text = "Cancelled."
            End If
        Else
            EnableControlsForEncoding()
            PreviousStep = CurrentStep
            CurrentStep += 1
            UpdateStep()

        End If


    End Sub

    ''' <summary>
    ''' Recursively empties and removes a folder: its files, then each subfolder's contents, then
    ''' the emptied subfolders, then the folder itself. Every failure is ignored, so the caller
    ''' cannot tell whether anything remains. The parameter named Path hides System.IO.Path inside
    ''' this method.
    ''' </summary>
    Sub DeleteFiles(ByVal Path As String)
        Try
            For Each txtfile As String In Directory.GetFiles(Path)
                Try
                    File.Delete(txtfile)
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try
        Try
            For Each txtfile As String In Directory.GetDirectories(Path)
                DeleteFiles(txtfile)
            Next
        Catch ex As Exception

        End Try
        Try
            For Each txtfile As String In Directory.GetDirectories(Path)
                Try
                    Directory.Delete(txtfile)
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try
        Try
            Directory.Delete(Path)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Checks for ffmpeg.exe in the startup folder and, if it is missing, runs EncoderFinder.bat
    ''' hidden and waits for it, stopping if ffmpeg.exe still does not exist. It asks before
    ''' emptying an existing output folder, probes every listed file on the UI thread, and stops at
    ''' the first file whose size or duration cannot be read. Only then is StartEncoding started on
    ''' th.
    ''' </summary>
    Private Sub cmdStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStart.Click

        DisableControlsForEncoding()

        If File.Exists(Application.StartupPath & "\ffmpeg.exe") = False Then
            Directory.SetCurrentDirectory(Application.StartupPath)
            Shell(ControlChars.Quote & Application.StartupPath & "\EncoderFinder.bat" & ControlChars.Quote & " " & ControlChars.Quote & "Video to DVD" & ControlChars.Quote & " " & "FFMpeg", vbHide, True)
            If File.Exists(Application.StartupPath & "\ffmpeg.exe") = False Then
                EnableControlsForEncoding()
                Exit Sub
            End If
        End If

        ' An earlier abort leaves Abort True, so it must be cleared before a new run.
        Abort = False

        Dim InName As String = OpenF.FileName

        If InStr(InName, ".") > 1 Then
            InName = Mid(InName, 1, InStrRev(InName, ".") - 1)
        End If
        InName = Mid(InName, InStrRev(InName, Path.DirectorySeparatorChar) + 1)

        Dim OL As String = FB2.SelectedPath & "\DVD-VIDEO - " & InName

        If Directory.Exists(OL) Then
            If MsgBox("Output folder already exists." & vbCrLf & vbCrLf & "Do you wish to delete contents and continue?", MsgBoxStyle.Question + MsgBoxStyle.OkCancel, "Output Folder Exists") = MsgBoxResult.Cancel Then
                EnableControlsForEncoding()
                Exit Sub
            End If
            DeleteFiles(OL)
        End If

        ClearCreateTempFolder()

        ' The fields are cleared for each file so that a probe that reads nothing cannot inherit
        ' the previous file's values and pass the check below.
        For Each itm As String In LB.Items
            VideoWidth = Nothing
            VideoHeight = Nothing
            Duration = ""

            Dim proc As New Process
            proc.StartInfo.FileName = Path.Combine(Application.StartupPath, "ffmpeg.exe")
            proc.StartInfo.WorkingDirectory = Application.StartupPath
            proc.StartInfo.Arguments = "-i " & ControlChars.Quote & itm & ControlChars.Quote
            proc.StartInfo.UseShellExecute = False
            proc.StartInfo.RedirectStandardOutput = True
            proc.StartInfo.CreateNoWindow = True
            proc.StartInfo.RedirectStandardError = True
            Log(Path.GetFileName(proc.StartInfo.FileName) & " " & proc.StartInfo.Arguments)
            Try
                proc.Start()
                Dim ProbeOutput As String = ""
                Try
                    ProbeOutput = proc.StandardError.ReadToEnd
                    proc.WaitForExit()
                    Dim StartP As Integer = InStr(ProbeOutput, "Video:")
                    If StartP > 1 Then
                        While InStr(StartP + 1, ProbeOutput, "x") > 0
                            StartP = InStr(StartP + 1, ProbeOutput, "x")
                            If StartP > 1 Then
                                If Mid(ProbeOutput, StartP - 1, 1) Like "[0-9]" And Mid(ProbeOutput, StartP + 1, 1) Like "[0-9]" Then
                                    Do Until Mid(ProbeOutput, StartP, 1) = " "
                                        StartP -= 1
                                    Loop
                                    StartP += 1
                                    Dim EndP As Integer = StartP
                                    Do Until Mid(ProbeOutput, EndP, 1) = " "
                                        EndP += 1
                                    Loop
                                    Dim SizeText As String = Mid(ProbeOutput, StartP, EndP - StartP)
                                    VideoWidth = CInt(Split(SizeText, "x")(0))
                                    VideoHeight = CInt(Split(SizeText, "x")(1))
                                    Exit While
                                End If
                            End If
                        End While
                    End If
                    StartP = InStr(ProbeOutput, "Duration:")
                    If StartP > 1 Then
                        Do Until Mid(ProbeOutput, StartP, 1) = " "
                            StartP += 1
                        Loop
                        StartP += 1
                        Dim EndP As Integer = StartP
                        Do Until Mid(ProbeOutput, EndP, 1) = ","
                            EndP += 1
                        Loop
                        Duration = Mid(ProbeOutput, StartP, EndP - StartP)
                    End If
                Catch ex As Exception

                End Try
            Catch ex As Exception

            End Try
            ' Every listed file must yield a duration in hh:mm:ss form (not "N/A") and positive
            ' width and height, or nothing is encoded.
            If Duration Like "*:*:*" And VideoWidth > 0 And VideoHeight > 0 Then
            Else
                MsgBox("Error: The attributes of the video could not be retrieved.", MsgBoxStyle.Critical, "Error creating DVD")
                EnableControlsForEncoding()
                Exit Sub
            End If
        Next


        ' The form may have closed while a message box was open.
        If Not Created Then Exit Sub

        th = New Threading.Thread(AddressOf StartEncoding)
        th.IsBackground = False
        th.Priority = Threading.ThreadPriority.Normal
        th.Start()

    End Sub

    Private Sub cmdAbort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Abort = True
    End Sub

    ''' <summary>
    ''' Stops a process in stages: CloseMainWindow, then up to 41 polls, then Kill with up to 101
    ''' polls, repeated three times, and a final Kill. It returns as soon as GetProcessById throws,
    ''' which happens once the process id is no longer running. The ByRef parameter is never
    ''' reassigned.
    ''' </summary>
    Sub CloseProc(ByRef Proc As Process)
        Try
            Proc.CloseMainWindow()
        Catch ex As Exception

        End Try

        For i2 As Integer = 0 To 40
            sleep(100)
            Try
                Process.GetProcessById(Proc.Id)
            Catch ex As Exception
                Exit Sub
            End Try
        Next
        Try
            Proc.Kill()
        Catch ex As Exception

        End Try

        For i2 As Integer = 0 To 100
            sleep(100)
            Try
                Process.GetProcessById(Proc.Id)
            Catch ex As Exception
                Exit Sub
            End Try
        Next
        Try
            Proc.Kill()
        Catch ex As Exception

        End Try

        For i2 As Integer = 0 To 100
            sleep(100)
            Try
                Process.GetProcessById(Proc.Id)
            Catch ex As Exception
                Exit Sub
            End Try
        Next
        Try
            Proc.Kill()
        Catch ex As Exception

        End Try

        For i2 As Integer = 0 To 100
            sleep(100)
            Try
                Process.GetProcessById(Proc.Id)
            Catch ex As Exception
                Exit Sub
            End Try
        Next

        Try
            Proc.Kill()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdAbort_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAbort.Click
        Abort = True
    End Sub

    Private Sub Panel7_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel7.Paint

    End Sub

    ''' <summary>
    ''' Sets the media message and the visibility of the write group from DVDSize, then disables the
    ''' write controls and, if a drive is listed, runs dvd+rw-mediainfo on its letter and reads
    ''' standard output. Writing is offered only for a blank disc whose report lists write speeds,
    ''' and when DVDSize exceeds DVDRSize the report must also mention double layer.
    ''' </summary>
    Sub RefreshDrives()

        If DVDSize <= DVDRSize Then
            lblMediaReq.Text = "Any blank DVD media required"
            GroupDVD.Visible = True
            cmdISO.Visible = True
            Progburn.Visible = True
        ElseIf DVDSize < MaxSize Then
            lblMediaReq.Text = "Double Layer Media Required"
            GroupDVD.Visible = True
            cmdISO.Visible = True
            Progburn.Visible = True
        Else

            GroupDVD.Visible = False
            lblMediaReq.Text = "The DVD is too big to be written. Try using a lower quality setting."
            cmdISO.Visible = False
            Progburn.Visible = False
        End If

        CmdRefresh.Enabled = False
        DropSpeed.Enabled = False
        cmdBurn.Enabled = False
        lblBlank.Text = ""
        ' With no drives only the size message is updated, and CmdRefresh stays disabled.
        If DropDrive.Items.Count = 0 Then Exit Sub


        Dim proc As New Process

        proc.StartInfo.FileName = Path.Combine(Application.StartupPath, "dvd+rw-mediainfo.exe")
        proc.StartInfo.WorkingDirectory = Application.StartupPath
        proc.StartInfo.Arguments = Mid(DropDrive.Items.Item(DropDrive.SelectedIndex).ToString, 1, 2)
        proc.StartInfo.WorkingDirectory = Application.StartupPath
        proc.StartInfo.UseShellExecute = False
        proc.StartInfo.RedirectStandardOutput = True
        proc.StartInfo.CreateNoWindow = True
        proc.StartInfo.RedirectStandardError = True
        Log(Path.GetFileName(proc.StartInfo.FileName) & " " & proc.StartInfo.Arguments)
        proc.Start()
        Dim MediaReport As String = proc.StandardOutput.ReadToEnd
        proc.WaitForExit()

        If MediaReport Like "*Disc status*blank*" And MediaReport Like "*Mounted Media*DVD*Write Speed*" Then
            ' The media description is the text after the first ", " following "Mounted Media:",
            ' up to the line end.
            Dim mline As Integer = InStr(MediaReport, "Mounted Media:")
            mline = InStr(mline, MediaReport, ", ") + 2
            Dim endmline As Integer = InStr(mline, MediaReport, vbCrLf)
            lblBlank.Text = Mid(MediaReport, mline, endmline - mline)
            If DVDSize > DVDRSize Then
                If (InStr(LCase(MediaReport), "double layer") > 0) = True Then
                    cmdBurn.Enabled = True
                    DropSpeed.Enabled = True
                End If
            Else
                cmdBurn.Enabled = True
                DropSpeed.Enabled = True
            End If
            If DropSpeed.Enabled = True Then
                Dim Pos As Integer = 1
                DropSpeed.Items.Clear()
                Speeds.Clear()
                ' Parses each "Write Speed #" line. Example: "#0:   8.0x1385=..." gives the whole
                ' part "8" (found by stepping back two characters from the dot and skipping spaces
                ' and tabs) and the fraction "0", which is dropped, so the entry is "8x Speed"
                ' with speed "8". "2.4x" gives "2.4", and "16.0x" gives "16". Inserting at index 0
                ' reverses the report order in both lists, so index 0 is the last speed listed.
                While InStr(Pos, MediaReport, "Write Speed #") > 0
                    Pos = InStr(Pos, MediaReport, "Write Speed #") + 2
                    Pos = InStr(Pos, MediaReport, "#") + 1
                    endmline = InStr(Pos, MediaReport, ".")
                    Pos = InStr(Pos, MediaReport, ".") - 2
                    Do
                        If Mid(MediaReport, Pos, 1) = " " Or Mid(MediaReport, Pos, 1) = Chr(9) Then
                            Pos += 1
                        Else
                            Exit Do
                        End If
                    Loop
                    Dim FractionStart As Integer = endmline + 1
                    Dim XPos As Integer = Pos
                    XPos = InStr(XPos, MediaReport, "x")
                    Dim Fraction As String = Mid(MediaReport, FractionStart, XPos - FractionStart)
                    If Fraction = "0" Then
                        Fraction = ""
                    Else
                        Fraction = "." & Fraction
                    End If
                    DropSpeed.Items.Insert(0, Mid(MediaReport, Pos, endmline - Pos) & Fraction & "x Speed")
                    Speeds.Insert(0, Mid(MediaReport, Pos, endmline - Pos) & Fraction)
                End While
                If DropSpeed.Items.Count = 0 Then
                    DropSpeed.Enabled = False
                    cmdBurn.Enabled = False
                Else
                    DropSpeed.SelectedIndex = 0
                End If
            End If
        Else
            lblBlank.Text = "No Blank DVD Media"
        End If

        CmdRefresh.Enabled = True

    End Sub

    Private Sub CmdRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRefresh.Click
        RefreshDrives()

    End Sub

    ''' <summary>
    ''' Fires also when ShowPanel7 sets SelectedIndex. It saves the entry text, which ShowPanel7
    ''' matches later, and checks the media again.
    ''' </summary>
    Private Sub DropDrive_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DropDrive.SelectedIndexChanged
        WriteSetting("Drive", DropDrive.Items.Item(DropDrive.SelectedIndex).ToString)
        RefreshDrives()
    End Sub


    ''' <summary>
    ''' Locks the burn panel, blocks closing through CancelExit and runs StartBurning on thburn.
    ''' StartBurning restores the controls when it finishes.
    ''' </summary>
    Private Sub cmdBurn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBurn.Click
        CancelExit = True
        cmdBurn.Enabled = False
        cmdISO.Visible = False
        CmdRefresh.Enabled = False
        CmdCancel.Enabled = False
        DropDrive.Enabled = False
        CmdNext.Enabled = False
        CmdBack.Enabled = False
        DropSpeed.Enabled = False

        thburn = New Threading.Thread(AddressOf StartBurning)
        thburn.IsBackground = False
        thburn.Priority = Threading.ThreadPriority.Normal
        thburn.Start()

    End Sub

    ''' <summary>
    ''' Scans rows 1 to 230 from the top, sampling every second column from a start of 20 to 25 (set
    ''' by Rnd) up to 700. The first pixel whose R+G+B exceeds 38 marks picture, and its row is
    ''' returned as the top border height, for example 72. It returns 0 when row 1 already has
    ''' picture or nothing is found. Row 0 is never read, and the image must be at least 701 pixels
    ''' wide and 231 high.
    ''' </summary>
    Function GetStartOfPic(ByVal Filename As String) As Integer
        Dim bmp1 As Bitmap
        bmp1 = New Bitmap(Filename.Replace("\", Path.DirectorySeparatorChar))
        Dim x As Integer
        For y As Integer = 1 To 230
            For x = (20 + (5 * Rnd)) To 700 Step 2
                Dim c2 As Color = bmp1.GetPixel(x, y)
                If CInt(c2.R) + CInt(c2.G) + CInt(c2.B) > 38 Then
                    If y = 1 Then
                        bmp1.Dispose()
                        Return 0
                    Else
                        bmp1.Dispose()
                        Return y
                    End If
                End If
            Next
        Next
        bmp1.Dispose()
        Return 0
    End Function

    ''' <summary>
    ''' Scans upward from row TargetHeight - 1 to 20 and returns TargetHeight minus the first bright
    ''' row. Example: picture first found at row 503 of 576 gives a bottom border of 73. It returns
    ''' 0 when the bottom row already has picture or nothing is found.
    ''' </summary>
    Function GetendOfPic(ByVal Filename As String) As Integer
        Dim bmp1 As Bitmap
        bmp1 = New Bitmap(Filename.Replace("\", Path.DirectorySeparatorChar))
        Dim x As Integer
        For y As Integer = TargetHeight - 1 To 20 Step -1
            For x = (20 + (5 * Rnd)) To 700 Step 2
                Dim c2 As Color = bmp1.GetPixel(x, y)
                If CInt(c2.R) + CInt(c2.G) + CInt(c2.B) > 38 Then
                    If y = TargetHeight - 1 Then
                        bmp1.Dispose()
                        Return 0
                    Else
                        bmp1.Dispose()
                        Return TargetHeight - y
                    End If
                End If
            Next
        Next
        bmp1.Dispose()
        Return 0
    End Function

    ''' <summary>
    ''' Here the loop variable y is the column, read as GetPixel(y, x). It scans columns 719 down to
    ''' 20 over rows 90 to 380 (every second row) and returns 720 minus the first bright column, so
    ''' column 700 gives a right border of 20.
    ''' </summary>
    Function GetEndOfPicX(ByVal Filename As String) As Integer
        Dim bmp1 As Bitmap
        bmp1 = New Bitmap(Filename.Replace("\", Path.DirectorySeparatorChar))
        Dim x As Integer
        For y As Integer = 719 To 20 Step -1
            For x = 90 To 380 Step 2
                Dim c2 As Color = bmp1.GetPixel(y, x)
                If CInt(c2.R) + CInt(c2.G) + CInt(c2.B) > 38 Then
                    If y = 719 Then
                        bmp1.Dispose()
                        Return 0
                    Else
                        bmp1.Dispose()
                        Return 720 - y
                    End If
                End If
            Next
        Next
        bmp1.Dispose()
        Return 0
    End Function

    ''' <summary>
    ''' Scans columns 1 to 700 from the left over rows 90 to 380 and returns the first bright column
    ''' as the left border width, or 0 when column 1 is already bright or nothing is found.
    ''' </summary>
    Function GetStartOfPicX(ByVal Filename As String) As Integer
        Dim bmp1 As Bitmap
        bmp1 = New Bitmap(Filename.Replace("\", Path.DirectorySeparatorChar))
        Dim x As Integer
        For y As Integer = 1 To 700
            For x = 90 To 380 Step 2
                Dim c2 As Color = bmp1.GetPixel(y, x)
                If CInt(c2.R) + CInt(c2.G) + CInt(c2.B) > 38 Then
                    If y = 1 Then
                        bmp1.Dispose()
                        Return 0
                    Else
                        bmp1.Dispose()
                        Return y
                    End If
                End If
            Next
        Next
        bmp1.Dispose()
        Return 0
    End Function

    ''' <summary>
    ''' Initializes BASS, calls BASS_CD_Door with 3 for drive indexes 0 to 100, releases each index,
    ''' then stops and frees BASS. Every call is wrapped, so indexes with no drive and any failure
    ''' are skipped silently.
    ''' </summary>
    Sub UnlockCDDrives()
        Try
            BASS_Init(1, 44100, Bass_Device.Device_Default, Me.Handle.ToInt32(), 0)
            For x As Integer = 0 To 100
                Try
                    BASS_CD_Door(x, 3)
                Catch ex As Exception

                End Try
            Next


        Catch ex As Exception

        End Try

        For x As Integer = 0 To 100
            Try

                BASS_CD_Release(x)

            Catch ex As Exception

            End Try
        Next

        Try
            BASS_Stop()
        Catch ex As Exception

        End Try

        Try
            BASS_Free()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Looks through BASS CD drive indexes 0 to 100 for the one whose letter, as Chr(65 + letter),
    ''' matches the first character of DriveLetter; for example, letter 4 gives "E". It reports
    ''' whether BASS_CD_DoorIsLocked returned 1 for that drive, and returns False when no drive
    ''' matches.
    ''' </summary>
    Function IsDriveLocked(ByVal DriveLetter As String) As Boolean
        For x As Integer = 0 To 100
            Try
                Dim cdinfod As New BASS_CD_INFO
                BASS_CD_GetInfo(x, cdinfod)
                If LCase(Mid(DriveLetter, 1, 1)) = LCase(Chr(65 + cdinfod.letter)) Then

                    If BASS_CD_DoorIsLocked(x) = 1 Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            Catch ex As Exception

            End Try
        Next
        Return False
    End Function

    ''' <summary>
    ''' Reads a string value from the program's key under HKEY_CURRENT_USER, passing DefVal through
    ''' to GetValueString.
    ''' </summary>
    Public Function GetSetting(ByVal Setting As String, Optional ByVal DefVal As String = "") As String
        Return reg.GetValueString(CRegistry.RootKey.HKEY_CURRENT_USER, "SOFTWARE\PellaVik", Setting, DefVal).ToString
    End Function

    Public Function GetSettingInt(ByVal Setting As String, Optional ByVal DefVal As Integer = 0) As Integer
        Return reg.GetValueInt(CRegistry.RootKey.HKEY_CURRENT_USER, "SOFTWARE\PellaVik", Setting, DefVal)
    End Function

    ''' <summary>
    ''' Writes a value to the same key that GetSetting reads.
    ''' </summary>
    Public Sub WriteSetting(ByVal Setting As String, ByVal Value As Object)
        reg.SetValue(CRegistry.RootKey.HKEY_CURRENT_USER, "SOFTWARE\PellaVik", Setting, Value, True)

    End Sub

    ''' <summary>
    ''' The handler runs on both checking and unchecking, and it writes without looking at Checked.
    ''' Mainfrm_Load reads only the "PAL" value back.
    ''' </summary>
    Private Sub RadNTSC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadNTSC.CheckedChanged
        WriteSetting("NTSC", "1")
        WriteSetting("PAL", "0")
    End Sub

    Private Sub RadPAL_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadPAL.CheckedChanged
        WriteSetting("NTSC", "0")
        WriteSetting("PAL", "1")
    End Sub

    Private Sub Panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint

    End Sub

    ''' <summary>
    ''' Shows a multi-select file dialog opened in the last used folder. It makes sure ffmpeg.exe
    ''' exists (trying EncoderFinder.bat once if not), and adds each file to LB only if
    ''' TestVideoValid's one-second trial encode succeeds. The aspect radios are shown only with
    ''' more than one file, because StartEncoding reads them only then.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        OpenF.Title = "Select Video File"
        OpenF.FileName = ""
        OpenF.Filter = "All Files|*.*"
        OpenF.InitialDirectory = GetSetting("FileOpenFolder")
        OpenF.Multiselect = True
        If OpenF.ShowDialog() <> DialogResult.Cancel Then
            ' Saves the folder part of the first selected path; "C:\clips\a.avi" stores
            ' "C:\clips".
            WriteSetting("FileOpenFolder", Mid(OpenF.FileName, 1, InStrRev(OpenF.FileName, Path.DirectorySeparatorChar) - 1))
            For Each itm As String In OpenF.FileNames
                If File.Exists(Application.StartupPath & "\ffmpeg.exe") = False Then
                    Directory.SetCurrentDirectory(Application.StartupPath)
                    Shell(ControlChars.Quote & Application.StartupPath & "\EncoderFinder.bat" & ControlChars.Quote & " " & ControlChars.Quote & "Video to DVD" & ControlChars.Quote & " " & "FFMpeg", vbHide, True)
                    If File.Exists(Application.StartupPath & "\ffmpeg.exe") = False Then
                        cmdClear.Enabled = False
                        CmdNext.Enabled = False
                        lblAspect.Visible = False
                        Rad43.Visible = False
                        Rad169.Visible = False
                        Exit Sub
                    End If
                End If
                If TestVideoValid(itm) Then
                    LB.Items.Add(itm)
                Else
                    MsgBox("Invalid or corrupt video file:" & vbCrLf & vbCrLf & itm, MsgBoxStyle.Exclamation, "Invalid Video File")
                End If
            Next
        End If

        If LB.Items.Count > 1 Then
            lblAspect.Visible = True
            Rad43.Visible = True
            Rad169.Visible = True
        Else
            lblAspect.Visible = False
            Rad43.Visible = False
            Rad169.Visible = False
        End If
        If LB.Items.Count > 0 Then
            cmdClear.Enabled = True
            CmdNext.Enabled = True
        Else
            cmdClear.Enabled = False
            CmdNext.Enabled = False
        End If
    End Sub

    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        LB.Items.Clear()
        lblAspect.Visible = False
        Rad43.Visible = False
        Rad169.Visible = False
        cmdClear.Enabled = False
        CmdNext.Enabled = False
    End Sub

    ''' <summary>
    ''' Asks for the ISO path, remembers its folder, locks the burn panel, blocks closing through
    ''' CancelExit and runs StartISO on thburn.
    ''' </summary>
    Private Sub cmdISO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdISO.Click
        SF.Title = "Select Output ISO File"
        SF.FileName = ""
        SF.Filter = "ISO Images|*.iso"
        SF.InitialDirectory = GetSetting("FileSaveFolder")
        If SF.ShowDialog <> DialogResult.Cancel Then
            WriteSetting("FileSaveFolder", Mid(SF.FileName, 1, InStrRev(SF.FileName, Path.DirectorySeparatorChar) - 1))
            cmdISO.Visible = False
            CancelExit = True
            cmdBurn.Enabled = False
            CmdRefresh.Enabled = False
            CmdCancel.Enabled = False
            DropDrive.Enabled = False
            CmdNext.Enabled = False
            CmdBack.Enabled = False
            DropSpeed.Enabled = False

            thburn = New Threading.Thread(AddressOf StartISO)
            thburn.IsBackground = False
            thburn.Priority = Threading.ThreadPriority.Normal
            thburn.Start()
        End If

    End Sub

    ''' <summary>
    ''' Mainfrm_Load reads only the "43" value back, so 16:9 is restored whenever that value is not
    ''' "1".
    ''' </summary>
    Private Sub Rad43_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rad43.CheckedChanged
        WriteSetting("43", "1")
        WriteSetting("169", "0")
    End Sub

    Private Sub Rad169_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rad169.CheckedChanged
        WriteSetting("43", "0")
        WriteSetting("169", "169")
    End Sub

    Private Sub ChkLetterBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkLetterBox.CheckedChanged

    End Sub

    ''' <summary>
    ''' Saved so that Mainfrm_Load can restore the checkbox. StartEncoding reads the box itself to
    ''' add the jump back to chapter 1 on the last title.
    ''' </summary>
    Private Sub chkLoop_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLoop.CheckedChanged
        If chkLoop.Checked = True Then
            WriteSetting("Loop", "1")
        Else
            WriteSetting("Loop", "0")
        End If
    End Sub

End Class
