' Drives the forms as a user would: pumps their message loop, sends the PDM unit's transmissions
' down the port file and answers the forms' modal boxes.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module Ui

    Public Const PortIsOpen As String = "Waiting for data from PDM unit..."

    ' Answers the modal boxes of the test that runs.
    Private Watch As Timer

    ''' <summary>Pumps the message loop until Condition holds.</summary>
    Public Sub WaitFor(ByVal Condition As Func(Of Boolean), Optional ByVal Seconds As Integer = 30)
        Dim Deadline As Date = Now.AddSeconds(Seconds)
        Do Until Condition()
            If Now > Deadline Then Throw New TimeoutException()
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>Shows Step 2 as the program does, its port a new temporary file.</summary>
    Public Sub ShowStep2()
        ComPort = Path.GetTempFileName()
        Program.Forms.frmStep2.Show()
        WaitFor(Function() Program.Forms.frmStep2.lblWaiting.Text = PortIsOpen)
    End Sub

    ''' <summary>One of the PDM unit's sample transmissions in stubs/.</summary>
    Public Function Sample(ByVal Name As String) As String
        Return File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Name))
    End Function

    ''' <summary>Sends Text from the PDM unit down the port.</summary>
    Public Sub Send(ByVal Text As String)
        File.AppendAllText(ComPort, Text)
    End Sub

    ''' <summary>
    ''' Ends a test: stops answering, closes the forms and the port that closing Step 2 leaves
    ''' open, drops Step 3 even if it was never shown, and deletes the port file.
    ''' </summary>
    Public Sub CloseAll()
        If Watch IsNot Nothing Then Watch.Dispose()
        For Each Open As Form In Application.OpenForms.Cast(Of Form).ToList()
            If TypeOf Open Is frmStep2 Then DirectCast(Open, frmStep2).spData.Close()
            Open.Close()
        Next
        Program.Forms.frmStep3 = Nothing
        File.Delete(ComPort)
    End Sub

    ''' <summary>
    ''' Gives each modal box that opens the next reply, and any after the last the last one: the
    ''' button to press on a message box, the file name to save as in a file dialog. Returns the
    ''' text of each box answered (the message, or the dialog's title).
    ''' </summary>
    Public Function Answer(ByVal ParamArray Replies() As String) As List(Of String)
        Dim Seen As New List(Of String)
        Dim Answered As New List(Of Form)
        Watch = New Timer With {.Interval = 100}
        AddHandler Watch.Tick,
            Sub()
                For Each Box As Form In Application.OpenForms.Cast(Of Form).ToList()
                    If Box.Modal AndAlso Not Answered.Contains(Box) Then
                        Answered.Add(Box)
                        Dim Reply As String = Replies(Math.Min(Seen.Count, Replies.Length - 1))
                        ' Mono's message box keeps its text in this field.
                        Dim Message = Box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                        If Message Is Nothing Then
                            Seen.Add(Box.Text)
                            Find(Of ComboBox)(Box, Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = Reply
                            Reply = "Save"
                        Else
                            Seen.Add(CStr(Message.GetValue(Box)))
                        End If
                        Find(Of Button)(Box, Function(b) b.Text.Replace("&", "") = Reply).PerformClick()
                    End If
                Next
            End Sub
        Watch.Start()
        Return Seen
    End Function

    Private Function Find(Of T As Control)(ByVal Parent As Control, ByVal Match As Func(Of T, Boolean)) As T
        For Each Child As Control In Parent.Controls
            If TypeOf Child Is T AndAlso Match(DirectCast(Child, T)) Then Return DirectCast(Child, T)
            Dim Found As T = Find(Child, Match)
            If Found IsNot Nothing Then Return Found
        Next
        Return Nothing
    End Function

End Module
