Imports System.IO
Imports System.Windows.Forms

''' <summary>
''' What the tests share: clips of a few seconds made with ffmpeg, the wizard as the program starts
''' it, waiting on the worker threads, and the message boxes they end with.
''' </summary>
Module Helpers

    Public ReadOnly WorkFolder As String = Path.Combine(Path.GetTempPath(), "PellaVik.Tests")

    ''' <summary>A 4 second clip; a letterboxed one has 60 black rows above and below its picture.</summary>
    Function MakeClip(ByVal Name As String, Optional ByVal Letterbox As Boolean = False) As String
        Dim FileName As String = Path.Combine(WorkFolder, Name)
        If Not File.Exists(FileName) Then
            Directory.CreateDirectory(WorkFolder)
            Dim Video As String = "testsrc=size=640x" & If(Letterbox, "360", "480") & ":rate=25:duration=4,noise=alls=40:allf=t" & If(Letterbox, ",pad=640:480:0:60", "")
            Dim Proc As Process = Process.Start(New ProcessStartInfo("ffmpeg", "-v error -f lavfi -i " & Video & " -f lavfi -i sine=duration=4 -b:v 2M -y '" & FileName & "'") With {.UseShellExecute = False})
            Proc.WaitForExit()
        End If
        Return FileName
    End Function

    ''' <summary>A new wizard, loaded and shown on step 0 as Main starts it.</summary>
    Function StartWizard() As PellaVik.Mainfrm
        CurrentStep = 0
        PreviousStep = 0
        Dim Wizard As New PellaVik.Mainfrm
        Wizard.Show()
        Application.DoEvents()
        Return Wizard
    End Function

    ''' <summary>Step 2 of the wizard with the output folder chosen, as Back from step 3 shows it.</summary>
    Sub ShowConvertStep(ByVal Wizard As PellaVik.Mainfrm, ByVal OutputFolder As String)
        Wizard.FB2.SelectedPath = OutputFolder
        CurrentStep = 2
        PreviousStep = 3
        Wizard.UpdateStep()
    End Sub

    ''' <summary>Step 3 after a conversion of the first clip into Folder's parent.</summary>
    Function ShowDriveStep(ByVal Folder As String) As PellaVik.Mainfrm
        Dim Wizard As PellaVik.Mainfrm = StartWizard()
        Wizard.OpenF.FileName = MakeClip("first.avi")
        Wizard.FB2.SelectedPath = Path.GetDirectoryName(Folder)
        CurrentStep = 3
        Wizard.UpdateStep()
        Return Wizard
    End Function

    Function WaitFor(ByVal Condition As Func(Of Boolean), Optional ByVal Seconds As Integer = 180) As Boolean
        Dim Deadline As Date = Now.AddSeconds(Seconds)
        While Not Condition()
            If Now > Deadline Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(100)
        End While
        Return True
    End Function

    ''' <summary>Waits for the message box that a worker thread shows, closes it and returns its title.</summary>
    Function CloseMessageBox() As String
        Dim Box As Form = Nothing
        WaitFor(Function()
                    Try
                        Box = Application.OpenForms.Cast(Of Form).ToArray().FirstOrDefault(Function(F) F.GetType().Name = "MessageBoxForm")
                    Catch ex As InvalidOperationException
                        ' The worker thread opened or closed a form meanwhile.
                    End Try
                    Return Box IsNot Nothing
                End Function)
        If Box Is Nothing Then Return ""
        Box.Invoke(New MethodInvoker(AddressOf Box.Close))
        Return Box.Text
    End Function

    Private Converted As String

    ''' <summary>
    ''' Converts two clips, the second letterboxed, to PAL with High Quality, 16:9 and Loop, through Start
    ''' on step 2, once for all tests; returns the DVD-Video folder, named after the first clip.
    ''' </summary>
    Function ConvertedFolder() As String
        If Converted Is Nothing Then
            Dim Output As String = Path.Combine(WorkFolder, "out")
            If Directory.Exists(Output) Then Directory.Delete(Output, True)
            Directory.CreateDirectory(Output)
            Dim Wizard As PellaVik.Mainfrm = StartWizard()
            Wizard.OpenF.FileName = MakeClip("first.avi")
            Wizard.LB.Items.Add(Wizard.OpenF.FileName)
            Wizard.LB.Items.Add(MakeClip("letterboxed.avi", True))
            Wizard.RadPAL.Checked = True
            Wizard.RadHigh.Checked = True
            Wizard.Rad169.Checked = True
            Wizard.chkLoop.Checked = True
            ShowConvertStep(Wizard, Output)
            Wizard.cmdStart.PerformClick()
            WaitFor(Function() Wizard.Panel7.Visible OrElse Wizard.lblStat.Text = "Failed.")
            Wizard.Close()
            Converted = Path.Combine(Output, "DVD-VIDEO - first")
        End If
        Return Converted
    End Function

End Module
