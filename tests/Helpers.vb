<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module Helpers

    ''' <summary>Pumps this thread's messages until pCondition holds; False after pSeconds.</summary>
    Friend Function WaitUntil(ByVal pCondition As Func(Of Boolean), Optional ByVal pSeconds As Integer = 20) As Boolean
        Dim wLimit As Date = Date.Now.AddSeconds(pSeconds)
        Do Until pCondition()
            If Date.Now > wLimit Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Runs an update as dialogUpdate's start hands it on, with an account of the service, and
    ''' returns what WorkComplite reported. pOnStatus sees each status on the work's thread.
    ''' </summary>
    Friend Function RunUpdate(ByVal pModel As String, ByVal pPortName As String, Optional ByVal pOnStatus As Action(Of String) = Nothing,
                              Optional ByVal pUserId As String = "demo", Optional ByVal pPassword As String = "demo123") As Exception
        Dim wUpdate As New UpdateProcess
        With wUpdate
            .SelectMotherboard = pModel
            .SystemId = ""
            .SystemPassword = ""
            .UserId = pUserId
            .UserPassword = pPassword
            .Server = 2
            .PortName = pPortName
        End With
        Dim wDone As New Threading.ManualResetEvent(False)
        Dim wResult As Exception = Nothing
        AddHandler wUpdate.WorkComplite, Sub(ex)
                                             wResult = ex
                                             wDone.Set()
                                         End Sub
        If pOnStatus IsNot Nothing Then AddHandler wUpdate.WorkStatus, Sub(m) pOnStatus(m)
        wUpdate.Start()
        Assert.True(wDone.WaitOne(120000), "the update did not end")
        Assert.False(wUpdate.IsWork)
        Return wResult
    End Function

End Module

''' <summary>
''' The device stand-in on a pseudo-terminal of its own (socat), reporting the motherboard it is
''' given and answering wrongly the frames that pFaults names; Received holds what it logged.
''' </summary>
Friend Class TestDevice
    Implements IDisposable

    Public ReadOnly PortName As String
    Public ReadOnly Received As New List(Of String)
    Private ReadOnly _Socat As Process

    Public Sub New(ByVal pMotherboard As String, Optional ByVal pFaults As String = "")
        Dim wFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        IO.Directory.CreateDirectory(wFolder)
        PortName = IO.Path.Combine(wFolder, "ttyDevice")
        Dim wDevice As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Device.exe")
        Dim wStart As New ProcessStartInfo("socat", String.Format("PTY,link={0},raw,echo=0 ""EXEC:mono {1} {2} {3}""", PortName, wDevice, pMotherboard, pFaults))
        wStart.UseShellExecute = False
        wStart.RedirectStandardError = True
        _Socat = Process.Start(wStart)
        AddHandler _Socat.ErrorDataReceived, Sub(s, e)
                                                 If e.Data IsNot Nothing Then SyncLock Received : Received.Add(e.Data) : End SyncLock
                                             End Sub
        _Socat.BeginErrorReadLine()
        Assert.True(WaitUntil(Function() IO.File.Exists(PortName), 10), "socat made no port")
        Threading.Thread.Sleep(1000)
    End Sub

    ''' <summary>Takes the device away: its port is gone when this returns.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If _Socat.HasExited Then Return
        Process.Start("kill", _Socat.Id.ToString()).WaitForExit()
        _Socat.WaitForExit()
    End Sub

    ''' <summary>How many logged lines start with pStart.</summary>
    Public Function Count(ByVal pStart As String) As Integer
        SyncLock Received
            Return Received.FindAll(Function(l) l.StartsWith(pStart)).Count
        End SyncLock
    End Function

End Class
