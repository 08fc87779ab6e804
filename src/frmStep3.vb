''' <summary>
''' Runs the download screen: it opens the serial port when the form is shown, collects text from
''' the PDM unit into strBuffer, and saves that text through a file dialog. Receiver reads serial
''' chunks on the port's thread and posts them to DataReceived on the UI thread. DataReceived
''' appends each chunk and reports progress until the end-of-drive trailer appears, then calls
''' DoStep3. A five-second timer watches DataReceivedTime and offers to save partial data when the
''' trailer never comes. DoStep3 clears the buffer and restarts the timer so another pile can be
''' downloaded.
''' </summary>
Public Class frmStep3

    ''' <summary>
    ''' When True, chunks still refresh the timestamp and pending flag but are not appended to
    ''' strBuffer.
    ''' </summary>
    Public IgnoreRest As Boolean = False
    Public strBuffer As String = ""
    Public Directory As String = ""
    Private WithEvents tmr As New Timer
    Private DataReceivedTime As Date

    ''' <summary>
    ''' Used as a flag. It is -1 while received data is waiting to be saved and 0 after DoStep3
    ''' resets it.
    ''' </summary>
    Public DataHasBeenReceived As Single = 0


    Public Delegate Sub StringSubPointer(ByVal Buffer As String)

    Private Sub frmStep3_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        tmr.Stop()
        ' Also clears the shared ComPortOpen flag so module state matches the closed port.
        spData.Close()
        ComPortOpen = False
    End Sub

    Private Sub frmStep3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Restores the checkbox value that DoStep3 saves after each successful write.
        chkIncludeDirectory.Checked = CBool(GetSetting("PDMDownloader", "Settings", "IncludeDirectory", CStr(False)))

        ShowLabel()
    End Sub

    Sub ShowLabel()
        lblTitle.Text = _
                "Listed below are the piles that have data on the PDM unit.  Please make note of the Pile Number and enter it into the PDM unit now and initialize the download.  Once the data has been received, you will be prompted for a file name." & vbCrLf & vbCrLf & _
                "You can do this as many times as you like (to download multiple piles)."
        lblWaiting.Text = "Waiting for connection from PDM unit..."
    End Sub

    ''' <summary>
    ''' The Done button ends the whole application at once. It does not close this form alone.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        End
    End Sub

    Public Sub OpenPort()
        Dim exDetails As Exception
        ComPortOpen = False
        strBuffer = ""
        lblWaiting.Text = "Initializing communications port..."
        ' ComPort comes from mMain. The line settings are 9600 baud, 8 data bits, no parity and
        ' one stop bit.
        spData.PortName = ComPort
        spData.BaudRate = 9600
        spData.StopBits = IO.Ports.StopBits.One
        spData.DataBits = 8
        spData.Parity = IO.Ports.Parity.None
        Try
            lblWaiting.Text = "Opening communications port..."
            spData.Open()
            ComPortOpen = True
            lblWaiting.Text = "Waiting for data from PDM unit..."
        Catch exDetails
            MsgBox("The communications port '" & ComPort & "' could not be opened.  Please ensure that the PDM unit is connected and drivers are properly installed if using a USB to Serial converter.")
        End Try
    End Sub

    ' Serial Data Receiver Routine
    Private Sub Receiver(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles spData.DataReceived
        ' A Static local persists across calls. A call that arrives while another is still posting
        ' returns without reading, and its bytes stay in the port buffer.
        Static Busy As Boolean
        If Busy Then Exit Sub
        Busy = True
        Try
            ' ReadExisting runs on the serial thread. BeginInvoke then queues the text to
            ' DataReceived on the UI thread without waiting for it.
            BeginInvoke(New StringSubPointer(AddressOf DataReceived), spData.ReadExisting)
        Catch exErr As Exception
            ' eat it... must have been an error in the serial buffer.
        End Try
        Busy = False
    End Sub

    Private Sub DataReceived(ByVal Buffer As String)
        Dim Length As Integer

        ' Marks data as pending and stamps the time, so tmr_Tick can detect a stalled transfer.
        DataHasBeenReceived = -1
        DataReceivedTime = Now

        If Not IgnoreRest Then
            strBuffer = strBuffer & Buffer

            Length = Len(strBuffer)

            ' Compares real division with integer division to test for an exact multiple of 100. A
            ' length of 3200 is shown and 3250 is not.
            If Length / 100 = Length \ 100 And Length < 10000 Then
                lblWaiting.Text = "Receiving Data... " & Length & " bytes"
            End If

            ' For an exact multiple of 1024 above 10240, the size is shown in kB. A length of
            ' 11264 shows "11 kB".
            If Length / 1024 = Length \ 1024 And Length > 10240 Then
                lblWaiting.Text = "Receiving Data... " & Length / 1024 & " kB"
            End If

            ' Like must match the whole string. The text must end with the END OF DRIVE marker,
            ' then exactly ten characters, then eight dashes.
            If strBuffer Like "*-------END OF DRIVE??????????--------" Then
                lblWaiting.Text = "Receiving Data... " & Length
                lblWaiting.Text = "Download Complete."
                DoStep3()
            End If
        End If
    End Sub

    Sub DoStep3()
        ' Stops the timeout check so its prompt cannot appear while the save dialog is open.
        tmr.Stop()
        Dim SaveFileDialog As New SaveFileDialog
        Dim strFile As System.IO.StreamWriter

        SaveFileDialog.Filter = "Text Files|*.txt|All Files|*.*"
        SaveFileDialog.FilterIndex = 0
        SaveFileDialog.Title = "Save PDM file as..."
        SaveFileDialog.InitialDirectory = GetSetting("PDMDownloader", "Settings", "LastFolder", "")

        If SaveFileDialog.ShowDialog() = DialogResult.OK Then
            Try
                strFile = My.Computer.FileSystem.OpenTextFileWriter(SaveFileDialog.FileName, False)
                Try
                    If chkIncludeDirectory.Checked Then
                        ' The Directory text, when included, is written before the pile data in
                        ' the same file.
                        strFile.Write(Directory)
                    End If
                    strFile.Write(strBuffer)
                Finally
                    strFile.Close()
                End Try
                SaveSetting("PDMDownloader", "Settings", "IncludeDirectory", CStr(chkIncludeDirectory.Checked))
                ' Saving the folder makes the next dialog open in the same place.
                SaveSetting("PDMDownloader", "Settings", "LastFolder", System.IO.Path.GetDirectoryName(SaveFileDialog.FileName))
                MsgBox("The data has been saved to file " & SaveFileDialog.FileName & ".  You can download other files now, or click 'Done' to quit.", , My.Application.Info.Title)
            Catch exDetails As Exception
                MsgBox("The data could not be saved to file " & SaveFileDialog.FileName & ".  " & exDetails.Message, , My.Application.Info.Title)
            End Try
        End If

        ' The buffer is cleared and the flag reset whether the user saved or cancelled, ready for
        ' the next pile.
        strBuffer = ""
        DataHasBeenReceived = 0
        ShowLabel()
        tmr.Start()
    End Sub

    Private Sub tmr_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmr.Tick
        ' Both conditions must hold: more than five whole seconds since the last chunk, and data
        ' still pending. If the user answers No, the flag stays -1 and the prompt repeats on later
        ' ticks.
        If DateDiff(DateInterval.Second, DataReceivedTime, Now) > 5 And DataHasBeenReceived = -1 Then
            tmr.Stop()
            If MsgBox("The end tag was not found but it has been more than 5 seconds since data was received.  This could mean corrupted data.  Do you want to write the data that was received to the file?", MsgBoxStyle.YesNo, My.Application.Info.Title) = vbYes Then
                DoStep3()
            End If
            tmr.Start()
        End If
    End Sub

    Private Sub frmStep3_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        OpenPort()
        ' 5000 ms gives one staleness check every five seconds.
        tmr.Interval = 5000
        tmr.Start()

    End Sub
End Class
