''' <summary>
''' Tests how Step 3 saves received piles. Each test takes the program through Step 2 with the
''' sample directory, presses Next and waits for Step 3's port to open. It then sends pile
''' transmissions down the port file and answers the save dialog and message boxes in order. Saved
''' files go to a shared temporary folder, which Dispose empties after closing the forms and port.
''' </summary>
Public Class Step3Tests
    Implements IDisposable

    ' Kept between tests: Mono's file dialog hangs when a folder it has shown is deleted.
    Private ReadOnly Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "PDMDownloader.Tests")).FullName

    ' Step 3 as the program reaches it: the directory received, then Next.
    Private Sub ShowStep3(ByVal IncludeDirectory As Boolean)
        ShowStep2()
        Send(Sample("directory.txt"))
        WaitFor(Function() Program.Forms.frmStep2.btnNext.Enabled)
        Program.Forms.frmStep2.btnNext.PerformClick()
        ' The stub port skips whatever the file held when it opened, so a pile sent before this
        ' label appears would never arrive.
        WaitFor(Function() Program.Forms.frmStep3.lblWaiting.Text = PortIsOpen)
        Program.Forms.frmStep3.chkIncludeDirectory.Checked = IncludeDirectory
    End Sub

    <Fact>
    Public Sub SavesEachPileWithTheDirectoryOnTopAndKeepsTheSetting()
        ' Clearing both settings first lets the asserts show that this run stored the checkbox
        ' choice and the folder.
        SaveSetting("PDMDownloader", "Settings", "IncludeDirectory", "False")
        SaveSetting("PDMDownloader", "Settings", "LastFolder", "")
        ShowStep3(True)
        Dim First = Path.Combine(Folder, "first.txt"), Second = Path.Combine(Folder, "second.txt")
        ' Each pile opens one save dialog and then one message box, so Seen grows by two per pile.
        Dim Seen = Answer(First, "OK", Second, "OK")
        Send(Sample("pile.txt"))
        WaitFor(Function() Seen.Count = 2)
        Send(Sample("pile.txt"))
        WaitFor(Function() Seen.Count = 4)

        Assert.Equal("Save PDM file as...", Seen(0))
        Assert.StartsWith("The data has been saved to file " & First & ".", Seen(1))
        Assert.Equal(Sample("directory.txt") & Sample("pile.txt"), File.ReadAllText(First))
        Assert.Equal(File.ReadAllText(First), File.ReadAllText(Second))
        Assert.Equal("True", GetSetting("PDMDownloader", "Settings", "IncludeDirectory"))
        Assert.Equal(Folder, GetSetting("PDMDownloader", "Settings", "LastFolder"))
    End Sub

    <Fact>
    Public Sub SavesACutShortPileWhenTheTimeoutPromptIsAnsweredYes()
        ShowStep3(False)
        Dim Saved = Path.Combine(Folder, "cut.txt")
        ' Cutting before the end tag leaves the form waiting until its timeout prompt appears.
        Dim CutShort = Sample("pile.txt").Substring(0, Sample("pile.txt").IndexOf("-------END"))
        ' The replies are used in order: Yes to the prompt, the file name to the dialog, then OK.
        Dim Seen = Answer("Yes", Saved, "OK")
        Send(CutShort)
        WaitFor(Function() Seen.Count = 3)

        Assert.StartsWith("The end tag was not found but it has been more than 5 seconds since data was received.", Seen(0))
        Assert.Equal(CutShort, File.ReadAllText(Saved))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAll()
        For Each Saved In Directory.GetFiles(Folder)
            File.Delete(Saved)
        Next
    End Sub

End Class
