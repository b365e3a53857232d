''' <summary>
''' The IDs of the three rows of the audit settings table (AuditSetting.AuditSettingID).
''' </summary>
Public Class Constants
    Public Const SettingArchivAuditData As Integer = 1
    Public Const SettingDeleteArchivAuditData As Integer = 2
    Public Const SettingDatasourceAuditData As Integer = 3
End Class
