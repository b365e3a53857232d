Imports SeldaRio.BatchXpert.Backup

''' <summary>
''' Holds state shared between wizard pages. BackupProject must be set before the backup pages use
''' it.
''' </summary>
Public Class Globals

    Public Enum EnumRestoreType
        ''' <summary>
        ''' Restores the backups the selected directory
        ''' </summary>
        ''' <remarks></remarks>
        ToDirectory
        ''' <summary>
        ''' Restores the backups to the system
        ''' </summary>
        ''' <remarks></remarks>
        ToMachine
    End Enum

    Public Shared Property BackupProject As ProjectBackupFile
    Public Shared Property RestoreProject As ProjectBackupFile

    ''' <summary>
    ''' Restores go to a directory unless changed.
    ''' </summary>
    Public Shared Property RestoreType As EnumRestoreType = EnumRestoreType.ToDirectory
End Class
