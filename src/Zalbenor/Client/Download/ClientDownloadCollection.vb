Namespace Zalbenor.Client.Download
''' <summary>
''' Values are cast to ClientDownload and keys to String while iterating, so a different key or
''' value type makes these properties throw InvalidCastException.
''' </summary>
Public Class ClientDownloadCollection
    Inherits Hashtable
    '-----------------------------------------------------------------
    ' 取得總共下載好了多少分比了
    Public ReadOnly Property TotalPercent As Integer
        Get
            Dim rtnPercent As Integer = 0
            For Each okey As String In Me.Keys
                Dim dl As ClientDownload = Me(okey)
                rtnPercent += dl.Percent
            Next
            ' Uses floating division, and the result is then rounded when assigned to Integer. For
            ' example, 50 and 100 give 150 / 200 * 100 = 75. An empty collection returns 0.
            If Me.Count > 0 Then rtnPercent = rtnPercent / (Me.Count * 100) * 100
            Return rtnPercent
        End Get
    End Property

    Public ReadOnly Property IsAllDownloaded As Boolean
        Get
            For Each okey As String In Me.Keys
                Dim dl As ClientDownload = Me(okey)
                If dl.IsDownloaded = False Then
                    Return False
                End If
            Next
            ' Reached only when no entry is unfinished, so an empty collection counts as fully
            ' downloaded.
            Return True
        End Get
    End Property

    '-----------------------------------------------------------------
    ' 取得總共多大小
    Public ReadOnly Property TotalLength As Long
        Get
            Dim rtnTotalLength As Long = 0
            For Each okey As String In Me.Keys
                Dim dl As ClientDownload = Me(okey)
                ' Sums the DataLength of each entry.
                rtnTotalLength += dl.DataLength
            Next
            Return rtnTotalLength
        End Get
    End Property
    '-----------------------------------------------------------------
    ' 取得這次總共下載多大小
    Public ReadOnly Property TotalRecivedLength As Long
        Get
            Dim rtnTotalLength As Long = 0
            For Each okey As String In Me.Keys
                Dim dl As ClientDownload = Me(okey)
                ' Sums what each entry has received so far.
                rtnTotalLength += dl.RecivedLength
            Next
            Return rtnTotalLength
        End Get
    End Property


End Class 'ClientDownloadCollection

End Namespace
