Namespace Zalbenor.Client.Download
''' <summary>
''' One download of a ClientDownloadCollection: a WebClient that keeps its progress and, once
''' done, the bytes it got.
''' </summary>
Public Class ClientDownload
    Inherits System.Net.WebClient

    Public Percent As Integer
    Public IsDownloaded As Boolean
    Public DataLength As Long
    Public RecivedLength As Long
    Public Data() As Byte

    Protected Overrides Sub OnDownloadProgressChanged(ByVal e As System.Net.DownloadProgressChangedEventArgs)
        Me.Percent = e.ProgressPercentage
        Me.DataLength = e.TotalBytesToReceive
        Me.RecivedLength = e.BytesReceived
        MyBase.OnDownloadProgressChanged(e)
    End Sub

    Protected Overrides Sub OnDownloadDataCompleted(ByVal e As System.Net.DownloadDataCompletedEventArgs)
        ' A failed download counts as downloaded with no bytes, so the data check fails it.
        If e.Error Is Nothing And Not e.Cancelled Then
            Me.Data = e.Result
        Else
            Me.Data = New Byte() {}
        End If
        Me.Percent = 100
        Me.IsDownloaded = True
        MyBase.OnDownloadDataCompleted(e)
    End Sub

End Class 'ClientDownload

End Namespace
