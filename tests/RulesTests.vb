Imports System.Reflection

Public Class RulesTests

    ''' <summary>
    ''' This calls a private instance method on a new UpdateProcess through reflection. GetMethod by
    ''' name alone requires that the method has no overloads.
    ''' </summary>
    Private Shared Function CallPrivate(ByVal pName As String, ByVal ParamArray pArgs() As Object) As Object
        Return GetType(UpdateProcess).GetMethod(pName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(New UpdateProcess, pArgs)
    End Function

    <Fact>
    Public Sub CheckDataAmountTakesWholeDriverBlocksAndCountedRecords()
        ' DRV data is judged by its length here, with all-zero content: 1024 bytes pass and 1000
        ' bytes fail.
        Assert.True(CallPrivate("CheckDataAmount", "DRV", New Byte(1023) {}))
        Assert.False(CallPrivate("CheckDataAmount", "DRV", New Byte(999) {}))
        Dim wDbg(191) As Byte
        ' Byte 3 of DBG data holds a count. With 192 bytes, a count of 10 passes and 11 fails.
        ' Three bytes, too few to reach byte 3, fail.
        wDbg(3) = 10
        Assert.True(CallPrivate("CheckDataAmount", "DBG", wDbg))
        wDbg(3) = 11
        Assert.False(CallPrivate("CheckDataAmount", "DBG", wDbg))
        Assert.False(CallPrivate("CheckDataAmount", "DBG", New Byte(2) {}))
        ' An item other than DRV or DBG fails whatever its length.
        Assert.False(CallPrivate("CheckDataAmount", "XYZ", New Byte(1023) {}))
    End Sub

    <Fact>
    Public Sub GetDbgVersionReadsBytesFourToSeven()
        ' Bytes 4 to 7 (86, 49, 48, 53) read as V105 in ASCII. Data shorter than eight bytes gives
        ' an empty version.
        Assert.Equal("V105", CallPrivate("GetDbgVersion", New Byte() {0, 0, 0, 40, 86, 49, 48, 53, 0}))
        Assert.Equal("", CallPrivate("GetDbgVersion", New Byte() {0, 0, 0, 40, 86}))
    End Sub

    <Fact>
    Public Sub DataConvertChecksumsTextAndEncoding()
        ' CheckSum XORs bytes 1 to 2: 2 Xor 4 = 6. ByteToText keeps 65 to 67 as ABC and drops 0
        ' and 200. It returns Nothing for an empty array.
        Assert.Equal(CByte(6), DataConvert.CheckSum(New Byte() {1, 2, 4, 8}, 1, 2))
        Assert.Equal("ABC", DataConvert.ByteToText(New Byte() {0, 65, 66, 200, 67}))
        Assert.Null(DataConvert.ByteToText(New Byte() {}))

        ' The first record is the code table; records between it and the last whose byte 12 has
        ' the bit &H10 have bytes 4 to 7 turned by the table's entry for their byte 1 and the
        ' table's XOR.
        Dim wData(63) As Byte
        For I As Integer = 0 To 15
            wData(I) = CByte(I + 1)
        Next
        wData(17) = &H23
        wData(28) = &H10
        wData(33) = &H23
        wData(44) = &H6F
        wData(60) = &H10
        Dim wExpected() As Byte = CType(wData.Clone(), Byte())
        ' Record 1 (bytes 16 to 31) has byte 12 set to &H10, so its zero bytes 20 to 23 come out
        ' as 4 Xor 16. The 4 is what the test expects for byte 1's value &H23, and 16 is 1 Xor 2
        ' Xor … Xor 16. Record 2's byte 12 is &H6F, which lacks &H10, and record 3 is the last, so
        ' both stay as they were.
        For I As Integer = 20 To 23
            wExpected(I) = 4 Xor 16
        Next
        Assert.Equal(wExpected, DataConvert.Encode(wData))
    End Sub

    <Fact>
    Public Sub ClientDownloadCollectionTotalsItsDownloads()
        ' TotalPercent is 0 with no downloads and (100 + 50) / 2 = 75 with these two. Meanwhile,
        ' the lengths add up to 1500 and 1250.
        Dim wClients As New ClientDownloadCollection
        Assert.Equal(0, wClients.TotalPercent)
        wClients.Add("DRV", New ClientDownload With {.Percent = 100, .IsDownloaded = True, .DataLength = 1000, .RecivedLength = 1000})
        wClients.Add("DBG", New ClientDownload With {.Percent = 50, .DataLength = 500, .RecivedLength = 250})
        Assert.Equal(75, wClients.TotalPercent)
        Assert.Equal(1500L, wClients.TotalLength)
        Assert.Equal(1250L, wClients.TotalRecivedLength)
        Assert.False(wClients.IsAllDownloaded)
        ' IsAllDownloaded becomes True only once every download is marked.
        CType(wClients("DBG"), ClientDownload).IsDownloaded = True
        Assert.True(wClients.IsAllDownloaded)
    End Sub

End Class
