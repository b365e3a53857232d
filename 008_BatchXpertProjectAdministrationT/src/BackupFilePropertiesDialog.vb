Imports SeldaRio.BatchXpert.Backup

Public Class BackupFilePropertiesDialog

#Region "Declarations"

    Private Property Metadata As ProjectBackupMetadata

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Initialize a new instance of the BackupFilePropertiesDialog
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        Me.New(Nothing)
    End Sub

    ''' <summary>
    ''' Initialize a new instance of the BackupFilePropertiesDialog
    ''' </summary>
    ''' <param name="BackupFile">The backup file to prsesent its metadata.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal BackupFile As ProjectBackupFile)
        Me.New(BackupFile, False)
    End Sub

    ''' <summary>
    ''' Initialize a new instance of the BackupFilePropertiesDialog
    ''' </summary>
    ''' <param name="BackupFile">The backup file to prsesent its metadata.</param>
    ''' <param name="ReadOnly">Whether the comment is editable or not.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal BackupFile As ProjectBackupFile, ByVal [ReadOnly] As Boolean)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If BackupFile Is Nothing OrElse BackupFile.FileVersion.FileVersion <= New Version("1.1.0.0") Then
            _Metadata = Nothing
        Else
            _Metadata = BackupFile.ProjectBackupMetadata
        End If

        ' Load runs after the constructor and sets this to True when there is no metadata.
        Me.TextBoxComment.ReadOnly = [ReadOnly]
        Me.TextBoxUserNAme.ReadOnly = [ReadOnly]

    End Sub

#End Region

#Region "Event Handlers"

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        ' Nothing is saved here; edits remain only in Metadata.
        Me.Close()
    End Sub

    Private Sub BackupFilePropertiesDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Metadata IsNot Nothing Then
            Me.TextBoxApplicationName.DataBindings.Add(New Binding("Text", Metadata, "CreatingApplicationName"))
            Me.TextBoxApplicationVersion.DataBindings.Add(New Binding("Text", Metadata, "CreatingApplicationVersion"))
            ' Comment and User are the only bound boxes not read-only in the designer, so edits
            ' there are written back into Metadata through these default two-way bindings.
            Me.TextBoxComment.DataBindings.Add(New Binding("Text", Metadata, "Comment"))
            Me.TextBoxDate.DataBindings.Add(New Binding("Text", Metadata, "DateCreated"))
            Me.TextBoxMachineName.DataBindings.Add(New Binding("Text", Metadata, "Machine"))
            Me.TextBoxUserNAme.DataBindings.Add(New Binding("Text", Metadata, "User"))
            Me.TextBoxWindowsVersion.DataBindings.Add(New Binding("Text", Metadata, "WindowsVersion"))
        Else
            Me.TextBoxComment.ReadOnly = True
            Me.TextBoxUserNAme.ReadOnly = True
        End If
    End Sub

#End Region

End Class
