Public Class Step2Tests

    <Fact>
    Public Sub ReportsAPortThatCannotBeOpened()
        ComPort = Path.Combine(Path.GetTempPath(), "no-such-port")
        Dim Seen = Answer("OK")
        Program.Forms.frmStep2.Show()
        WaitFor(Function() Seen.Count = 1)
        Program.Forms.frmStep2.Close()
        Assert.StartsWith("The communications port '" & ComPort & "' could not be opened.  Please ensure", Seen(0))
    End Sub

End Class
