' Stand-in for the vendor's web service (see README): a small HTTPS server on 127.0.0.1 that the
' program reaches through http_proxy. Each request opens a tunnel (CONNECT) to the service, and
' TLS runs in it with the certificate given; a request that opens no tunnel gets no answer.
' item=LIMIT answers a listed account with its one-character limit code and any other with a
' refusal; item=DRV and item=DBG answer a listed account with the file of that name for the
' request's motherboard from the data folder.
' Usage: Service.exe port accounts-file data-folder certificate.pfx
' (accounts-file lines: id,password,limit)
Imports System.IO

Module Service

    Sub Main(ByVal args() As String)
        Dim wAccounts As New Dictionary(Of String, String())
        For Each wLine As String In File.ReadAllLines(args(1))
            Dim wFields() As String = wLine.Split(","c)
            If wFields.Length = 3 Then wAccounts(wFields(0)) = wFields
        Next

        Dim wCertificate As New Security.Cryptography.X509Certificates.X509Certificate2(args(3), "")
        Dim wListener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, CInt(args(0)))
        wListener.Start()
        Do
            Using wClient As Net.Sockets.TcpClient = wListener.AcceptTcpClient()
                Dim wStream As Stream = wClient.GetStream()
                Dim wReader As New StreamReader(wStream, Text.Encoding.ASCII)
                If Not wReader.ReadLine().StartsWith("CONNECT ") Then Continue Do
                Do Until wReader.ReadLine() = ""
                Loop
                Dim wTunnel() As Byte = Text.Encoding.ASCII.GetBytes("HTTP/1.1 200 Connection established" & vbCrLf & vbCrLf)
                wStream.Write(wTunnel, 0, wTunnel.Length)
                Dim wSsl As New Net.Security.SslStream(wStream)
                wSsl.AuthenticateAsServer(wCertificate)
                wStream = wSsl
                wReader = New StreamReader(wStream, Text.Encoding.ASCII)
                Dim wTarget As String = wReader.ReadLine().Split(" "c)(1)
                Do Until wReader.ReadLine() = ""
                Loop

                Dim wQuery As New Dictionary(Of String, String)
                For Each wPair As String In wTarget.Substring(wTarget.IndexOf("?") + 1).Split("&"c)
                    Dim wParts() As String = wPair.Split("="c)
                    If wParts.Length = 2 Then wQuery(wParts(0)) = Uri.UnescapeDataString(wParts(1).Replace("+", " "))
                Next

                Dim wStatus As String = "200 OK"
                Dim wBody() As Byte = Text.Encoding.UTF8.GetBytes("Wrong account or password!")
                Dim wAccount() As String = Nothing
                If wAccounts.TryGetValue(Value(wQuery, "id"), wAccount) AndAlso wAccount(1) = Value(wQuery, "pwd") Then
                    Dim wItem As String = Value(wQuery, "item")
                    If wItem = "LIMIT" Then
                        wBody = Text.Encoding.UTF8.GetBytes(wAccount(2))
                    Else
                        Dim wFile As String = Path.Combine(args(2), Value(wQuery, "motherboard"), wItem)
                        If (wItem = "DRV" Or wItem = "DBG") AndAlso File.Exists(wFile) Then
                            wBody = File.ReadAllBytes(wFile)
                        Else
                            wStatus = "404 Not Found"
                            wBody = Text.Encoding.UTF8.GetBytes("No such data.")
                        End If
                    End If
                End If
                Console.WriteLine("{0} -> {1}, {2} bytes", wTarget, wStatus, wBody.Length)

                Dim wHead() As Byte = Text.Encoding.ASCII.GetBytes(String.Format("HTTP/1.1 {0}{1}Content-Length: {2}{1}Connection: close{1}{1}", wStatus, vbCrLf, wBody.Length))
                wStream.Write(wHead, 0, wHead.Length)
                wStream.Write(wBody, 0, wBody.Length)
            End Using
        Loop
    End Sub

    Private Function Value(ByVal pQuery As Dictionary(Of String, String), ByVal pName As String) As String
        Dim wValue As String = ""
        pQuery.TryGetValue(pName, wValue)
        Return If(wValue, "")
    End Function

End Module
