Imports System.Runtime.InteropServices

Module modRawSerialize

    ''' <summary>
    ''' Copies the unmanaged layout of a structure into a byte array of exactly Marshal.SizeOf
    ''' bytes, through a temporary HGlobal block that is freed before returning.
    ''' </summary>
    Function RawSerialize(ByVal anything As Object) As Byte()
        Dim buffer As IntPtr
        Dim rawDatas As Byte()
        Dim rawSize As Integer = Marshal.SizeOf(anything)

        buffer = Marshal.AllocHGlobal(rawSize)
        ' False, because the freshly allocated block holds no earlier structure that would need
        ' releasing; DestroyStructure releases what StructureToPtr made before the block is freed.
        Marshal.StructureToPtr(anything, buffer, False)
        ReDim rawDatas(rawSize - 1)
        Marshal.Copy(buffer, rawDatas, 0, rawSize)
        Marshal.DestroyStructure(buffer, anything.GetType())
        Marshal.FreeHGlobal(buffer)
        Return rawDatas

    End Function

    Function RawDeserialize(ByVal rawdatas As Byte(), ByVal anytype As Type) As Object
        Dim buffer As IntPtr
        Dim rawSize As Integer = Marshal.SizeOf(anytype)

        ' An array shorter than the structure gives Nothing, and reading always starts at offset
        ' 0, ignoring any bytes past rawSize.
        If rawSize > rawdatas.Length Then Return Nothing

        buffer = Marshal.AllocHGlobal(rawSize)
        Marshal.Copy(rawdatas, 0, buffer, rawSize)
        Dim retObj As Object = Marshal.PtrToStructure(buffer, anytype)
        Marshal.FreeHGlobal(buffer)
        Return retObj

    End Function

End Module
