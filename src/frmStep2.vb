''' <summary>
''' Collects a directory listing sent over a serial port by a PDM unit and turns it into a pile list
''' for frmStep3. When the form is shown it opens the port and starts a five-second timer. Each
''' serial event reads the waiting text and marshals it to the UI thread, where it is appended to
''' strBuffer. DoStep2 runs once the buffer holds RECORDS AVAILABLE, or when the user accepts a
''' partial buffer after a silence; it hands the text to frmStep3, parses it and enables Next.
''' IgnoreRest and GotDirectory then record that the directory is in, so later text is dropped and
''' the timer stays off.
''' </summary>
Public Class frmStep2

    Delegate Sub StringSubPointer(ByVal Buffer As String)

    Dim strBuffer As String = ""
    Public IgnoreRest As Boolean = False
    Public GotDirectory As Boolean = False

    Private WithEvents tmr As New System.Windows.Forms.Timer

    Private DataReceivedTime As Date
    Public DataHasBeenReceived As Single = 0

    Private Sub Receiver(ByVal sender As System.Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) _
        Handles spData.DataReceived

        ' Static keeps the flag across calls, so an event arriving while another is still reading
        ' returns at once.
        Static RunningAlready As Boolean = False
        If RunningAlready = True Then Return
        RunningAlready = True

        Try
            ' This event runs off the UI thread, so the text is read here and passed to
            ' DataReceived through BeginInvoke, which queues it on the form's thread without
            ' waiting.
            Me.BeginInvoke(New StringSubPointer(AddressOf DataReceived), spData.ReadExisting)
        Catch ex As Exception

        End Try

        RunningAlready = False


    End Sub

    Private Sub DataReceived(ByVal Buffer As String)

        DataHasBeenReceived = True
        DataReceivedTime = Now()

        ' After DoStep2, further text still refreshes the silence timestamp but is no longer added
        ' to the buffer.
        If IgnoreRest = True Then Return

        lblWaiting.Text = "Receiving Data... " & Len(strBuffer)

        strBuffer &= Buffer

        ' The leading and trailing asterisks let the end tag match anywhere in the accumulated
        ' text, even when it arrived split across several reads.
        If strBuffer Like "*RECORDS AVAILABLE*" Then

            Call DoStep2()

        End If


    End Sub

    Sub DoStep2()

        ' Stopped for good: once the directory is in, no timeout prompt may follow.
        tmr.Stop()

        IgnoreRest = True

        TextBox1.Text = strBuffer

        lblWaiting.Text = "Directory Received.  Parsing..."

        frmStep3.Directory = strBuffer

        ' ParseDirectory reads strBuffer, so it must run before the buffer is cleared below.
        Call ParseDirectory()

        lblTitle.Text = "Directory Information Received."
        lblWaiting.Text = "Ready.  Press the 'Next' button to see results..."

        ' Drops any bytes still waiting in the port.
        spData.DiscardInBuffer()

        strBuffer = ""

        btnNext.Enabled = True

        GotDirectory = True

    End Sub

    Sub ParseDirectory()

        Dim strList() As String
        Dim strData() As String
        Dim i As Integer, j As Integer
        Dim strJob As String
        Dim strPile As String
        Dim bgPile As Boolean = False
        Dim strBlows As String

        ' Lines are split on line feeds only.
        strList = Split(strBuffer, vbLf)

        strJob = ""
        strPile = ""
        bgPile = False

        For i = 0 To UBound(strList)

            If Microsoft.VisualBasic.Strings.Left(strList(i).ToUpper, 4) = "JOB:" Then

                ' Keeps everything after the first five characters, upper-cased and trimmed; for
                ' example 'Job: ab12' gives 'AB12'.
                strJob = Trim(Microsoft.VisualBasic.Strings.Right(strList(i).ToUpper, Len(strList(i)) - 5))

                bgPile = False

            End If

            If Microsoft.VisualBasic.Strings.Left(Trim(strList(i).ToUpper), 5) = "PILE:" Then

                bgPile = True
                ' Skips the PILE: header itself, and bgPile stays set for every following line
                ' until the next JOB: line.
                i += 1  'if we have a pile entry the _next_ line must contain the data

            End If

            If bgPile Then

                'Remove leading and trailing spaces
                strData = Split(Trim(strList(i)), " ")

                'There should now be at least three portions to this string.
                If UBound(strData) > 0 Then

                    strPile = strData(0)

                    j = 1
                    Dim k As Integer = 0

                    ' Runs of spaces give empty tokens, so this finds the second non-empty token
                    ' after the pile name. For '12  A  30' the tokens are '12','','A','','30', so
                    ' j stops at 4 and blows is '30'.
                    For j = 1 To UBound(strData)

                        If strData(j) <> "" Then

                            k += 1

                            If k = 2 Then Exit For

                        End If
                    Next

                    ' If fewer than two tokens follow the name, the loop ends with j one past
                    ' UBound, so N/A is used.
                    strBlows = "" : If j <= UBound(strData) Then strBlows = strData(j) Else strBlows = "N/A"

                    ' Lines whose chosen token is 'piles' or 'available' are not listed.
                    If strBlows.ToLower <> "piles" And strBlows.ToLower <> "available" And strPile <> "" Then

                        frmStep3.txtPileList.Text = frmStep3.txtPileList.Text & strJob & _
                            ": " & strPile & " (" & strBlows & " blows)" & vbCrLf

                    End If

                End If
            End If
        Next


    End Sub

    Private Sub frmStep2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        lblTitle.Text = "Please press the 'DUMP DIR' button on the PDM unit now..."

    End Sub

    Private Sub frmStep2_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        ' ComPortOpen becomes True only once Open succeeds.
        ComPortOpen = False

        strBuffer = ""

        lblWaiting.Text = "Initializing communications port..."

        spData.PortName = ComPort
        ' The port runs at 9600 baud, 8 data bits, no parity, one stop bit.
        spData.BaudRate = 9600
        spData.StopBits = System.IO.Ports.StopBits.One
        spData.DataBits = 8
        spData.Parity = IO.Ports.Parity.None

        Try

            lblWaiting.Text = "Opening communications port..."
            spData.Open()
            ComPortOpen = True
            lblWaiting.Text = "Waiting for data from PDM unit..."

        Catch ex As Exception

            MsgBox("The communications port '" & ComPort & "' could not be opened.  " & _
                "Please ensure that the PDM unit is connected and drivers are properly installed if using a USB to Serial converter.")

        End Try

        ' The timer starts even if opening failed; its tick does nothing until some data has
        ' arrived.
        tmr.Interval = 5000
        tmr.Start()


    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        End

    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click

        If GotDirectory = True Then

            Try
                ' Any error while closing is ignored, so the user can still move on.
                spData.Close()
                ComPortOpen = False
            Catch ex As Exception

            End Try

            IgnoreRest = False

            frmStep3.Show()

            strBuffer = ""

            Me.Close()

        Else

            MsgBox("The directory has not been downloaded from the PDM unit.  You cannot proceed until it has.")

        End If


    End Sub

    Private Sub tmr_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmr.Tick

        'More than 5 seconds have elapsed since data was received and we still haven't received
        '*RECORDS AVAILABLE*

        If DateDiff(DateInterval.Second, DataReceivedTime, Now) > 5 And DataHasBeenReceived = True Then

            Dim lCheck As Long
            ' Stopped while the prompt is open so further ticks do not stack more prompts; it is
            ' restarted below unless the directory was accepted.
            tmr.Stop()
            lCheck = MsgBox("The end tag was not found but it has been more than 5 seconds since data was received." & _
                   "  This could mean corrupted data.  Do you want to write the data that was received to the file?", vbYesNo, My.Application.Info.Title)

            If lCheck = vbYes Then

                DoStep2()

            End If

            If Not GotDirectory Then tmr.Start()

        End If

    End Sub

    Private Sub spData_ErrorReceived(ByVal sender As Object, _
        ByVal e As System.IO.Ports.SerialErrorReceivedEventArgs) _
        Handles spData.ErrorReceived

        ' After the message, End stops the whole application rather than just this form.
        MsgBox("A communications error occurred.  Please try again.")

        End

    End Sub


End Class
