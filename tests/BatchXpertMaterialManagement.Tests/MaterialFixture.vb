Imports System.Data
Imports System.Text.RegularExpressions
Imports SeldaRio.BatchXpert.User.Administration

''' <summary>
''' A Material database in the SQL Server stand-in, made with the shipped script (user tables included) and filled
''' with fixed numbers: base materials Malt (type Pale malt, material 100) and Hops (type Bittering hops, material
''' 101), suppliers, states; user "editor" (role with the MAT.* rights used here) and "viewer" (no rights). A temporary installation folder's BatchXpert.config points the program at it.
''' </summary>
Public NotInheritable Class MaterialFixture
    Implements IDisposable

    ''' <summary>
    ''' Public so tests can change rows directly; this fixture owns it and disposes it.
    ''' </summary>
    Public ReadOnly Sql As New SqlStandInFixture()
    Private ReadOnly _Folder As String = Path.Combine(Path.GetTempPath(), "BatchXpertMaterialManagement.Tests." & Guid.NewGuid().ToString("N"))

    Public Sub New()
        ' Walks up from the test output folder to the folder holding BatchXpert.sln, from which
        ' the path to Material.sql is built.
        Dim root As String = AppDomain.CurrentDomain.BaseDirectory
        While Not File.Exists(Path.Combine(root, "BatchXpert.sln"))
            root = Path.GetDirectoryName(root.TrimEnd(Path.DirectorySeparatorChar))
        End While
        ' the script's USE holds for its connection only: one connection runs every batch
        Using con As New SqlClient.SqlConnection(Sql.ConnectionString("master"))
            con.Open()
            ' GO is a tool's batch separator, not T-SQL, so the script is split on lines holding
            ' only GO (Multiline makes ^ and $ match at each line, IgnoreCase accepts go).
            For Each batch In Regex.Split(File.ReadAllText(Path.Combine(root, "005_SeldaRioBatchXpert", "src", "DataBase", "Sql", "Material.sql")), "^\s*GO\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                ' Skips the empty pieces, such as whatever follows the last GO.
                If batch.Trim().Length > 0 Then Call New SqlClient.SqlCommand(batch, con).ExecuteNonQuery()
            Next
        End Using
        ' IDENTITY_INSERT lets the rows take fixed numbers (types 10 and 11, materials 100 and
        ' 101), which the tests refer to; each statement is sent as a single query, so the SET
        ' runs in the same batch as its INSERT.
        For Each statement In {
            "INSERT INTO M_STATUS (NO, TEXT_0) VALUES (0, 'Released'), (1, 'Locked')",
            "SET IDENTITY_INSERT M_MATERIAL_BASIC ON; INSERT INTO M_MATERIAL_BASIC (NO, TEXT_0) VALUES (1, 'Malt'), (2, 'Hops')",
            "SET IDENTITY_INSERT M_MATERIAL_TYPE ON; INSERT INTO M_MATERIAL_TYPE (NO, M_MATERIAL_BASIC_NO, TEXT_0, ENG_UNIT) VALUES (10, 1, 'Pale malt', 'kg'), (11, 2, 'Bittering hops', 'kg')",
            "SET IDENTITY_INSERT M_SUPPLIER ON; INSERT INTO M_SUPPLIER (NO, NAME) VALUES (1, 'Northern Maltings'), (2, 'Hop Farm')",
            "SET IDENTITY_INSERT M_MATERIAL ON; INSERT INTO M_MATERIAL (NO, M_MATERIAL_TYPE_NO, M_SUPPLIER_NO, M_STATUS_NO, TEXT_0, TEXT_1, TEXT_2, VAL, DELIVERY_QUANTITY, DELIVERY_DATE, EXPIRATION_DATE) VALUES " &
                "(100, 10, 1, 0, 'Pilsner malt', 'Pilsner Malz', 'Malta Pilsner', 1200, 1200, '2026-03-01', '2027-03-01'), (101, 11, 2, 0, 'Magnum pellets', 'Magnum Pellets', 'Magnum', 25, 25, '2026-04-01', '2027-04-01')"}
            Sql.Query("Material", statement)
        Next

        ' The users are written through the program's own UserConfig against the Material
        ' database, the same catalog that the config file below names for user configuration.
        Dim users As New UserConfig(Sql.ConnectionString("Material"))
        users.Load()
        AddUser(users, "editor", "Editors", {"MAT.EDIT_MATERIAL", "MAT.EDIT_MATERIAL_TYPE", "MAT.ADD_MATERIAL", "MAT.ADD_MATERIAL_BASIC", "MAT.EDIT_SUPPLIER", "MAT.ADD_SUPPLIER", "MAT.EDIT_SUPPLIER_CONTACT"})
        AddUser(users, "viewer", "Viewers", {})
        ' A single Save writes both users, their roles and the rights added in memory.
        users.Save()

        Directory.CreateDirectory(_Folder)
        ' Both settings point at the one Material database; SecurityElement.Escape keeps
        ' characters such as & or < in the connection string from breaking the XML.
        File.WriteAllText(Path.Combine(_Folder, "BatchXpert.config"), "<configuration><applicationSettings><BatchXpert>" &
            "<setting name=""MaterialConnectionString""><value>" & Security.SecurityElement.Escape(Sql.ConnectionString("Material")) & "</value></setting>" &
            "<setting name=""UserConfigConnection""><value>" & Security.SecurityElement.Escape(Sql.ConnectionString("Material")) & "</value></setting>" &
            "</BatchXpert></applicationSettings></configuration>")
        ' Process-wide, so each Main window that the tests create reads this folder's
        ' BatchXpert.config.
        Environment.SetEnvironmentVariable("BX_INSTALLATION_PATH", _Folder)
        Environment.SetEnvironmentVariable("BX_DATA_PATH", _Folder)
    End Sub

    ''' <summary>
    ''' Each user gets a role of its own; the row's first column is passed as Nothing, and the ID is
    ''' read back from the added row to link user and role in U_USER_ROLE. The password is the name
    ''' plus "-pw" (editor-pw), which the tests log in with. An empty rights array leaves a role
    ''' with no rights, as for viewer.
    ''' </summary>
    Private Shared Sub AddUser(users As UserConfig, name As String, roleName As String, rights As String())
        Dim user As DataRow = users.Users.Rows.Add(Nothing, name)
        UserConfig.SetPassword(user, name & "-pw")
        Dim role As DataRow = users.Roles.Rows.Add(Nothing, roleName)
        users.DataSet.Tables("U_USER_ROLE").Rows.Add(user("ID"), role("ID"))
        For Each r In rights
            users.DataSet.Tables("U_ROLE_RIGHT").Rows.Add(role("ID"), r)
        Next
    End Sub

    Public Function Scalar(sql As String) As Object
        ' Returns the first column of the only row; Single throws when the query yields no row or
        ' more than one.
        Return Me.Sql.Query("Material", sql).Single()(0)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The database server goes first, then the temporary installation folder.
        Sql.Dispose()
        Directory.Delete(_Folder, True)
    End Sub
End Class
