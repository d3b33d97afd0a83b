' Declares an enumeration with two members, numbered 0 and 1.
Namespace Zalbenor.Communications

#Region "Movable Value"

    Public Enum DataItem
        Drv = 0
        ''' <summary>
        ''' Implicitly 1, one past the preceding member.
        ''' </summary>
        Dbg
    End Enum

#End Region

End Namespace
