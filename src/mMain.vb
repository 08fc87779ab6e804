''' <summary>
''' Port name and open flag shared with the download form.
''' </summary>
Module mMain
    Public ComPort As String
    Public ComPortOpen As Boolean = False
End Module
