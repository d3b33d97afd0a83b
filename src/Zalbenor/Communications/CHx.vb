' Drives a serial-connected device with framed byte commands: it probes the device version, reads
' a board information block, and downloads the Drv and Dbg byte blocks. Write is the main path. It
' copies Drv or Dbg and splits it into checksummed page frames, which it keeps in DataArrayList or
' DataArrayList_900. It then sends a count frame, the pages in order, and usually a finish frame,
' and reports through the Writing, Writted and WriteError events. Reply loops read one byte at a
' time until an expected reply or a ReadByte timeout, so the 800 ms ReadTimeout also marks the end
' of most replies. The page lists are shared between builder and sender, so a Write must build
' them before sending.
Imports System.IO.Ports
Imports Zalbenor.Application.CHPcManager.Zalbenor.Tools

Namespace Zalbenor.Communications
''' <summary>
''' Being a SerialPort subclass, its port name and other settings are those of the instance itself,
''' and every method here opens and closes that same port.
''' </summary>
Public Class CHx
    Inherits System.IO.Ports.SerialPort

    ''' <summary>
    ''' Write passes a page index and the page count as pWritedBytes and pTotalBytes, and 100 and
    ''' 100 once all pages are sent.
    ''' </summary>
    Public Delegate Sub WritingEventHandler(ByVal pItem As DataItem, ByVal pWritedBytes As Long, ByVal pTotalBytes As Long)
    Public Delegate Sub WrittedEventHandler(ByVal pItem As DataItem)
    Public Delegate Sub WriteErrorEventHandler(ByVal pItem As DataItem, ByVal e As Exception)

    Public Event Writing As WritingEventHandler
    Public Event Writted As WrittedEventHandler
    Public Event WriteError As WriteErrorEventHandler

    ''' <summary>
    ''' These are the raw blocks Write sends for DataItem.Drv and DataItem.Dbg; if the chosen one is
    ''' not set through Drv or Dbg first, Write throws while building frames.
    ''' </summary>
    Private m_Drv() As Byte
    Private m_Dbg() As Byte

    ''' <summary>
    ''' GetDataArrayList fills DataArrayList and SendWriteDataCommand sends it;
    ''' GetDrvDataArrayList_900 fills DataArrayList_900 and SendWriteDataCommand_900 sends it. Each
    ''' build clears its list first.
    ''' </summary>
    Private DataArrayList As New ArrayList
    Private DataArrayList_900 As New ArrayList

    Property Drv() As Byte()
        Get
            Return Me.m_Drv
        End Get
        Set(ByVal value() As Byte)
            Me.m_Drv = value
        End Set
    End Property

    Property Dbg() As Byte()
        Get
            Return Me.m_Dbg
        End Get
        Set(ByVal value() As Byte)
            Me.m_Dbg = value
        End Set
    End Property

    ''' <summary>
    ''' The reading loops below end on a TimeoutException from ReadByte unless an expected reply
    ''' arrives first, so these 800 ms timeouts bound every exchange.
    ''' </summary>
    Public Sub New()
        Me.Close()
        Me.BaudRate = 115200
        Me.DataBits = 8
        Me.Parity = Parity.None
        Me.StopBits = StopBits.One
        Me.ReadTimeout = 800
        Me.WriteTimeout = 800
    End Sub

    ''' <summary>
    ''' pItem = 1 picks the first query frame and any other value the second. More than 9 reply
    ''' bytes returns the four at indices 5 to 8, so a 12-byte reply gives bytes 5, 6, 7 and 8. A
    ''' reply of 6 to 9 bytes returns four &amp;HFF bytes. Five or fewer bytes, or any non-timeout
    ''' exception, gives Nothing.
    ''' </summary>
    Public Function DeviceDetect(ByVal pItem As Int16) As Byte()
        Dim CMD_GET_VERSION_1() As Byte = {&H2, &H4A, &H0, &H0, &HB5, &H3}
        Dim CMD_GET_VERSION_2() As Byte = {&H2, &H4C, &H0, &H0, &HB3, &H3}
        Dim mQueue As New Queue
        Try
            If Not Me.IsOpen Then Me.Open()
            Me.DiscardOutBuffer()
            mQueue.Clear()
            ' Both frames are 6 bytes, so the first frame's length serves for either.
            Me.Write(IIf(pItem = 1, CMD_GET_VERSION_1, CMD_GET_VERSION_2), 0, CMD_GET_VERSION_1.Length)

            ' Reading starts only after this 1 s pause; from then on, 800 ms without a byte ends
            ' the reply.
            System.Threading.Thread.Sleep(1000)
            ' The loop has no exit of its own; a ReadByte timeout is the normal way out, and the
            ' Catch judges the bytes gathered.
            Do
                mQueue.Enqueue(Me.ReadByte)
            Loop
        Catch ex As TimeoutException
            If mQueue.Count > 5 Then
                If mQueue.Count > 9 Then
                    Dim tmp(mQueue.Count - 1) As Byte
                    Dim tmp2(3) As Byte
                    For intI As Integer = 0 To mQueue.Count - 1
                        tmp(intI) = mQueue.Dequeue
                    Next
                    Array.ConstrainedCopy(tmp, 5, tmp2, 0, tmp2.Length)
                    Return tmp2
                Else
                    Return New Byte() {&HFF, &HFF, &HFF, &HFF}
                End If
            Else
                Return Nothing
            End If
        Catch ex As Exception

        Finally
            Me.Close()
        End Try
    End Function

    ''' <summary>
    ''' This uses the same exchange as DeviceDetect with another pair of frames, but only the reply
    ''' size counts: more than 5 bytes gives True, while fewer or a non-timeout exception gives
    ''' False.
    ''' </summary>
    Public Function DeviceDetect_900(ByVal pItem As Int16) As Boolean
        Dim CMD_GET_VERSION_1() As Byte = {&H2, &H87, &H0, &H0, &H78, &H3}
        Dim CMD_GET_VERSION_2() As Byte = {&H2, &H89, &H0, &H0, &H76, &H3}
        Dim mQueue As New Queue
        Try
            If Not Me.IsOpen Then Me.Open()
            Me.DiscardOutBuffer()
            mQueue.Clear()
            Me.Write(IIf(pItem = 1, CMD_GET_VERSION_1, CMD_GET_VERSION_2), 0, CMD_GET_VERSION_1.Length)

            System.Threading.Thread.Sleep(1000)
            Do
                mQueue.Enqueue(Me.ReadByte)
            Loop
        Catch ex As TimeoutException
            If mQueue.Count > 5 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception

        Finally
            Me.Close()
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' From a reply of n bytes with n &gt; 5 it returns n - 6 bytes taken from index 5, which drops
    ''' the first five bytes and the last one. For example, a 20-byte reply gives bytes 5 to 18.
    ''' Five or fewer bytes give Nothing.
    ''' </summary>
    Public Function ReadMotherboardInfo(Optional ByVal pTimes As Int16 = 5) As Byte()
        Dim mQueue As New Queue
        Dim CMD_GET_INFO() As Byte = {&H2, &H52, &H0, &H0, &HAD, &H3}
        Try
            If Not Me.IsOpen Then Me.Open()
            Me.DiscardOutBuffer()
            mQueue.Clear()
            Me.Write(CMD_GET_INFO, 0, CMD_GET_INFO.Length)

            System.Threading.Thread.Sleep(1000)
            Do
                mQueue.Enqueue(Me.ReadByte)
            Loop
        Catch ex As TimeoutException
            If mQueue.Count > 5 Then
                Dim tmp(mQueue.Count - 6 - 1) As Byte
                Dim tmp2(mQueue.Count - 1) As Byte
                For intI As Integer = 0 To mQueue.Count - 1
                    tmp2(intI) = mQueue.Dequeue
                Next
                Array.ConstrainedCopy(tmp2, 5, tmp, 0, tmp.Length)
                ' A reply is accepted only when CheckSum over it, from index 1, comes to &HFF.
                ' Otherwise it is asked for again, up to pTimes in all.
                If DataConvert.CheckSum(tmp2, 1, tmp2.Length - 2) <> &HFF Then
                    ' Only a failed check retries, and a short reply returns Nothing at once. With
                    ' the default pTimes of 5 the query is sent at most five times. If the last
                    ' try fails too, control leaves the Catch and the method returns Nothing.
                    If pTimes > 1 Then Return ReadMotherboardInfo(pTimes - 1)
                Else
                    Return tmp
                End If
            Else
                Return Nothing
            End If
        Catch ex As Exception

        Finally
            Me.Close()
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds a 10-byte count frame. pTitleCode sits at index 1, &amp;H0 and &amp;H4 at indices 2
    ''' and 3, and pLength as four big-endian bytes at indices 5 to 8. Index 4 gets the checksum
    ''' from index 1.
    ''' </summary>
    Private Function GetCountCommand(ByVal pTitleCode As Byte, ByVal pLength As Integer) As Byte()
        Dim bIniCount() As Byte = {&H2, pTitleCode, &H0, &H4, &HFF, &HFF, &HFF, &HFF, &HFF, &H3}

        Dim strCountData As String = pLength.ToString("X8")
        Dim intChar As Integer = 0
        For intI As Integer = 5 To 8
            ' pLength is written as eight hex digits and each pair is parsed into one byte; for
            ' 1300, "00000514" gives &H00, &H00, &H05, &H14.
            bIniCount(intI) = Byte.Parse(strCountData.Chars(intChar) & strCountData.Chars(intChar + 1), System.Globalization.NumberStyles.AllowHexSpecifier)
            intChar = intChar + 2
        Next

        ' The checksum range covers index 4, so it is computed while that index holds &HFF; every
        ' frame builder here sets that placeholder before calling CheckSum.
        bIniCount(4) = DataConvert.CheckSum(bIniCount, 1, bIniCount.Length - 2)
        Return bIniCount
    End Function

    ''' <summary>
    ''' Builds a 6-byte finish frame with pTitleCode at index 1, zeros at indices 2 and 3, and the
    ''' checksum at index 4.
    ''' </summary>
    Private Function GetFinishCommand(ByVal pTitleCode As Byte) As Byte()
        Dim bFnsCount() As Byte = {&H2, pTitleCode, &H0, &H0, &HFF, &H3}

        bFnsCount(4) = DataConvert.CheckSum(bFnsCount, 1, bFnsCount.Length - 2)
        Return bFnsCount
    End Function

    ''' <summary>
    ''' Each page is framed as &amp;H2, pTitleCode, &amp;H2, pWriteCode, checksum, data, &amp;H3,
    ''' which is pPageSize + 6 bytes. The count rounds up: 1300 bytes at 512 give 2 full pages plus
    ''' one for the remainder of 276. Empty pData gives no frames. A pDataItem other than "DRV" or
    ''' "DBG" leaves out the last page.
    ''' </summary>
    Private Sub GetDataArrayList(ByVal pDataItem As String, ByVal pData() As Byte, ByVal pTitleCode As Byte, ByVal pWriteCode As Byte, ByVal pPageSize As Int16)

        DataArrayList.Clear()
        Dim intDataLength As Integer = pData.Length
        Dim intDataTimes As Integer = intDataLength \ pPageSize + IIf(intDataLength Mod pPageSize > 0, 1, 0)

        For intI As Integer = 0 To intDataTimes - 1
            Dim tmp(5 + pPageSize) As Byte
            tmp(0) = &H2
            tmp(1) = pTitleCode
            tmp(2) = &H2
            tmp(3) = pWriteCode
            tmp(4) = &HFF
            tmp(tmp.Length - 1) = &H3

            If intI < (intDataTimes - 1) Then
                Array.ConstrainedCopy(pData, intI * pPageSize, tmp, 5, pPageSize)
                tmp(4) = DataConvert.CheckSum(tmp, 1, tmp.Length - 2)
                DataArrayList.Add(tmp)
            Else
                Select Case pDataItem
                    Case "DRV"
                        ' The last frame keeps full size and is zero-filled after the remaining
                        ' bytes, so for 1300 bytes the 518-byte frame carries 276 data bytes and
                        ' 236 zeros. With an exact multiple of the page size, a full page is
                        ' copied.
                        Dim intSize As Integer = IIf(intDataLength Mod pPageSize > 0, intDataLength Mod pPageSize, pPageSize)
                        Dim tmp_Drv(5 + pPageSize) As Byte
                        tmp_Drv(0) = &H2
                        tmp_Drv(1) = pTitleCode
                        tmp_Drv(2) = &H2
                        tmp_Drv(3) = pWriteCode
                        tmp_Drv(4) = &HFF
                        tmp_Drv(tmp_Drv.Length - 1) = &H3

                        Array.ConstrainedCopy(pData, intI * pPageSize, tmp_Drv, 5, intSize)
                        tmp_Drv(4) = DataConvert.CheckSum(tmp_Drv, 1, tmp_Drv.Length - 2)
                        DataArrayList.Add(tmp_Drv)
                    Case "DBG"
                        ' The last frame shrinks to the remaining bytes, and their count replaces
                        ' &H2 and pWriteCode at indices 2 and 3. For 276 bytes, "0114" gives &H01
                        ' and &H14, and the frame is 282 bytes.
                        Dim intSize As Integer = IIf(intDataLength Mod pPageSize > 0, intDataLength Mod pPageSize, pPageSize)
                        Dim tmp_Dbg(5 + intSize) As Byte
                        tmp_Dbg(0) = &H2
                        tmp_Dbg(1) = pTitleCode
                        Dim strSize As String = intSize.ToString("X4")
                        Dim intLen As Int16 = 2
                        For intX As Int16 = 0 To strSize.Length - 1 Step 2
                            tmp_Dbg(intLen) = Byte.Parse(strSize.Substring(intX, 2), System.Globalization.NumberStyles.AllowHexSpecifier)
                            intLen += 1
                        Next

                        tmp_Dbg(4) = &HFF
                        tmp_Dbg(tmp_Dbg.Length - 1) = &H3

                        Array.ConstrainedCopy(pData, intI * pPageSize, tmp_Dbg, 5, intSize)
                        tmp_Dbg(4) = DataConvert.CheckSum(tmp_Dbg, 1, tmp_Dbg.Length - 2)
                        DataArrayList.Add(tmp_Dbg)
                End Select
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds the fixed 5-byte count frame for the CH900 Drv path; unlike the &amp;H2 frames, its
    ''' checksum range starts at index 0.
    ''' </summary>
    Private Function GetDrvCommand_900() As Byte()
        Dim bIniCount(4) As Byte
        bIniCount(0) = &H3
        bIniCount(1) = &H5
        bIniCount(2) = &HF
        bIniCount(3) = &H4
        bIniCount(4) = &HFF

        bIniCount(4) = DataConvert.CheckSum(bIniCount, 0, bIniCount.Length - 2)
        Return bIniCount
    End Function

    ''' <summary>
    ''' Pages are framed as &amp;H3, &amp;HFF, 512 data bytes, &amp;H4, checksum, so each frame is
    ''' 516 bytes with the checksum last and counted from index 0. The last page is zero-filled, so
    ''' every frame keeps the same size.
    ''' </summary>
    Private Sub GetDrvDataArrayList_900(ByVal pData() As Byte)
        DataArrayList_900.Clear()
        Dim intDataLength As Integer = pData.Length
        Dim intDataTimes As Integer
        Dim shtPageSize As Int16 = 512

        intDataTimes = intDataLength \ shtPageSize + IIf(intDataLength Mod shtPageSize > 0, 1, 0)

        For intI As Integer = 0 To intDataTimes - 1
            Dim tmp(3 + shtPageSize) As Byte
            tmp(0) = &H3
            tmp(1) = &HFF
            tmp(tmp.Length - 2) = &H4

            If intI < (intDataTimes - 1) Then
                Array.ConstrainedCopy(pData, intI * shtPageSize, tmp, 2, shtPageSize)
                tmp(tmp.Length - 1) = DataConvert.CheckSum(tmp, 0, tmp.Length - 2)
                DataArrayList_900.Add(tmp)
            Else
                Dim intSize As Integer = IIf(intDataLength Mod shtPageSize > 0, intDataLength Mod shtPageSize, shtPageSize)
                Dim tmp_Drv(3 + shtPageSize) As Byte
                tmp_Drv(0) = &H3
                tmp_Drv(1) = &HFF
                tmp_Drv(tmp_Drv.Length - 2) = &H4
                Array.ConstrainedCopy(pData, intI * shtPageSize, tmp_Drv, 2, intSize)
                tmp_Drv(tmp_Drv.Length - 1) = DataConvert.CheckSum(tmp_Drv, 0, tmp_Drv.Length - 2)
                DataArrayList_900.Add(tmp_Drv)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns Nothing when all steps complete and the caught exception's message when one fails,
    ''' after raising Writted or WriteError.
    ''' </summary>
    Public Overloads Function Write(ByVal pItem As DataItem, ByVal pType As String) As String
        Dim tmp() As Byte = Nothing

        Dim CMD_Finish(5) As Byte
        Dim CMD_Count(9) As Byte

        Select Case pItem
            Case DataItem.Drv
                tmp = Me.m_Drv
                Select Case pType
                    Case "CH900"
                        ' The CH900 Drv path sends no finish frame, so none is built here.
                        CMD_Count = GetDrvCommand_900()
                        GetDrvDataArrayList_900(tmp)
                    Case Else
                        CMD_Count = GetCountCommand(&H41, tmp.Length)
                        CMD_Finish = GetFinishCommand(&H43)
                        GetDataArrayList("DRV", tmp, &H42, &H0, 512)
                End Select
            Case DataItem.Dbg
                tmp = Me.m_Dbg
                If pType = "CH920" Or pType = "CH885" Or pType = "CH880" Or pType = "CH900" Then
                    tmp = tmp.Clone()
                    ' Only these four types XOR bytes 9 through 15, seven in all, with &H53.
                    For ix As Int16 = 9 To 15
                        ' The XOR is applied to a copy, so Dbg keeps its bytes for a second Write.
                        ' Dbg must be at least 16 bytes long.
                        tmp(ix) = tmp(ix) Xor &H53
                    Next
                End If
                Select Case pType
                    Case "CH900"
                        CMD_Count = GetCountCommand(&H81, tmp.Length)
                        CMD_Finish = GetFinishCommand(&H83)
                        GetDataArrayList("DBG", tmp, &H82, &H0, 512)
                    Case Else
                        CMD_Count = GetCountCommand(&H44, tmp.Length)
                        CMD_Finish = GetFinishCommand(&H46)
                        ' CH950 uses write code &H0 and 512-byte pages; every other type reaching
                        ' here uses &H10 and 528-byte pages, which gives 534-byte frames.
                        GetDataArrayList("DBG", tmp, &H45, IIf(pType = "CH950", &H0, &H10), IIf(pType = "CH950", 512, 528))
                End Select
            Case Else
                Return False
        End Select

        ' These checks sit outside the Try below, so their exceptions reach the caller without
        ' raising WriteError.
        If tmp Is Nothing Then Throw New Exception("資料下載不完整")
        If tmp.Length < 1 Then Throw New Exception("資料下載不完整")

        Try
            '寫入數據量
            If pType = "CH900" And pItem = DataItem.Drv Then

                ' For the count frame, any reply byte at all counts as success; a 6 s wait
                ' follows, then the 516-byte pages, each of which must be answered with the five
                ' bytes of CMD_Write_900.
                If Not Me.SendCommand_900(CMD_Count) Then Throw New Exception("寫入資料大小發生錯誤!")
                System.Threading.Thread.Sleep(6000)

                '寫入資料
                Dim CMD_Write_900 As Byte() = {&H3, &H5, &H1, &H4, &H3}
                If Not Me.SendWriteDataCommand_900(pItem, 0, CMD_Write_900) Then Throw New Exception("寫入資料發生錯誤!")
                RaiseEvent Writing(pItem, 100, 100) '顯示進度100%
                System.Threading.Thread.Sleep(6000)
            Else
                ' CH885 and CH880 retry the count frame up to five times and stop at the first
                ' accepted reply; the inner Catch turns every failure into the same message.
                If pType = "CH885" Or pType = "CH880" Then
                    Try
                        For i As Integer = 1 To 5
                            If Me.SendCommand(CMD_Count) Then Exit For
                            If i >= 5 Then
                                Throw New Exception("寫入資料大小發生錯誤!")
                            End If
                        Next
                    Catch ex As Exception
                        Throw New Exception("寫入資料大小發生錯誤!")
                    End Try
                    ' For Drv, the count frame goes out a second time, with 3 s pauses before and
                    ' after.
                    If pItem = DataItem.Drv Then
                        System.Threading.Thread.Sleep(3000)
                        Try
                            For i As Integer = 1 To 5
                                If Me.SendCommand(CMD_Count) Then Exit For
                                If i >= 5 Then
                                    Throw New Exception("寫入資料大小發生錯誤!")
                                End If
                            Next
                        Catch ex As Exception
                            Throw New Exception("寫入資料大小發生錯誤!")
                        End Try
                        System.Threading.Thread.Sleep(3000)
                    End If
                Else
                    ' Other types send the count frame once and give up at the first refused or
                    ' timed-out reply.
                    If Not Me.SendCommand(CMD_Count) Then Throw New Exception("寫入資料大小發生錯誤!")

                    '硬片需寫二次數據量
                    If pItem = DataItem.Drv Then
                        System.Threading.Thread.Sleep(3000)

                        If Not Me.SendCommand(CMD_Count) Then Throw New Exception("寫入資料大小發生錯誤!")
                        System.Threading.Thread.Sleep(3000)
                    End If
                End If
                '寫入資料
                If Not Me.SendWriteDataCommand(pItem, 0) Then Throw New Exception("寫入資料發生錯誤!")
                RaiseEvent Writing(pItem, 100, 100) '顯示進度100%

                ' On CH885 and CH880 the finish frame is retried like the count frame. On other
                ' types its result is ignored, and CH950 and CH900 wait 300 ms before reading its
                ' reply.
                If pType = "CH885" Or pType = "CH880" Then
                    Try
                        For i As Integer = 1 To 5
                            If Me.SendCommand(CMD_Finish) Then Exit For
                            If i >= 5 Then
                                Throw New Exception("寫入資料完成發生錯誤!")
                            End If
                        Next
                    Catch ex As Exception
                        Throw New Exception("寫入資料完成發生錯誤!")
                    End Try
                Else
                    Me.SendCommand(CMD_Finish, IIf((pType = "CH950") Or (pType = "CH900"), 300, 0))
                End If
            End If
            ' This is reached only when no step threw; any throw inside the Try lands in the Catch
            ' instead.
            RaiseEvent Writted(pItem)
            Write = Nothing
        Catch ex As Exception
            RaiseEvent WriteError(pItem, ex)
            Write = ex.Message
        End Try
    End Function

    '0:指令TimeOut, 1:指令OK, 5:接收錯誤, 6:傳送成功
    Private Function SendCommand(ByVal pCommand() As Byte, Optional ByVal pThreadTime As Int16 = 0) As Boolean
        ' After the optional pThreadTime wait, each reply byte is dequeued as soon as it arrives,
        ' and the first &H5, &H6 or &H0 gives True while other bytes are skipped. A timeout or any
        ' other exception gives False, and the port is closed either way.
        Dim mQueue As New Queue
        Try
            If Not Me.IsOpen Then Me.Open()
            Me.DiscardOutBuffer()
            mQueue.Clear()
            Me.Write(pCommand, 0, pCommand.Length)
            If pThreadTime > 0 Then System.Threading.Thread.Sleep(pThreadTime)
            Do
                mQueue.Enqueue(Me.ReadByte)
                Select Case mQueue.Dequeue
                    Case &H5, &H6, &H0
                        Return True
                End Select
            Loop
        Catch ex As TimeoutException
            Return False
        Catch ex As Exception
            Return False
        Finally
            Me.Close()
        End Try
    End Function

    '0:指令TimeOut, 1:指令OK, 5:接收錯誤, 6:傳送成功
    Private Function SendWriteDataCommand(ByVal pItem As DataItem, ByVal pIndex As Integer) As Boolean
        ' This lookup sits outside the Try, so an index past the end of DataArrayList throws to
        ' the caller.
        Dim CMD_WRITE() As Byte = DataArrayList(pIndex)
        Try
            Dim mQueue As New Queue
            ' Later pages are written on the port left open by the previous call, because Finally
            ' closes it only after the last page or a failure.
            If pIndex = 0 Then
                Me.Open()
                Me.DiscardOutBuffer()
                mQueue.Clear()
            End If
            Me.Write(CMD_WRITE, 0, CMD_WRITE.Length)
            ' A page is accepted at its first &H6 byte; other bytes are skipped, and a timeout
            ' reaches the Catch and gives False.
            Do
                mQueue.Enqueue(Me.ReadByte)
                Select Case mQueue.Dequeue
                    Case &H6
                        RaiseEvent Writing(pItem, pIndex, DataArrayList.Count)
                        Return True
                End Select
            Loop
        Catch ex As Exception
            Return False
        Finally
            ' Pages go out in order through recursion from Finally, one stack level per page, and
            ' a page's result holds only when every later page succeeds too. The port is opened at
            ' page 0 and closed after the last page or after the first page that fails.
            If pIndex = DataArrayList.Count - 1 Or Not SendWriteDataCommand Then
                Me.Close()
            Else
                ' Writing fires here with the same index as at the acknowledgment, before the next
                ' page is sent.
                RaiseEvent Writing(pItem, pIndex, DataArrayList.Count)
                pIndex += 1
                SendWriteDataCommand = SendWriteDataCommand(pItem, pIndex)
            End If

        End Try
    End Function

    '0:指令TimeOut, 3:指令OK, 5:接收錯誤, 6:傳送成功
    Private Function SendCommand_900(ByVal pCommand() As Byte) As Boolean
        ' Any reply byte before the timeout gives True whatever its value; no byte, or another
        ' exception, gives False.
        Dim mQueue As New Queue
        Try
            If Not Me.IsOpen Then Me.Open()
            Me.DiscardOutBuffer()
            mQueue.Clear()
            Me.Write(pCommand, 0, pCommand.Length)
            Do
                mQueue.Enqueue(Me.ReadByte)
            Loop
        Catch ex As TimeoutException
            If mQueue.Count > 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        Finally
            Me.Close()
        End Try
    End Function

    ''' <summary>
    ''' Reads until exactly five reply bytes have arrived and compares them in order with pResult; a
    ''' mismatch in any byte gives False. Writing is raised after every five-byte reply, matched or
    ''' not. The port opens only at page 0.
    ''' </summary>
    Private Function SendWriteDataCommand_900(ByVal pItem As DataItem, ByVal pIndex As Integer, ByVal pResult() As Byte) As Boolean
        Dim CMD_WRITE() As Byte = DataArrayList_900(pIndex)
        Dim mQueue As New Queue
        Dim Result As Boolean
        Dim ResultCount As Integer
        Try
            If pIndex = 0 Then
                Me.Open()
                Me.DiscardOutBuffer()
                mQueue.Clear()
            End If
            Me.Write(CMD_WRITE, 0, CMD_WRITE.Length)
            Do
                mQueue.Enqueue(Me.ReadByte)
                If mQueue.Count = 5 Then
                    Result = True
                    ' The loop runs over pResult's length, so a pResult longer than five bytes
                    ' empties the queue, Dequeue throws, and the Catch returns False.
                    For ResultCount = 0 To pResult.GetUpperBound(0)
                        If mQueue.Dequeue <> pResult(ResultCount) Then Result = False
                    Next
                    RaiseEvent Writing(pItem, pIndex, DataArrayList_900.Count)

                    Return Result
                End If
            Loop
        Catch ex As Exception
            Return False
        Finally
            ' As in SendWriteDataCommand, a failed page ends the write and fails the pages before.
            If pIndex = DataArrayList_900.Count - 1 Or Not SendWriteDataCommand_900 Then
                Me.Close()
            Else
                pIndex += 1
                SendWriteDataCommand_900 = SendWriteDataCommand_900(pItem, pIndex, pResult)
            End If

        End Try

    End Function

End Class
End Namespace
