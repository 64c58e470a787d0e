Imports System.IO
Imports System.Windows.Forms

''' <summary>
''' Finds a ready removable drive, either by volume label or by the start of its name, and returns
''' the first match or Nothing.
''' </summary>
Class CDrive

    Public Shared Function get_drive_from_volume_label(strVolumeLabel As String) As DriveInfo
        Dim dr As DriveInfo

        For Each dr In System.IO.DriveInfo.GetDrives()
            If dr.IsReady AndAlso dr.DriveType = DriveType.Removable Then
                If IsLike(dr.VolumeLabel, strVolumeLabel) Then
                    Return dr
                End If
            End If
        Next dr

        Return Nothing
    End Function

    Public Shared Function get_drive_from_drive_name(strDriveName As String) As DriveInfo
        Dim dr As DriveInfo

        ' An empty name would match every drive by prefix, so it is rejected.
        If strDriveName.Length < 1 Then Return Nothing

        For Each dr In System.IO.DriveInfo.GetDrives()
            If dr.IsReady AndAlso dr.DriveType = DriveType.Removable Then
                ' Case-insensitive prefix test, so "e" or "E:" matches the root "E:\".
                If dr.Name.StartsWith(strDriveName, StringComparison.OrdinalIgnoreCase) Then
                    Return dr
                End If
            End If
        Next dr

        Return Nothing
    End Function

End Class
