Public Class Step2Tests
    Implements IDisposable

    ' Step 3's list of the piles in stubs/directory.txt: neither its PILES rows nor its trailer.
    Private Const Piles As String = "A12: P7 (340 blows)" & vbCrLf & "A12: P8 (285 blows)" & vbCrLf & "B3: P1 (120 blows)" & vbCrLf

    <Fact>
    Public Sub ReportsAPortThatCannotBeOpened()
        ComPort = Path.Combine(Path.GetTempPath(), "no-such-port")
        Dim Seen = Answer("OK")
        Program.Forms.frmStep2.Show()
        WaitFor(Function() Seen.Count = 1)
        Assert.StartsWith("The communications port '" & ComPort & "' could not be opened.  Please ensure", Seen(0))
    End Sub

    <Fact>
    Public Sub ReceivesTheDirectoryAndListsItsPilesForStep3()
        ShowStep2()
        ' The end tag arrives split across two reads.
        Dim Directory = Sample("directory.txt")
        Dim Split = Directory.IndexOf("RECORDS") + 3
        Send(Directory.Substring(0, Split))
        WaitFor(Function() Program.Forms.frmStep2.lblWaiting.Text.StartsWith("Receiving Data"))
        Send(Directory.Substring(Split))
        WaitFor(Function() Program.Forms.frmStep2.btnNext.Enabled)
        Assert.Equal("Directory Information Received.", Program.Forms.frmStep2.lblTitle.Text)
        ' The end tag was found, so no timeout prompt may follow.
        Dim Seen = Answer("No")
        Dim Quiet As Date = Now.AddSeconds(11)
        WaitFor(Function() Now > Quiet)
        Assert.Empty(Seen)

        Program.Forms.frmStep2.btnNext.PerformClick()
        WaitFor(Function() Program.Forms.frmStep3.Visible)
        Assert.Equal(Piles, Program.Forms.frmStep3.txtPileList.Text)
    End Sub

    <Fact>
    Public Sub TakesADirectoryWithoutItsTrailerWhenTheTimeoutPromptIsAnsweredYes()
        ShowStep2()
        ' No brings the prompt back; a third prompt, after Yes, must never come.
        Dim Seen = Answer("No", "Yes")
        Send(Sample("directory.txt").Replace("3 RECORDS AVAILABLE" & vbLf, ""))
        WaitFor(Function() Program.Forms.frmStep2.btnNext.Enabled, 60)
        Assert.All(Seen, Sub(Prompt) Assert.StartsWith("The end tag was not found but it has been more than 5 seconds", Prompt))
        Assert.Equal(Piles, Program.Forms.frmStep3.txtPileList.Text)

        Dim Quiet As Date = Now.AddSeconds(11)
        WaitFor(Function() Now > Quiet)
        Assert.Equal(2, Seen.Count)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAll()
    End Sub

End Class
