' Finds SQL update packages (*.bxsql files) in a folder tree and returns them sorted. Each
' overload without a path uses the installation's database update path. GetAvailableVersions loads
' every file found. GetLatestAvailableVersion takes the last entry of that sorted list.
' GetAvailableVersionsFrom keeps only updates newer than a given version.
Imports SeldaRio.BatchXpert.Environment
Imports SeldaRio.BatchXpert.Filesystem
Imports System.IO
Public Class SQLUpdateDiscovery
    Public Shared Function GetLatestAvailableVersion() As BxSQLUpdate.SQLUpdateFile
        Return GetLatestAvailableVersion(BxInstallation.GetBatchXpertDataBaseUpdatePath)
    End Function
    Public Shared Function GetLatestAvailableVersion(ByVal SearchPath As String) As BxSQLUpdate.SQLUpdateFile
        Dim List As Generic.List(Of BxSQLUpdate.SQLUpdateFile) = GetAvailableVersions(SearchPath)
        ' The last element after sorting is taken as the latest. With no .bxsql files the index is
        ' -1, and the list access throws ArgumentOutOfRangeException.
        Return List(List.Count - 1)
    End Function

    Public Shared Function GetAvailableVersions() As Generic.List(Of BxSQLUpdate.SQLUpdateFile)
        Return GetAvailableVersions(BxInstallation.GetBatchXpertDataBaseUpdatePath)
    End Function
    Public Shared Function GetAvailableVersions(ByVal SearchPath As String) As Generic.List(Of BxSQLUpdate.SQLUpdateFile)
        Dim Path As String = SearchPath
        Dim List As Generic.List(Of BxSQLUpdate.SQLUpdateFile) = New Generic.List(Of BxSQLUpdate.SQLUpdateFile)
        Dim DirInfo As DirectoryInfo = New DirectoryInfo(Path)
        ' AllDirectories includes subfolders, and each match is loaded fully through LoadNew.
        For Each SQLFile As FileInfo In DirInfo.GetFiles("*.bxsql", SearchOption.AllDirectories)
            List.Add(BxSQLUpdate.SQLUpdateFile.LoadNew(SQLFile.FullName))
        Next
        ' The order comes from SQLUpdateFile's own default comparison.
        List.Sort()
        Return List
    End Function

    Public Shared Function GetAvailableVersionsFrom(ByVal version As Version) As Generic.List(Of BxSQLUpdate.SQLUpdateFile)
        Return GetAvailableVersionsFrom(version, BxInstallation.GetBatchXpertDataBaseUpdatePath)
    End Function
    Public Shared Function GetAvailableVersionsFrom(ByVal version As Version, ByVal SearchPath As String) As Generic.List(Of BxSQLUpdate.SQLUpdateFile)
        Dim Path As String = SearchPath
        Dim List As Generic.List(Of BxSQLUpdate.SQLUpdateFile) = New Generic.List(Of BxSQLUpdate.SQLUpdateFile)
        Dim DirInfo As DirectoryInfo = New DirectoryInfo(Path)
        For Each SQLFile As FileInfo In DirInfo.GetFiles("*.bxsql", SearchOption.AllDirectories)
            Dim Updatefile As BxSQLUpdate.SQLUpdateFile = BxSQLUpdate.SQLUpdateFile.LoadNew(SQLFile.FullName)
            ' The comparison is strictly greater, so an update equal to the given version is
            ' skipped. System.Version treats missing parts as lower, so with version 2.1 an
            ' UpdateVersion of "2.1.0" counts as newer and is kept. A malformed version string
            ' makes the Version constructor throw.
            If New Version(Updatefile.UpdateVersion) > version Then
                List.Add(Updatefile)
            End If
        Next
        List.Sort()
        Return List
    End Function

End Class
