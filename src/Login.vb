''' <summary>
''' Checks a user id and password against a remote page and reports progress, success and failure
''' only through events, so Run never throws to its caller. Run POSTs an empty body with the
''' credentials carried in the query string, and it blocks the calling thread. Set UserId and
''' UserPassword before calling Run. Read Limit once CheckComplite fires. On any failure WorkError
''' fires and Limit stays empty.
''' </summary>
Public Class Login
    '------------------------------------------------------------------------------------------------
    ' 登入的帳密
    Public UserId As String
    Public UserPassword As String
    '------------------------------------------------------------------------------------------------
    ' 檢複後的結果 為1代表是美國 else 為其他
    Private pLimit As String
    '------------------------------------------------------------------------------------------------
    ' 測試區:
    Private pUrl As String = "https://service.example/data/load_file_stream.aspx"

    '------------------------------------------------------------------------------------------------
    Public Event WorkStatus(ByVal pMessage As String)
    Public Event Working()
    Public Event WorkError(ByVal ex As Exception)
    '檢測後的事件
    Public Event CheckComplite()

    Public ReadOnly Property Limit
        Get
            Return Me.pLimit
        End Get
    End Property
    '---------------------------------------------------------------------
    Public Sub Run()
        Dim downloadWebClient As New System.Net.WebClient
        Try
            RaiseEvent WorkStatus("系統正比對帳號及密碼 ...")
            RaiseEvent Working()
            '-----------------------------------------------------------------------
            ' 初始值
            Me.pLimit = ""
            Dim pResult As String = ""
            ' Every call waits one second on the calling thread before contacting the page.
            System.Threading.Thread.Sleep(1000)

            With downloadWebClient
                .QueryString.Add("item", "LIMIT")
                ' A Nothing UserId or UserPassword makes EscapeDataString throw
                ' ArgumentNullException, which ends up in the Catch and fires WorkError.
                .QueryString.Add("id", Uri.EscapeDataString(Me.UserId))
                .QueryString.Add("pwd", Uri.EscapeDataString(Me.UserPassword))

                ' The page is asked at most twice. A rejected first reply is simply requested
                ' again, and a rejected second reply becomes the message of the thrown exception.
                For nCnt As Int16 = 1 To 2
                    '------------------------------------------------------------
                    ' 開始傳送資料到網頁上
                    pResult = .UploadString(New Uri(Me.pUrl), "POST", "")
                    ' A reply is accepted if it is one character long or contains a pipe, for
                    ' example "1" or "0|x". Any other reply, such as an error page, counts as a
                    ' failure.
                    If pResult.Length = 1 Or pResult.IndexOf("|") > -1 Then
                        Me.pLimit = pResult
                        ' pLimit is stored before this event so that handlers can already read
                        ' Limit.
                        RaiseEvent CheckComplite()
                        RaiseEvent WorkStatus("帳號檢驗成功!")
                        Exit Sub
                    Else
                        If nCnt = 2 Then Throw New Exception(pResult)
                    End If
                Next

            End With
            '-----------------------------------------------------------------------
        Catch ex As Exception
            ' Network errors, bad replies and null credentials all end here and are reported only
            ' through WorkError.
            ExceptionProcess(ex)
        Finally
            downloadWebClient = Nothing
        End Try
    End Sub
    '---------------------------------------------------------------------
    Private Sub ExceptionProcess(ByVal ex As Exception)
        RaiseEvent WorkError(ex)
    End Sub
End Class
