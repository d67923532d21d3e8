' Reads a card through the library: Example PORT, with the card reader on that port.
Module Program
    Function Main(ByVal args() As String) As Integer
        Dim lsh As String = ""
        VELTAVEX.CLASS1.InitComm(CInt(args(0)))
        If Not VELTAVEX.CLASS1.Card_Read(lsh) Then
            Return 1
        End If
        Console.WriteLine("Serial number: " & lsh)
        Console.WriteLine("icDev_ChgPwd: " & VELTAVEX.CLASS1.icDev_ChgPwd)
        Return 0
    End Function
End Module
