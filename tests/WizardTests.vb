Imports System.IO
Imports System.Windows.Forms
Imports Xunit

Public Class WizardTests

    <Fact>
    Public Sub SavedChoicesComeBackAtTheNextStart()
        ' Each choice is set one way and then the other, so the second wizard must show the last
        ' values and not its defaults.
        Dim First As PellaVik.Mainfrm = StartWizard()
        First.RadNTSC.Checked = True
        First.Rad169.Checked = True
        First.chkLoop.Checked = False
        First.RadPAL.Checked = True
        First.Rad43.Checked = True
        First.chkLoop.Checked = True
        First.Close()

        ' This new wizard must load the choices the first one saved when it closed.
        Dim Second As PellaVik.Mainfrm = StartWizard()
        Assert.True(Second.RadPAL.Checked)
        Assert.True(Second.Rad43.Checked)
        Assert.True(Second.chkLoop.Checked)
        Second.Close()
    End Sub

    <Fact>
    Public Sub StartClearsTempOrSaysItCannotBeWritten()
        Dim Temp As String = Path.Combine(Application.StartupPath, "temp")
        Directory.CreateDirectory(Temp)
        ' A file left over from an earlier run.
        File.WriteAllText(Path.Combine(Temp, "left.mpg"), "")
        Dim Wizard As PellaVik.Mainfrm = StartWizard()
        ' Starting the wizard empties temp, and Next stays enabled.
        Assert.Empty(Directory.GetFiles(Temp))
        Assert.True(Wizard.CmdNext.Enabled)
        Wizard.Close()

        Directory.Delete(Temp)
        ' A file with the folder's name makes temp unusable, so the start page must show an error
        ' and disable Next.
        File.WriteAllText(Temp, "a file where the folder should be")
        Try
            Wizard = StartWizard()
            Assert.StartsWith("Error: Could not access temporary folder.", Wizard.lblstart.Text)
            Assert.False(Wizard.CmdNext.Enabled)
            Wizard.Close()
        Finally
            ' Finally removes the file even if an assertion fails, so later starts can create temp
            ' again.
            File.Delete(Temp)
        End Try
    End Sub

    <Fact>
    Public Sub NextAndBackMoveBetweenTheSteps()
        Dim Wizard As PellaVik.Mainfrm = StartWizard()
        Assert.True(Wizard.Panel1.Visible)
        Wizard.CmdNext.PerformClick()
        ' CurrentStep is shared across wizards, which is why StartWizard resets it to 0.
        Assert.Equal(1, CurrentStep)
        Assert.True(Wizard.Panel3.Visible)
        Assert.False(Wizard.Panel1.Visible)
        Wizard.CmdBack.PerformClick()
        Assert.Equal(0, CurrentStep)
        Assert.True(Wizard.Panel1.Visible)
        ' Back is disabled on the first step.
        Assert.False(Wizard.CmdBack.Enabled)
        Wizard.Close()
    End Sub

    <Fact>
    Public Sub CommandsTheProgramRunsAreLogged()
        Dim Clip As String = MakeClip("first.avi")
        Dim Wizard As PellaVik.Mainfrm = StartWizard()
        ' The check runs ffmpeg on the first second of the clip, and the command is written to the
        ' log under its Windows name, ffmpeg.exe, with the path in double quotes.
        Wizard.TestVideoValid(Clip)
        Wizard.Close()
        Dim LogText As String = File.ReadAllText(Path.Combine(Application.StartupPath, "LOG", "log.txt"))
        Assert.Contains("ffmpeg.exe -t 1 -i """ & Clip & """ -target pal-dvd", LogText)
    End Sub

End Class
