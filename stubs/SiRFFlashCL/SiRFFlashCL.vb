' Stand-in for the SiRF flash tool (see README) that the program carries as a resource and runs
' for the GPS II models, as: SiRFFlashCL.exe port file
' It opens the port as CHx does, sends the file's bytes and exits 0; it exits 1 when the file is
' missing or empty or the port won't open.
Module SiRFFlashCL

    Function Main(ByVal args() As String) As Integer
        Try
            Dim wData() As Byte = IO.File.ReadAllBytes(args(1))
            If wData.Length = 0 Then Return 1
            Using wPort As New IO.Ports.SerialPort(args(0), 115200, IO.Ports.Parity.None, 8, IO.Ports.StopBits.One)
                wPort.Open()
                wPort.Write(wData, 0, wData.Length)
            End Using
            Return 0
        Catch ex As Exception
            Console.Error.WriteLine(ex.Message)
            Return 1
        End Try
    End Function

End Module
