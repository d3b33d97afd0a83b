''' <summary>
''' Runs whole updates and single CHx writes against TestDevice, which answers on a pseudo-terminal
''' and logs each frame it gets. Each test checks the result and the exact sequence of logged
''' frames. RunUpdate waits up to two minutes for WorkComplite and returns its exception, which is
''' Nothing on success. Status messages arrive on the work's thread, so the test that collects them
''' uses a concurrent queue. Garble codes given to TestDevice spoil chosen replies, and disposing
''' the device during a run removes its port so that later port access fails.
''' </summary>
Public Class UpdateProcessTests

    <Fact>
    Public Sub UpdateWritesTheDriverAndTheCoordinateDataToTheDevice()
        ' The second account's id and password hold characters that a URL reserves.
        For Each wAccount As String() In {New String() {"demo", "demo123"}, New String() {"a&b", "c+d #e"}}
            ' A fresh device per account means each run's frame log starts empty.
            Dim wDevice As New TestDevice("CHMB01")
            Dim wStatus As New Concurrent.ConcurrentQueue(Of String)
            Using wDevice
                Assert.Null(RunUpdate("920", wDevice.PortName, AddressOf wStatus.Enqueue, wAccount(0), wAccount(1)))
            End Using
            Assert.Contains("座標資料版本 V105", wStatus)
            ' The device first gets the version and motherboard queries. Next come two 41 frames
            ' and two 512-byte 42 pages closed by 43. Last come 44 and then 45 pages of 528 and
            ' 144 bytes closed by 46.
            Assert.Equal(New String() {
                "frame 4A size 0 checksum True", "frame 52 size 0 checksum True",
                "frame 41 size 4 checksum True", "frame 41 size 4 checksum True",
                "frame 42 size 512 checksum True", "frame 42 size 512 checksum True", "frame 43 size 0 checksum True",
                "frame 44 size 4 checksum True",
                "frame 45 size 528 checksum True", "frame 45 size 144 checksum True", "frame 46 size 0 checksum True"}, wDevice.Received)
        Next
    End Sub

    <Fact>
    Public Sub AMotherboardReplyWithABadChecksumIsAskedForAgain()
        ' 52#1 spoils only the first motherboard reply, so the repeated query gets a good reply
        ' and the update succeeds.
        Using wDevice As New TestDevice("CHMB01", "52#1")
            Assert.Null(RunUpdate("505", wDevice.PortName))
        End Using
        ' A reply that never checks ends the update, with no motherboard to download for.
        Using wDevice As New TestDevice("CHMB01", "52#*")
            Assert.Equal("資料下載不完整", RunUpdate("505", wDevice.PortName).Message)
        End Using
    End Sub

    <Fact>
    Public Sub NoDeviceOnThePortGivesCheckDnMode()
        For Each wModel As String In {"920", "900"}
            ' A port that does not exist fails both the 920 and the 900 paths with the same
            ' download-mode message.
            Assert.Equal(Program.Resources.MSG_CheckDnMode, RunUpdate(wModel, "/dev/ttyUSB-none").Message)
        Next
    End Sub

    <Fact>
    Public Sub DataTheServiceDoesNotHaveFailsItsCheckAndNothingIsWritten()
        ' The device reports NODATA as its motherboard, and the service answers 404 for a
        ' motherboard whose files it lacks.
        Dim wDevice As New TestDevice("NODATA")
        Using wDevice
            Assert.Equal("資料下載不完整", RunUpdate("920", wDevice.PortName).Message)
        End Using
        ' Only the 4A and 52 queries reach the device. The failed check ends the update before any
        ' write frame is sent.
        Assert.Equal(2, wDevice.Received.Count)
    End Sub

    <Fact>
    Public Sub AFailedWriteEndsWithTheMessageOfCHx()
        ' The device goes away once the data is checked, before anything is written.
        Using wDevice As New TestDevice("CHMB01")
            ' The handler runs on the work's thread, so the port vanishes right after the version
            ' status, while the work waits.
            Dim wResult As Exception = RunUpdate("920", wDevice.PortName, Sub(m) If m.StartsWith("座標資料版本") Then wDevice.Dispose())
            Assert.Equal("寫入資料大小發生錯誤!", wResult.Message)
        End Using
    End Sub

    <Fact>
    Public Sub GpsIIUpdateSendsTheCoordinateDataThroughTheFlashTool()
        Dim wDevice As New TestDevice("CHMB01")
        Using wDevice
            Assert.Null(RunUpdate("505", wDevice.PortName))
            ' The flash tool's bytes form no frame, so the device logs them as one raw line. This
            ' waits up to five seconds for that line.
            WaitUntil(Function() wDevice.Count("raw") > 0, 5)
        End Using
        ' The test reads back the 505.bin that the update leaves in Documents under the title
        ' folder. The raw log must match its 672 bytes.
        Dim wFile As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), Program.Resources.TXT_Title, "505.bin")
        Dim wSent() As Byte = IO.File.ReadAllBytes(wFile)
        Assert.Equal(672, wSent.Length)
        Assert.Equal(New String() {
            "frame 4A size 0 checksum True", "frame 52 size 0 checksum True",
            String.Format("raw 672 bytes: {0}", BitConverter.ToString(wSent).Replace("-", ""))}, wDevice.Received)
    End Sub

    <Fact>
    Public Sub GpsIIFlashToolFailureEndsWithWriteFail()
        Using wDevice As New TestDevice("CHMB01")
            ' The port is gone once the version status appears, so the flash tool cannot open it,
            ' exits 1, and the update reports MSG_WriteFail.
            Dim wResult As Exception = RunUpdate("550", wDevice.PortName, Sub(m) If m.StartsWith("座標資料版本") Then wDevice.Dispose())
            Assert.Equal(Program.Resources.MSG_WriteFail, wResult.Message)
        End Using
    End Sub

    <Fact>
    Public Sub CH950AndCH900WriteTheirOwnFrames()
        ' The count of 40 sits at byte 3, and the bytes from byte 4 onward vary, so any change to
        ' the held data would show.
        Dim wDbg(671) As Byte
        wDbg(3) = 40
        For I As Integer = 4 To wDbg.Length - 1
            wDbg(I) = CByte(I Mod 251)
        Next
        Dim wDevice As New TestDevice("CHMB01")
        Using wDevice
            Dim wCHx As New CHx
            wCHx.PortName = wDevice.PortName
            wCHx.Dbg = CType(wDbg.Clone(), Byte())
            Assert.Null(wCHx.Write(DataItem.Dbg, "CH950"))
            Assert.Equal(wDbg, wCHx.Dbg)
            ' CH900 turns bytes 9 to 15 of what it sends, not of the data it holds.
            Assert.Null(wCHx.Write(DataItem.Dbg, "CH900"))
            Assert.Equal(wDbg, wCHx.Dbg)
            wCHx.Drv = New Byte(1023) {}
            Assert.Null(wCHx.Write(DataItem.Drv, "CH900"))
        End Using
        ' CH950 sends its 672 bytes as 44, 45 pages of 512 and 160, then 46. CH900 does the same
        ' with 81, 82 and 83. The CH900 driver goes as a count frame and two 512-byte pages.
        Assert.Equal(New String() {
            "frame 44 size 4 checksum True", "frame 45 size 512 checksum True", "frame 45 size 160 checksum True", "frame 46 size 0 checksum True",
            "frame 81 size 4 checksum True", "frame 82 size 512 checksum True", "frame 82 size 160 checksum True", "frame 83 size 0 checksum True",
            "frame900 count checksum True", "frame900 page size 512 checksum True", "frame900 page size 512 checksum True"}, wDevice.Received)
    End Sub

    <Fact>
    Public Sub ARefusedPageFailsTheWriteAndNoMorePagesGo()
        ' Each type's first write has its last page refused, its second write its first page.
        Dim wDevice As New TestDevice("CHMB01", "42#2+42#3+900#2+900#3")
        Using wDevice
            Dim wCHx As New CHx
            wCHx.PortName = wDevice.PortName
            wCHx.Drv = New Byte(1023) {}
            For Each wType As String In {"CH920", "CH920", "CH900", "CH900"}
                Assert.Equal("寫入資料發生錯誤!", wCHx.Write(DataItem.Drv, wType))
            Next
        End Using
        ' No page follows a refused one. The second CH920 write stops after one 42 page, and the
        ' second CH900 write stops after one page.
        Assert.Equal(New String() {
            "frame 41 size 4 checksum True", "frame 41 size 4 checksum True", "frame 42 size 512 checksum True", "frame 42 size 512 checksum True",
            "frame 41 size 4 checksum True", "frame 41 size 4 checksum True", "frame 42 size 512 checksum True",
            "frame900 count checksum True", "frame900 page size 512 checksum True", "frame900 page size 512 checksum True",
            "frame900 count checksum True", "frame900 page size 512 checksum True"}, wDevice.Received)
    End Sub

End Class
