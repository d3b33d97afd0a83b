' Updates a device's driver and coordinate data from a web service and reports progress through
' events. Start kicks off the work timer, whose handler finds the device on PortName, reads its
' motherboard info, downloads each item in turn while a 200 ms timer reports the combined percent,
' and checks each item's size. For the 505, 550 and 600 selections, the coordinate data is saved
' to a hidden folder and sent by an external flashing tool, while a 500 ms timer estimates
' progress. For all other selections, both items go through the CHx object, whose Writing event
' feeds the same progress reporting. The caller sets the selection, credentials and PortName
' before Start; the handler clears IsWork and raises WorkComplite with Nothing on success or with
' the exception.
#Region ".Net Class"
Imports System.IO
Imports System.Net
Imports System.ComponentModel
Imports System.Security.Cryptography
Imports System.ServiceProcess


Imports System.Timers

#End Region

#Region "Application"
Imports Zalbenor.Application.CHPcManager.Zalbenor.Library
Imports Zalbenor.Application.CHPcManager.Zalbenor
#End Region

Public Class UpdateProcess
#Region "Work"


    Private WithEvents _CHx As Zalbenor.Communications.CHx

    Private WithEvents _WorkTimer As WorkTimer
    Private _IsWork As Boolean

    ''' <summary>
    ''' Filled from the device's motherboard info before any download, because GetServer sends it as
    ''' the motherboard parameter.
    ''' </summary>
    Private Motherboard As String
    Private DownloadItem As String
    Private FlashTimer As System.Timers.Timer
    ''' <summary>
    ''' DataTotalSize and DataCurrentIndex exist only for the flash tool's run: FlashTimer advances
    ''' the index, and ReportWriting turns the pair into a percent.
    ''' </summary>
    Private DataTotalSize As Integer
    Private DataCurrentIndex As Integer
    Private Crash As Boolean
    Private _MotherboardInfo As Zalbenor.DeviveInformation.MotherboardInfo

    Public SelectMotherboard As String
    Public SelectArea As String

    Public SystemId As String
    Public SystemPassword As String
    Public UserId As String
    Public UserPassword As String
    Public Server As Integer
    Public PortName As String

    Public Event SearchPort(ByVal pPortName As String)
    Public Event WorkStatus(ByVal pMessage As String)
    Public Event WorkPercent(ByVal pPercent As Int16)
    Public Event Working()
    Public Event WorkComplite(ByVal ex As Exception)

    Public ReadOnly Property IsWork() As Boolean
        Get
            Return _IsWork
        End Get
    End Property

#End Region

#Region "Download"
    'HTTP Server Host
    Private _Url As String
    Private _Url_Localhost As String = "https://service.example/data/load_file_stream.aspx"
    Private WithEvents _Client As Zalbenor.Client.Download.ClientDownload
    Private WithEvents _Clients As Zalbenor.Client.Download.ClientDownloadCollection
    Private _UrlParamaters As String = "item={0}&id={1}&pwd={2}&sysid={3}&syspwd={4}&motherboard={5}"
    Private WithEvents _DownloadTimer As System.Timers.Timer

    Private Function GetServer(ByVal pItemName As String) As Uri
        ' Only the user id and password go through EscapeDataString; the item, system id, system
        ' password and motherboard are inserted as they are.
        Dim wParamaters As String = String.Format(_UrlParamaters, pItemName, Uri.EscapeDataString(UserId), Uri.EscapeDataString(UserPassword), SystemId, SystemPassword, Motherboard)
        Return New Uri(String.Format("{0}?{1}", _Url_Localhost, wParamaters))
    End Function

    Private Sub _DownloadTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles _DownloadTimer.Elapsed
        RaiseEvent WorkStatus(String.Format("資料下載中 ... {0}%", _Clients.TotalPercent))
        RaiseEvent WorkPercent(_Clients.TotalPercent)
        ' Stopping the timer lets the work go on.
        If _Clients.IsAllDownloaded Then _DownloadTimer.Stop()
    End Sub

    ''' <summary>
    ''' Reads bytes 4 to 7 of the downloaded coordinate data as four characters. A short array ends
    ''' in the Catch, which gives an empty version.
    ''' </summary>
    Private Function GetDbgVersion(ByVal pData() As Byte) As String
        Try
            Dim wVersion As String = ""

            'Fw上的版本
            For I As Integer = 4 To 7
                wVersion = wVersion & Chr(pData(I))
            Next

            Return wVersion
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Function CheckDataAmount(ByVal pItem As String, ByVal pData() As Byte) As Boolean
        Try

            Select Case pItem
                ' Driver data passes only as whole 512-byte blocks: 1536 bytes passes, 1500 fails.
                Case "DRV" : If pData.Length Mod 512 = 0 Then Return True

                Case "DBG"
                    '檢查資料量
                    Dim wAmount As String = ""
                    ' The first four bytes form a big-endian count in hex, e.g. 00 00 00 3E gives
                    ' "0000003E", which is 62.
                    For I As Short = 0 To 3
                        Dim wHex As String = pData(I).ToString("X2")
                        wAmount = wAmount & wHex
                    Next
                    wAmount = Convert.ToInt64(wAmount, 16)

                    ' The count must equal the number of 16-byte records minus two, so a count of
                    ' 62 needs exactly (62 + 2) * 16 = 1024 bytes. An array shorter than four
                    ' bytes ends in the Catch and fails.
                    If Val(wAmount) = (pData.Length / 16) - 2 Then Return True
            End Select

            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region

#Region "Constructor"

    Public Sub New()
        _CHx = New Zalbenor.Communications.CHx
        _WorkTimer = New WorkTimer
        _Clients = New Zalbenor.Client.Download.ClientDownloadCollection
        ' Polls download progress every 200 ms. Stopping it in the Elapsed handler is what ends
        ' the wait loop in _WorkTimer_Elapsed.
        _DownloadTimer = New System.Timers.Timer(200)
        FlashTimer = New System.Timers.Timer(500)
        AddHandler FlashTimer.Elapsed, AddressOf FlashTimer_Elapsed
    End Sub

    ''' <summary>Runs the update once, off the UI thread.</summary>
    Public Sub Start()
        _WorkTimer.Start()
    End Sub

    Private Sub _WorkTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles _WorkTimer.Elapsed
        Try
            _IsWork = True
            RaiseEvent Working()
            Dim wType As String = "CH" & SelectMotherboard
            Dim wIsGPSII As Boolean = (SelectMotherboard = "505" Or SelectMotherboard = "550" Or SelectMotherboard = "600")

            _CHx.PortName = PortName
            ' CH900 is detected with its own call, which gives a Boolean; every other type counts
            ' as found when DeviceDetect gives something.
            If wType = "CH900" Then
                If Not _CHx.DeviceDetect_900(1) Then Throw New Exception(My.Resources.MSG_CheckDnMode)
            Else
                If _CHx.DeviceDetect(1) Is Nothing Then Throw New Exception(My.Resources.MSG_CheckDnMode)
            End If
            RaiseEvent SearchPort(PortName)

            ' The motherboard must be read before downloading, since GetServer sends it with every
            ' request.
            _MotherboardInfo = New Zalbenor.DeviveInformation.MotherboardInfo(_CHx.ReadMotherboardInfo())
            Motherboard = Zalbenor.Tools.DataConvert.ByteToText(_MotherboardInfo.Motherboard)

            _Clients.Clear()
            ' Items download one after another. The loop variable is the DownloadItem field, and
            ' _Client is replaced for each item, so its events always come from the current
            ' download.
            For Each DownloadItem In If(wIsGPSII, New String() {"DBG"}, New String() {"DRV", "DBG"})
                _Client = New Zalbenor.Client.Download.ClientDownload
                _Clients.Add(DownloadItem, _Client)
                _DownloadTimer.Start()
                _Client.DownloadDataAsync(GetServer(DownloadItem))
                ' Blocks this worker thread in 100 ms sleeps until the download timer stops itself
                ' once every client in the collection reports done.
                Do While _DownloadTimer.Enabled
                    System.Threading.Thread.Sleep(100)
                Loop
            Next
            For Each wItem As String In _Clients.Keys
                ' Any item failing its size check aborts the whole update before anything is
                ' written to the device.
                If Not CheckDataAmount(wItem, _Clients(wItem).Data) Then Throw New Exception("資料下載不完整")
            Next

            ' DBG is in both item lists, so this lookup always finds data. The version is read
            ' from the bytes as downloaded, before Encode is applied.
            Dim wDbg() As Byte = _Clients("DBG").Data
            RaiseEvent WorkStatus("座標資料版本 " & GetDbgVersion(wDbg))
            wDbg = Zalbenor.Tools.DataConvert.Encode(wDbg)

            If wIsGPSII Then
                ' Must run first: it rebuilds the folder and creates the empty .bin file that the
                ' FileMode.Open below needs, and because that file is empty, Open overwrites
                ' nothing.
                GPSFlash()
                Dim wFolder As String = FlashFolder
                Dim wFile As String = String.Format("{0}\{1}.bin", wFolder, SelectMotherboard)
                Dim wStream As New FileStream(wFile, FileMode.Open, FileAccess.Write)
                wStream.Write(wDbg, 0, wDbg.Length)
                wStream.Close()

                ' The tool's run in half-second ticks: about 5760 bytes go out in each at 115200 baud.
                DataCurrentIndex = 0
                ' Gives the number of half-second ticks the send should take, e.g. 20000 bytes
                ' gives 20000 \ 5760 + 1 = 4. ReportWriting caps the percent at 100 if the tool
                ' runs longer.
                DataTotalSize = wDbg.Length \ 5760 + 1
                Crash = False
                ' The tool gets the port and the data file as quoted arguments, and the handler
                ' blocks until the tool exits.
                Dim wProcess As Process = Process.Start(String.Format("{0}\{1}", wFolder, "SiRFFlashCL.exe"), String.Format("""{0}"" ""{1}""", PortName, wFile))
                FlashTimer.Start()
                wProcess.WaitForExit()
                FlashTimer.Stop()
                ' A nonzero exit code from the tool is treated as a failed write.
                If wProcess.ExitCode <> 0 Then Crash = True
                If Crash Then Throw New Exception(My.Resources.MSG_WriteFail)
            Else
                _CHx.Drv = _Clients("DRV").Data
                _CHx.Dbg = wDbg
                Dim wMessage As String = _CHx.Write(Zalbenor.Communications.DataItem.Drv, wType)
                ' Write gives Nothing on success, so the coordinate data is written only after the
                ' driver has been written without an error message.
                If wMessage Is Nothing Then wMessage = _CHx.Write(Zalbenor.Communications.DataItem.Dbg, wType)
                If wMessage IsNot Nothing Then Throw New Exception(wMessage)
            End If

            _IsWork = False
            RaiseEvent WorkComplite(Nothing)
        Catch ex As Exception
            ' Any failure, from detection to writing, clears IsWork and passes the exception to
            ' WorkComplite, so listeners learn the outcome from one event.
            _IsWork = False
            RaiseEvent WorkComplite(ex)
        End Try
    End Sub

    ''' <summary>The hidden folder where GPSFlash puts the flash tool and the data it sends.</summary>
    Private ReadOnly Property FlashFolder() As String
        Get
            Return String.Format("{0}\{1}", Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), My.Resources.TXT_Title)
        End Get
    End Property

    Private Sub GPSFlash()
        Dim wStream As FileStream = Nothing
        Dim wStreamWriter As StreamWriter = Nothing
        Try
            Dim wFolder As String = FlashFolder
            Dim wDirInfo As New IO.DirectoryInfo(wFolder)

            ' Deleting the whole folder first means no tool, resource or data file from an earlier
            ' run is left behind.
            If wDirInfo.Exists Then
                wDirInfo.Delete(True)
            End If

            wDirInfo.Create()
            ' Mono keeps what Exists found; Refresh lets the attribute below see the new folder.
            wDirInfo.Refresh()
            wDirInfo.Attributes = IO.FileAttributes.Hidden

            Dim wFileInfo As New IO.FileInfo(String.Format("{0}\{1}.bin", wFolder, SelectMotherboard))
            If wFileInfo.Exists Then
                wFileInfo.Delete()
            End If
            ' Creates an empty data file and closes it right away so it can be marked hidden and
            ' later opened for writing by _WorkTimer_Elapsed.
            wFileInfo.Create().Close()
            wFileInfo.Refresh()
            wFileInfo.Attributes = IO.FileAttributes.Hidden

            ' Writes out the embedded flashing tool and the files it reads, next to the data file
            ' it is given.
            wStream = New FileStream(String.Format("{0}\{1}", wFolder, "SiRFFlashCL.exe"), FileMode.Create, FileAccess.Write)
            wStream.Write(My.Resources.SiRFFlashCL, 0, My.Resources.SiRFFlashCL.Length)
            wStream.Close()

            wStream = New FileStream(String.Format("{0}\{1}", wFolder, "detect.bin"), FileMode.Create, FileAccess.Write)
            wStream.Write(My.Resources.detect, 0, My.Resources.detect.Length)
            wStream.Close()

            wStream = New FileStream(String.Format("{0}\{1}", wFolder, "generic.bin"), FileMode.Create, FileAccess.Write)
            wStream.Write(My.Resources.generic, 0, My.Resources.generic.Length)
            wStream.Close()
            wStream.Dispose()

            wStreamWriter = New StreamWriter(String.Format("{0}\{1}", wFolder, "chiplist.txt"), False, System.Text.Encoding.Default)
            wStreamWriter.Write(My.Resources.chiplist)
            wStreamWriter.Close()
            wStreamWriter.Dispose()
        Catch ex As Exception
            ' Closes whichever writer was open when the failure happened, then rethrows so
            ' _WorkTimer_Elapsed reports the error.
            If wStream IsNot Nothing Then
                wStream.Close()
            End If

            If wStreamWriter IsNot Nothing Then
                wStreamWriter.Close()
            End If
            Throw
        End Try
    End Sub


    Private Sub FlashTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        ReportWriting("DBG", DataCurrentIndex, DataTotalSize)

        DataCurrentIndex += 1
    End Sub
#End Region

#Region "CHx Process"

    Private Sub ReportWriting(ByVal pDataSource As String, ByVal pCurrentSize As Long, ByVal pTotalSize As Long)
        ' Conversion to Integer rounds, e.g. 3 of 8 gives 37.5, which rounds to 38.
        Dim wPercent As Integer = pCurrentSize / pTotalSize * 100
        Dim wWorkString As String = ""

        ' Only DRV and DBG get a label; any other source gives a message with an empty label.
        Select Case UCase(pDataSource)
            Case "DRV" : wWorkString = "驅動更新中 ..."
            Case "DBG" : wWorkString = "座標資料更新中 ..."
        End Select

        If wPercent > 100 Then wPercent = 100

        RaiseEvent WorkStatus(String.Format("{0} {1}%", wWorkString, wPercent))
        RaiseEvent WorkPercent(wPercent)
    End Sub

    Private Sub _CHx_Writing(ByVal pItem As Zalbenor.Communications.DataItem, ByVal pWritedBytes As Long, ByVal pTotalBytes As Long) Handles _CHx.Writing
        ' The enum name, e.g. Drv, becomes DRV through UCase in ReportWriting, which selects the
        ' driver label.
        ReportWriting(pItem.ToString, pWritedBytes, pTotalBytes)
    End Sub


#End Region

#Region "Clients"

    Private Sub _Client_DownloadProgressChanged(ByVal sender As Object, ByVal e As System.Net.DownloadProgressChangedEventArgs) Handles _Client.DownloadProgressChanged
    End Sub

#End Region

End Class
