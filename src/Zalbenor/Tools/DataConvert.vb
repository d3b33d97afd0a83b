Namespace Zalbenor.Tools
Public Class DataConvert

    ''' <summary>
    ''' The first 16 bytes act as a lookup table and are copied unchanged. Each later 16-byte block
    ''' except the last has bytes 4 to 7 XORed when byte 12 has bit 16 set. The input should be at
    ''' least 16 bytes, in whole 16-byte blocks.
    ''' </summary>
    Public Shared Function Encode(ByVal pDataByte() As Byte) As Byte()
        Dim CodeTable(15) As Byte
        Array.ConstrainedCopy(pDataByte, 0, CodeTable, 0, 16)
        Dim CodeResult As Byte = CheckSum(CodeTable, 0, 15)
        Dim rtnDataByte(pDataByte.Length - 1) As Byte
        Array.ConstrainedCopy(pDataByte, 0, rtnDataByte, 0, 16)
        For nCnt As Integer = 1 To rtnDataByte.Length / 16 - 1
            Dim DataTemp(15) As Byte
            Array.ConstrainedCopy(pDataByte, nCnt * 16, DataTemp, 0, 16)
            If (DataTemp(12) And 16) And (nCnt < (rtnDataByte.Length / 16 - 1)) Then
                ' For example, byte 1 = 0x13 gives 19 mod 16 = 3, so the mask is CodeTable(3) Xor
                ' the table checksum.
                Dim DataResult As Byte = CodeTable(DataTemp(1) Mod 16) Xor CodeResult
                For nCnt2 As Int16 = 4 To 7
                    DataTemp(nCnt2) = DataTemp(nCnt2) Xor DataResult
                Next
            End If
            Array.ConstrainedCopy(DataTemp, 0, rtnDataByte, nCnt * 16, 16)
        Next
        Return rtnDataByte
    End Function
    ''' <summary>
    ''' XORs the bytes from pStartIndex to pLastIndex inclusive. It returns 0 when the range is
    ''' empty.
    ''' </summary>
    Public Shared Function CheckSum(ByVal pByte() As Byte, ByVal pStartIndex As Int64, ByVal pLastIndex As Int64) As Byte
        Dim rtnResult As Byte
        For nCnt As Integer = pStartIndex To pLastIndex
            rtnResult = rtnResult Xor pByte(nCnt)
        Next
        Return rtnResult
    End Function

    Public Shared Function ByteToText(ByVal pBuffer() As Byte, Optional ByVal pDefaultValue As Byte = &HFF) As String
        If pBuffer Is Nothing Then Return Nothing
        If pBuffer.Length < 1 Then Return Nothing
        Dim resultBuffer As New System.Text.StringBuilder
        For n As Integer = 0 To pBuffer.GetUpperBound(0)

            ' Only bytes 1 to 128 become characters, so 0 and 129 to 255, including 0xFF padding,
            ' are dropped.
            Select Case pBuffer(n)
                Case 1 To 128
                    resultBuffer.Append(Chr(pBuffer(n)))
            End Select
        Next

        Return resultBuffer.ToString

    End Function
    ''' <summary>
    ''' Returns pLength bytes all set to pDefaultValue, by default 256 bytes of 0xFF. A length of 0
    ''' yields an empty array.
    ''' </summary>
    Public Shared Function GetBytes(Optional ByVal pLength As Int32 = 256, Optional ByVal pDefaultValue As Byte = &HFF) As Byte()
        Dim rtnBuffer(pLength - 1) As Byte
        For n As Integer = 0 To rtnBuffer.GetUpperBound(0)
            rtnBuffer(n) = pDefaultValue
        Next
        Return rtnBuffer
    End Function
End Class
End Namespace
