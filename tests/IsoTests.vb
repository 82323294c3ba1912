Imports System.IO
Imports Xunit

Public Class IsoTests

    ''' <summary>Runs StartISO as Create ISO does, once the file is chosen; returns the message box title.</summary>
    Private Function CreateIso(ByVal Folder As String, ByVal Image As String) As String
        ' StartISO ends with a message box that blocks its thread, so it runs on its own thread.
        ' CloseMessageBox closes the box and returns its title, and Join then waits for StartISO
        ' to finish.
        Dim Wizard As PellaVik.Mainfrm = ShowDriveStep(Folder)
        Wizard.SF.FileName = Image
        Dim Writer As New Threading.Thread(AddressOf Wizard.StartISO)
        Writer.Start()
        Dim Title As String = CloseMessageBox()
        Writer.Join()
        Wizard.Close()
        Return Title
    End Function

    <Fact>
    Public Sub CreateIsoWritesTheDvdVideoFolder()
        Dim Folder As String = ConvertedFolder()
        Dim Image As String = Path.Combine(WorkFolder, "dvd.iso")
        Assert.Equal("Success", CreateIso(Folder, Image))
        ' isoinfo -l lists each file of the image with the ISO 9660 version suffix ;1, which is
        ' why the test looks for each name followed by ;1.
        Dim Lister As Process = Process.Start(New ProcessStartInfo("isoinfo", "-l -i '" & Image & "'") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim Listing As String = Lister.StandardOutput.ReadToEnd()
        For Each Written As String In Directory.GetFiles(Path.Combine(Folder, "VIDEO_TS"))
            Assert.Contains(Path.GetFileName(Written) & ";1", Listing)
        Next
    End Sub

    <Fact>
    Public Sub CreateIsoWithoutTheDvdVideoFolderFails()
        Dim Image As String = Path.Combine(WorkFolder, "none.iso")
        Assert.Equal("Failed", CreateIso(Path.Combine(WorkFolder, "nothing", "DVD-VIDEO - first"), Image))
        ' A failed run must leave no image file behind.
        Assert.False(File.Exists(Image))
    End Sub

End Class
