' Stand-in for System.IO.Ports.SerialPort and the PDM unit's serial line, built in where Mono's own
' port can't receive (see README). The line is a plain file named by PortName: what is appended to
' it after Open arrives as received data, as the PDM unit's transmissions would.
Namespace Global.System.IO.Ports

    Public Class SerialPort

        Public PortName As String
        Public BaudRate As Integer
        Public StopBits As StopBits
        Public DataBits As Integer
        Public Parity As Parity

        Public Event DataReceived As SerialDataReceivedEventHandler
        Public Event ErrorReceived As SerialErrorReceivedEventHandler

        Private Line As FileStream
        Private Pending As String = ""
        Private IsOpen As Boolean = False

        Public Sub New(ByVal container As Global.System.ComponentModel.IContainer)
        End Sub

        Public Sub Open()
            Line = New FileStream(PortName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite Or FileShare.Delete, 1)
            Line.Seek(0, SeekOrigin.End)
            IsOpen = True
            Dim Reader As New Global.System.Threading.Thread(AddressOf Listen)
            Reader.IsBackground = True
            Reader.Start()
        End Sub

        ' Runs on its own thread and raises the events from it, as the real port does.
        Private Sub Listen()
            Dim Bytes(4095) As Byte
            Dim Count As Integer
            Dim Lost As Boolean
            Do
                SyncLock Me
                    If Not IsOpen Then Return
                    Count = Line.Read(Bytes, 0, Bytes.Length)
                    Pending &= Global.System.Text.Encoding.ASCII.GetString(Bytes, 0, Count)
                    ' The file removed while the port is open stands for a pulled cable.
                    Lost = Count = 0 AndAlso Not File.Exists(PortName)
                End SyncLock
                If Lost Then
                    RaiseEvent ErrorReceived(Me, Nothing)
                    Return
                ElseIf Count > 0 Then
                    RaiseEvent DataReceived(Me, Nothing)
                Else
                    Global.System.Threading.Thread.Sleep(50)
                End If
            Loop
        End Sub

        Public Function ReadExisting() As String
            SyncLock Me
                ReadExisting = Pending
                Pending = ""
            End SyncLock
        End Function

        Public Sub DiscardInBuffer()
            SyncLock Me
                Pending = ""
            End SyncLock
        End Sub

        Public Sub Close()
            SyncLock Me
                IsOpen = False
                Pending = ""
                If Line IsNot Nothing Then Line.Close()
            End SyncLock
        End Sub

    End Class

End Namespace
