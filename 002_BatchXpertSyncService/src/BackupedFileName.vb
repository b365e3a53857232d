' Describes a database backup file for transfer between sync nodes: its name (a bare file name, or
' a path relative to a base directory), the original name, the base directory and the last write
' time in UTC.
Imports System.ComponentModel

<Serializable()> _
<TypeConverter(GetType(ExpandableObjectConverter))> _
Public Class BackupedFileName

    Public Property BackupName As String
    Public Property OriginalName As String
    Public Property BaseDirectory As String
    Public Property LastWriteDateUTC As Date

    Public Shared Function FromFileInfo(fileinfo As IO.FileInfo) As BackupedFileName
        Return New BackupedFileName With {.BackupName = fileinfo.Name, .LastWriteDateUTC = fileinfo.LastWriteTimeUtc}
    End Function

    Public Shared Function FromFileInfoRelativeTo(fileinfo As IO.FileInfo, relativeBasePath As IO.DirectoryInfo) As BackupedFileName
        Dim f As New BackupedFileName
        ' Strips the base directory prefix and then any leading backslash, so a file at
        ' C:\Sync\db\a.bak relative to C:\Sync becomes db\a.bak.
        f.BackupName = fileinfo.FullName.Replace(relativeBasePath.FullName, "")
        If f.BackupName.StartsWith("\") Then
            f.BackupName = f.BackupName.Remove(0, 1)
        End If
        f.LastWriteDateUTC = fileinfo.LastWriteTimeUtc
        Return f
    End Function
End Class
