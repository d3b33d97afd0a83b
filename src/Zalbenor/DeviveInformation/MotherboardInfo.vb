Namespace Zalbenor.DeviveInformation
Class MotherboardInfo
    ''' <summary>
    ''' A Nothing buffer leaves this one-element zero array in place.
    ''' </summary>
    Private m_Motherboard(0) As Byte

    Public Sub New(ByVal pBuffer() As Byte)
        If pBuffer Is Nothing Then Return
        ReDim Me.m_Motherboard(pBuffer.Length - 1)
        ' Copies the input, so later changes to the caller's array do not reach this object.
        Array.ConstrainedCopy(pBuffer, 0, Me.m_Motherboard, 0, pBuffer.Length)
    End Sub

    Public ReadOnly Property Motherboard() As Byte()
        Get
            ' Returns the internal array itself, not a copy.
            Return Me.m_Motherboard
        End Get
    End Property

End Class
End Namespace
