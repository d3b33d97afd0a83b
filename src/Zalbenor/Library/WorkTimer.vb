Namespace Zalbenor.Library
''' <summary>
''' A timer that fires Elapsed once, on a thread-pool thread, after Start. UpdateProcess runs its
''' work in that handler so the work stays off the UI thread.
''' </summary>
Public Class WorkTimer
    Inherits System.Timers.Timer

    Public Sub New()
        MyBase.New(1)
        Me.AutoReset = False
    End Sub

End Class
End Namespace
