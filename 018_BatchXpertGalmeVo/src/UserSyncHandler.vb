' Keeps a SQL user table in line with the user and role definitions held as XML files in a project
' folder. UpdateUsers reads the batch module ID from the main project file, loads roles and users
' from the users file, merges each user's role rights, and writes the result to the database in
' one transaction before raising UsersUpdated. StartSync runs one sync and then turns on the
' folder watcher, whose change events rerun the sync under a lock on the watcher; EndSync turns
' the watcher off. Any failure during a sync is logged, and the event is then not raised.
Imports System.IO
Imports System.Data.SqlClient
Imports SeldaRio.BatchXpert.Configuration
Imports SeldaRio.Logging

Public Class UserSyncHandler
    ''' <summary>
    ''' Raised only after a sync has loaded both XML files and committed its database transaction.
    ''' </summary>
    Public Event UsersUpdated As EventHandler
    Private Watcher As FileSystemWatcher
    Private ProjectDir As IO.DirectoryInfo
    Private Log As New Logger("UserSyncHandler")
    Public Sub New(GPProjectPath As IO.DirectoryInfo)
        Me.ProjectDir = GPProjectPath
        Me.Watcher = New FileSystemWatcher(Me.ProjectDir.FullName)
        AddHandler Watcher.Changed, Sub(s As Object, a As FileSystemEventArgs)
                                        Me.Log.Debug("User configuration Changed")
                                        ' Fires for any change to any file in the folder, on a
                                        ' thread-pool thread, so UsersUpdated handlers may run off
                                        ' the UI thread. One sync at a time: a sync that read the
                                        ' files before a later change must not finish after it.
                                        SyncLock Me.Watcher
                                            UpdateUsers()
                                        End SyncLock
                                    End Sub
    End Sub

    Public Sub StartSync()
        ' Loads the current state once before watching, so later syncs are driven only by file
        ' changes.
        Me.UpdateUsers()

        Me.Watcher.EnableRaisingEvents = True
    End Sub

    Public Sub EndSync()
        Me.Watcher.EnableRaisingEvents = False
    End Sub

    ''' <summary>
    ''' Both files are loaded again on every call, so each sync works from a fresh snapshot. Any
    ''' exception from loading, parsing or export ends here, and UsersUpdated is skipped.
    ''' </summary>
    Private Sub UpdateUsers()
        Try
            Dim GPMainXML As New Xml.XmlDocument
            ' With no resolver, loading fetches no external resources such as DTDs or external
            ' entities.
            GPMainXML.XmlResolver = Nothing
            GPMainXML.Load(IO.Path.Combine(Me.ProjectDir.FullName, "GpMainPj.XML"))

            Dim BatchModuleID As Integer = FindBatchModuleID(GPMainXML)

            Dim UserXML As New Xml.XmlDocument
            UserXML.XmlResolver = Nothing
            UserXML.Load(IO.Path.Combine(Me.ProjectDir.FullName, "GpUsers.XML"))

            Dim Roles = LoadRoles(UserXML)
            Dim Users = LoadUsers(UserXML)
            ApplyRolesToUsers(Users, Roles)
            ' A new connection per sync, disposed by Using once the export returns or throws.
            Using SyncConnection As New SqlConnection(GeneralBatchXpertSettings.Instance.BatchConfigConnection)
                ExportUsersToDatabase(Users, BatchModuleID, SyncConnection)
            End Using

            RaiseEvent UsersUpdated(Me, EventArgs.Empty)
        Catch ex As Exception
            Log.Error("Failed to update user configuration: {0}", ex)
        End Try
    End Sub

    Function FindBatchModuleID(GPMainXML As Xml.XmlDocument) As Integer
        ' Takes the first module whose modtype is Batch. If there is none, or it has no id
        ' attribute, the call throws. The id text is converted to Integer on return, so a
        ' non-numeric id also throws.
        Return GPMainXML.SelectSingleNode("/galdatiapj/module[@modtype='Batch']").Attributes("id").Value.ToString
    End Function
    Private Function LoadRoles(UserXML As Xml.XmlDocument) As List(Of GPRole)
        Dim Roles As New List(Of GPRole)

        For Each RoleNode As Xml.XmlNode In UserXML.SelectNodes("/gpusers/role")
            Dim Role As New GPRole
            Roles.Add(Role)

            Role.RoleName = RoleNode.Attributes("name").Value.ToString
            Role.RoleID = CInt(RoleNode.Attributes("id").Value.ToString)
            For Each UserRef As Xml.XmlNode In RoleNode.SelectNodes("userref")
                Role.UserIDs.Add(CInt(UserRef.Attributes("user").Value))
            Next
            For Each RightsRef As Xml.XmlNode In RoleNode.SelectNodes("rights")
                ' Dictionary.Add throws on a duplicate key, so one role listing the same object
                ' twice fails the whole sync.
                Role.Rights.Add(CInt(RightsRef.Attributes("object").Value), CInt(RightsRef.Attributes("flags").Value))
            Next
        Next
        Return Roles
    End Function
    Private Function LoadUsers(UserXML As Xml.XmlDocument) As List(Of GPUser)
        Dim Users As New List(Of GPUser)

        For Each UserNode As Xml.XmlNode In UserXML.SelectNodes("/gpusers/user")
            Dim User As New GPUser
            Users.Add(User)

            User.UserName = UserNode.Attributes("name").Value.ToString
            ' Kept as text and converted to a number wherever it is compared with role or database
            ' IDs.
            User.UserID = UserNode.Attributes("id").Value.ToString
            User.UserPw = UserNode.Attributes("password").Value.ToString
        Next

        Return Users
    End Function
    ''' <summary>
    ''' A user's flags for a module are the bitwise Or over all roles that list the user. For
    ''' example, roles giving module 5 the flags 1 and 4 leave the user with 5 for that module.
    ''' </summary>
    Private Sub ApplyRolesToUsers(users As List(Of GPUser), roles As List(Of GPRole))
        For Each user In users
            For Each role In roles
                If role.UserIDs.Contains(CInt(user.UserID)) Then
                    user.Roles.Add(role)
                    For Each right As KeyValuePair(Of Integer, Integer) In role.Rights
                        If user.Rights.ContainsKey(right.Key) Then
                            user.Rights(right.Key) = user.Rights(right.Key) Or right.Value
                        Else
                            user.Rights.Add(right.Key, right.Value)
                        End If
                    Next
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' All writes share one transaction, so the table changes either completely or not at all. The
    ''' caller must pass an unopened connection, because it is opened here.
    ''' </summary>
    Private Sub ExportUsersToDatabase(users As List(Of GPUser), ModuleID As Integer, server As SqlConnection)
        Log.Debug("Updating Database with New user Configuration")
        server.Open()
        Dim dbtransaction = server.BeginTransaction
        Try
            'Attempt Update on existing user ID or insert
            Dim UpdateCommandString = "UPDATE [dbo].[BC_USERS] Set [USER_NAME] = @USER_NAME,[PASSWORD]=@PASSWORD,[FLAGS]=@FLAGS
                                        where ID=@ID

                                       if @@rowcount = 0
                                       begin
                                                Delete from [dbo].[BC_USERS] where [USER_NAME] = @USER_NAME

                                                INSERT INTO [dbo].[BC_USERS] ([ID], [USER_NAME],[PASSWORD],[FLAGS],[DEFAULT_LANG_ID])
                                                VALUES (@ID,@USER_NAME,@PASSWORD,@FLAGS,null)
                                       end"
            ' Per user, the row with the same ID is updated. If none matches, any row with the
            ' same name is deleted first, so the name's old row does not remain beside a new row
            ' under a different ID.
            For Each gpu In users
                Dim updatecommand As New SqlCommand(UpdateCommandString, server, dbtransaction)
                updatecommand.Parameters.Add("@ID", SqlDbType.Int).Value = gpu.UserID
                updatecommand.Parameters.Add("@USER_NAME", SqlDbType.NVarChar).Value = gpu.UserName
                updatecommand.Parameters.Add("@PASSWORD", SqlDbType.NVarChar).Value = gpu.UserPw
                ' Only the batch module's flags are stored, and a user with no rights for that
                ' module gets 0.
                updatecommand.Parameters.Add("@FLAGS", SqlDbType.Int).Value = If(gpu.Rights.ContainsKey(ModuleID), gpu.Rights(ModuleID), 0)

                updatecommand.ExecuteNonQuery()
            Next

            'Delete users not exsisting anymore
            Dim ExistingUserCommand = New SqlCommand("Select * from [dbo].[BC_USERS]", server, dbtransaction)
            Dim ExistingUserAdapter = New SqlDataAdapter(ExistingUserCommand)
            Dim ExistingUserTable = New DataTable
            ExistingUserAdapter.Fill(ExistingUserTable)

            ' The table is read within the same transaction after the upserts, so only IDs absent
            ' from the XML are deleted here.
            For Each r As DataRow In ExistingUserTable.Rows
                If Not UserExists(CInt(r("ID")), users) Then
                    'Delete User
                    ExistingUserCommand = New SqlCommand("Delete from [dbo].[BC_USERS] where ID = @ID", server, dbtransaction)
                    ExistingUserCommand.Parameters.Add("@ID", SqlDbType.Int).Value = r("ID")
                    ExistingUserCommand.ExecuteNonQuery()
                End If
            Next

            dbtransaction.Commit()

        Catch ex As Exception
            ' The rollback undoes the upserts too, and the rethrow lets UpdateUsers log the
            ' failure and skip the event.
            dbtransaction.Rollback()
            Throw
        End Try

    End Sub
    Private Function UserExists(UserID As Integer, users As List(Of GPUser)) As Boolean
        For Each user In users
            ' The stored text ID is converted to a number, so text such as "007" matches the
            ' database ID 7.
            If CDbl(user.UserID) = UserID Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Rights maps a module ID to that user's combined flag value.
    ''' </summary>
    Private Class GPUser
        Public Property UserName As String
        Public Property UserPw As String
        Public Property Rights As New Dictionary(Of Integer, Integer) 'Module, Rights
        Public Property UserNo As String
        Public Property UserID As String
        Public Property Roles As New List(Of GPRole)

        Public Overrides Function ToString() As String
            Return Me.UserName
        End Function
    End Class
    ''' <summary>
    ''' UserIDs and Rights come straight from the role's userref and rights child nodes.
    ''' </summary>
    Private Class GPRole
        Public Property RoleName As String
        Public Property RoleID As Integer
        Public Property UserIDs As New List(Of Integer)
        Public Property Rights As New Dictionary(Of Integer, Integer)
        Public Overrides Function ToString() As String
            Return Me.RoleName
        End Function
    End Class
End Class
