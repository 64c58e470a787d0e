Option Explicit On

Imports System.Runtime.InteropServices

''' <summary>
''' Ejects removable media by opening the volume with the Win32 CreateFile call and sending it the
''' storage eject control code through DeviceIoControl. The handle is closed before returning. The
''' result reports only whether the volume could be opened.
''' </summary>
Class CRemovableDrive

    Private Declare Function CreateFile Lib "kernel32" Alias "CreateFileA" _
          (ByVal lpFileName As String, _
           ByVal dwDesiredAccess As Integer, _
           ByVal dwShareMode As Integer, _
           ByVal lpSecurityAttributes As IntPtr, _
           ByVal dwCreationDisposition As Integer, _
           ByVal dwFlagsAndAttributes As Integer, _
           ByVal hTemplateFile As IntPtr) As IntPtr

    Private Declare Function DeviceIoControl Lib "kernel32" _
          (ByVal hDevice As IntPtr, _
           ByVal dwIOControlCode As Integer, _
           ByVal lpInBuffer As IntPtr, _
           ByVal nInBufferSize As Integer, _
           ByVal lpOutBuffer As IntPtr, _
           ByVal nOutBufferSize As Integer, _
           ByRef lpBytesReturned As Integer, _
           ByVal lpOverlapped As IntPtr) As Integer

    Private Declare Function CloseHandle Lib "kernel32" _
          (ByVal hObject As IntPtr) As Integer

    Private Const INVALID_HANDLE_VALUE As Integer = -1
    Private Const OPEN_EXISTING As Integer = 3
    Private Const GENERIC_READ As Integer = &H80000000
    Private Const GENERIC_WRITE As Integer = &H40000000
    Private Const IOCTL_STORAGE_EJECT_MEDIA As Integer = &H2D4808
    Private Const FILE_SHARE_READ As Integer = &H1
    Private Const FILE_SHARE_WRITE As Integer = &H2
    Private Const FILE_ATTRIBUTE_NORMAL As Integer = &H80

    Public Shared Function EjectDrive(ByVal driveletter As String) As Boolean
        ' Only the first character is used, so "E:\" and "E" both become "E"; an empty string
        ' makes Substring throw.
        driveletter = driveletter.Substring(0, 1)


        Dim bytesReturned As Integer
        Dim hVolume As IntPtr

        ' Builds a device path such as "\\.\E:", which opens the volume itself rather than a file
        ' on it.
        Dim strDrive As String = "\\.\" & driveletter

        If Not strDrive.EndsWith(":") Then
            strDrive &= ":"
        End If

        ' Read access with shared read and write lets the open succeed while other programs still
        ' hold the drive.
        hVolume = CreateFile(strDrive, _
                             GENERIC_READ, _
                             FILE_SHARE_READ Or FILE_SHARE_WRITE, _
                             System.IntPtr.Zero, _
                             OPEN_EXISTING, _
                             FILE_ATTRIBUTE_NORMAL, _
                             System.IntPtr.Zero)

        If CInt(hVolume) = INVALID_HANDLE_VALUE Then

            Return False

        End If

        ' The DeviceIoControl result is ignored, so a refused eject still returns True.
        DeviceIoControl(hVolume, _
                        IOCTL_STORAGE_EJECT_MEDIA, _
                        System.IntPtr.Zero, _
                        0, _
                        System.IntPtr.Zero, _
                        0, _
                        bytesReturned, _
                        System.IntPtr.Zero)

        CloseHandle(hVolume)

        Return True

    End Function
End Class
