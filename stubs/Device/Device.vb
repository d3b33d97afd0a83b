' Stand-in for a device in download mode (see README). socat links a pseudo-terminal as the serial
' port and runs this on its other end, on stdin and stdout. It reads the frames that CHx sends and
' answers them as CHx expects; on stderr it logs each frame it got (code, size, whether its
' checksum holds) and, as raw, the bytes that are no frame.
' Usage: Device.exe motherboard-name [faults]
' faults, joined by +, each kind#n or kind#* (kind: a frame code such as 42 or 52, or 900 for
' a CH900 driver page): the n-th frame of that kind, or every one, is answered wrongly. A page is
' refused (05), the motherboard reply has a bad checksum, a CH900 page gets 00 00 00 00 03.
Imports System.Collections.Concurrent

Module Device

    Private _Input As New BlockingCollection(Of Byte)
    Private _Output As IO.Stream = Console.OpenStandardOutput()
    Private _Faults() As String = {}
    Private _Counts As New Dictionary(Of String, Integer)

    Sub Main(ByVal args() As String)
        If args.Length > 1 Then _Faults = args(1).Split("+"c)
        Dim wReader As New Threading.Thread(AddressOf ReadInput)
        wReader.IsBackground = True
        wReader.Start()

        Dim wFirst As Byte
        Do While _Input.TryTake(wFirst, Threading.Timeout.Infinite)
            Dim wFrame As New List(Of Byte) From {wFirst}
            If wFirst = &H2 AndAlso Receive(wFrame, 4) AndAlso Receive(wFrame, wFrame(2) * 256 + wFrame(3) + 1) AndAlso wFrame(wFrame.Count - 1) = &H3 Then
                ' 02, code, two size bytes, checksum, payload, 03: bytes 1 to n-2 XOR to FF.
                Dim wCode As Byte = wFrame(1)
                Dim wGood As Boolean = Xor8(wFrame, 1, wFrame.Count - 2) = &HFF
                Log("frame {0:X2} size {1} checksum {2}", wCode, wFrame.Count - 6, wGood)
                Select Case wCode
                    Case &H4A, &H4C, &H87, &H89 : Send(Frame(wCode, Text.Encoding.ASCII.GetBytes("V1.00")))
                    Case &H52
                        Dim wReply() As Byte = Frame(wCode, Text.Encoding.ASCII.GetBytes(args(0)))
                        If Garbled("52") Then wReply(4) = wReply(4) Xor &H1
                        Send(wReply)
                    Case Else : Send(New Byte() {If(wGood And Not Garbled(wCode.ToString("X2")), CByte(&H6), CByte(&H5))})
                End Select
            ElseIf wFirst = &H3 AndAlso Receive(wFrame, 1) AndAlso wFrame(1) = &H5 AndAlso Receive(wFrame, 3) Then
                ' CH900's driver count: 03 05 0F 04, then the XOR of those four.
                Log("frame900 count checksum {0}", Xor8(wFrame, 0, 3) = wFrame(4))
                Send(New Byte() {&H6})
            ElseIf wFirst = &H3 AndAlso wFrame.Count = 2 AndAlso wFrame(1) = &HFF AndAlso Receive(wFrame, 514) AndAlso wFrame(514) = &H4 Then
                ' CH900's driver page: 03 FF, 512 bytes, 04, then the XOR of all before it.
                Log("frame900 page size 512 checksum {0}", Xor8(wFrame, 0, 514) = wFrame(515))
                Send(If(Garbled("900"), New Byte() {0, 0, 0, 0, &H3}, New Byte() {&H3, &H5, &H1, &H4, &H3}))
            Else
                ' No frame: the bytes that follow without a pause belong with these.
                Do While Receive(wFrame, 1)
                Loop
                Log("raw {0} bytes: {1}", wFrame.Count, BitConverter.ToString(wFrame.ToArray()).Replace("-", ""))
            End If
        Loop
    End Sub

    ''' <summary>Counts a frame of pKind; True when the faults ask for this one to be answered wrongly.</summary>
    Private Function Garbled(ByVal pKind As String) As Boolean
        Dim wCount As Integer = 0
        _Counts.TryGetValue(pKind, wCount)
        _Counts(pKind) = wCount + 1
        Return _Faults.Contains(pKind & "#" & (wCount + 1)) Or _Faults.Contains(pKind & "#*")
    End Function

    Private Sub ReadInput()
        Dim wInput As IO.Stream = Console.OpenStandardInput()
        Dim wBuffer(4095) As Byte
        Dim wCount As Integer = wInput.Read(wBuffer, 0, wBuffer.Length)
        Do While wCount > 0
            For I As Integer = 0 To wCount - 1
                _Input.Add(wBuffer(I))
            Next
            wCount = wInput.Read(wBuffer, 0, wBuffer.Length)
        Loop
        _Input.CompleteAdding()
    End Sub

    ''' <summary>Adds pCount more bytes to pFrame; False when the line falls quiet first.</summary>
    Private Function Receive(ByVal pFrame As List(Of Byte), ByVal pCount As Integer) As Boolean
        Dim wByte As Byte
        For I As Integer = 1 To pCount
            If Not _Input.TryTake(wByte, 300) Then Return False
            pFrame.Add(wByte)
        Next
        Return True
    End Function

    Private Function Xor8(ByVal pBytes As IList(Of Byte), ByVal pFirst As Integer, ByVal pLast As Integer) As Byte
        Dim wResult As Byte = 0
        For I As Integer = pFirst To pLast
            wResult = wResult Xor pBytes(I)
        Next
        Return wResult
    End Function

    Private Function Frame(ByVal pCode As Byte, ByVal pPayload() As Byte) As Byte()
        Dim wFrame As New List(Of Byte) From {&H2, pCode, 0, CByte(pPayload.Length), &HFF}
        wFrame.AddRange(pPayload)
        wFrame.Add(&H3)
        wFrame(4) = Xor8(wFrame, 1, wFrame.Count - 2)
        Return wFrame.ToArray()
    End Function

    Private Sub Send(ByVal pBytes() As Byte)
        _Output.Write(pBytes, 0, pBytes.Length)
        _Output.Flush()
    End Sub

    Private Sub Log(ByVal pFormat As String, ByVal ParamArray pValues() As Object)
        Console.Error.WriteLine(pFormat, pValues)
    End Sub

End Module
