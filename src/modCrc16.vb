Option Strict On
Option Explicit On
Module modCrc16
    ''' <summary>
    ''' Whatever setCrcLeft writes into byteArray is seen by the caller, because arrays are passed
    ''' as references even ByVal.
    ''' </summary>
    Public Sub setCrc16Left(ByVal byteArray() As Byte)
        Dim crc16Object As New CCrc16

        crc16Object.setCrcLeft(byteArray)

    End Sub
    ''' <summary>
    ''' Returns CCrc16.isCrcRightOk's result unchanged, using a new CCrc16 on each call.
    ''' </summary>
    Public Function isCrc16RightOk(ByVal byteArray() As Byte) As Boolean
        Dim crc16Object As New CCrc16

        ' -- check CRC
        isCrc16RightOk = crc16Object.isCrcRightOk(byteArray)

    End Function

End Module
