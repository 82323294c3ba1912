Imports System.IO
Imports System.Windows.Forms
Imports Xunit

Public Class DriveTests

    ''' <summary>
    ''' This folder is what the drive query reports as drive dv, and the media tools treat it as the
    ''' disc: the disc is blank while the folder is missing or empty.
    ''' </summary>
    Private ReadOnly Drive As String = Path.Combine(Application.StartupPath, "dv")

    <Fact>
    Public Sub StepThreeTellsBlankMediaFromAWrittenDisc()
        ' Removing the folder makes the media report say blank.
        If Directory.Exists(Drive) Then Directory.Delete(Drive, True)
        Dim Wizard As PellaVik.Mainfrm = ShowDriveStep(ConvertedFolder())
        Assert.Equal("dv Stand-in DVD Writer", Wizard.DropDrive.Text)
        Assert.Equal("Any blank DVD media required", Wizard.lblMediaReq.Text)
        Assert.Equal("DVD-R Sequential", Wizard.lblBlank.Text)
        Assert.True(Wizard.cmdBurn.Enabled)
        ' The media report lists 16.0x, 8.0x and 2.4x; the test expects them in ascending order,
        ' with the trailing .0 dropped.
        Assert.Equal({"2.4x Speed", "8x Speed", "16x Speed"}, Wizard.DropSpeed.Items.Cast(Of String)())

        ' Any entry in the folder makes the report say complete, so the media is no longer blank.
        Directory.CreateDirectory(Path.Combine(Drive, "VIDEO_TS"))
        Wizard.CmdRefresh.PerformClick()
        Assert.Equal("No Blank DVD Media", Wizard.lblBlank.Text)
        Assert.False(Wizard.cmdBurn.Enabled)
        Wizard.Close()
        Directory.Delete(Drive, True)
    End Sub

    <Fact>
    Public Sub LargerLayoutsNeedDoubleLayerMediaOrCannotBeWritten()
        Dim Wizard As PellaVik.Mainfrm = ShowDriveStep(ConvertedFolder())
        ' One unit past the single-layer size calls for double-layer media; burning is refused,
        ' but an ISO image can still be made.
        Wizard.DVDSize = PellaVik.Mainfrm.DVDRSize + 1
        Wizard.RefreshDrives()
        Assert.Equal("Double Layer Media Required", Wizard.lblMediaReq.Text)
        Assert.False(Wizard.cmdBurn.Enabled)
        Assert.True(Wizard.cmdISO.Visible)

        ' At MaxSize, both the DVD group and the ISO button are hidden.
        Wizard.DVDSize = PellaVik.Mainfrm.MaxSize
        Wizard.RefreshDrives()
        Assert.False(Wizard.GroupDVD.Visible)
        Assert.False(Wizard.cmdISO.Visible)
        Wizard.Close()
    End Sub

    <Fact>
    Public Sub BurnWritesTheFolderAndChecksTheDisc()
        If Directory.Exists(Drive) Then Directory.Delete(Drive, True)
        Dim Folder As String = ConvertedFolder()
        Dim Wizard As PellaVik.Mainfrm = ShowDriveStep(Folder)
        Wizard.cmdBurn.PerformClick()
        ' This Close is made during writing, and the form must stay open.
        Wizard.Close()
        Assert.True(Wizard.Created, "the form closed while writing")
        Assert.Equal("Writing Success", CloseMessageBox())
        Dim Titles As String = Path.Combine(Folder, "VIDEO_TS")
        ' Each file on the disc must match its source byte for byte.
        For Each Written As String In Directory.GetFiles(Titles)
            Assert.Equal(File.ReadAllBytes(Written), File.ReadAllBytes(Path.Combine(Drive, "VIDEO_TS", Path.GetFileName(Written))))
        Next
        ' The disc must hold no files beyond those in the source folder.
        Assert.Equal(Directory.GetFiles(Titles).Length, Directory.GetFiles(Path.Combine(Drive, "VIDEO_TS")).Length)
        ' Cancel becomes enabled again once writing has ended, and only then is the form closed.
        WaitFor(Function() Wizard.CmdCancel.Enabled)
        Wizard.Close()
        Directory.Delete(Drive, True)
    End Sub

    <Fact>
    Public Sub BurnWithoutTheDvdVideoFolderFails()
        If Directory.Exists(Drive) Then Directory.Delete(Drive, True)
        ' This folder is never created, so growisofs finds no source directory and returns 1.
        Dim Wizard As PellaVik.Mainfrm = ShowDriveStep(Path.Combine(WorkFolder, "nothing", "DVD-VIDEO - first"))
        Wizard.cmdBurn.PerformClick()
        Assert.Equal("Writing failed", CloseMessageBox())
        WaitFor(Function() Wizard.CmdCancel.Enabled)
        Wizard.Close()
    End Sub

End Class
