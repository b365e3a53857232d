/*
 * Keeps the user database in an in-memory DataSet of four tables linked by relations. Load
 * replaces its content with the database tables, and edits change only the DataSet. Save turns the
 * pending row states into generated, parameterized DELETE, INSERT and UPDATE statements. Load
 * resets the ID seeds to follow the stored maximum, so rows should be added after a Load.
 * SetPassword and VerifyPassword work on a single user row without a connection; a new hash
 * reaches the database only with the next Save.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Security.Cryptography;
using SeldaRio.BatchXpert.Configuration;

namespace SeldaRio.BatchXpert.User.Administration
{
    /// <summary>
    /// The user database (connection UserConfigConnection of the BatchXpert settings): users (U_USER), roles (U_ROLE),
    /// the roles of each user (U_USER_ROLE) and the rights of each role (U_ROLE_RIGHT), held in DataSet while edited.
    /// Passwords are stored as salted PBKDF2 hashes ("iterations:salt:hash", Base64), never in plain text.
    /// </summary>
    public class UserConfig
    {
        /// <summary>
        /// Each hash string carries its own iteration count, which VerifyPassword reads back, so
        /// changing this value affects only passwords set afterwards.
        /// </summary>
        private const int Iterations = 10000;
        private const int SaltSize = 16;
        private const int HashSize = 32;

        public UserConfig() : this(GeneralBatchXpertSettings.Instance.UserConfigConnection)
        {
        }

        public UserConfig(string ConnectionString)
        {
            this.ConnectionString = ConnectionString;
            DataSet = new DataSet("UserConfig");
            DataTable user = DataSet.Tables.Add("U_USER");
            user.Columns.Add("ID", typeof(int));
            user.Columns.Add("USER_NAME", typeof(string));
            user.Columns.Add("PASSWORD", typeof(string));
            user.PrimaryKey = new[] { user.Columns["ID"] };
            DataTable role = DataSet.Tables.Add("U_ROLE");
            role.Columns.Add("ID", typeof(int));
            role.Columns.Add("NAME", typeof(string));
            role.PrimaryKey = new[] { role.Columns["ID"] };
            DataTable userRole = DataSet.Tables.Add("U_USER_ROLE");
            userRole.Columns.Add("U_USER_ID", typeof(int));
            userRole.Columns.Add("U_ROLE_ID", typeof(int));
            // The two-column key lets a user hold each role once; adding the same pair twice
            // throws a ConstraintException in the DataSet.
            userRole.PrimaryKey = new[] { userRole.Columns["U_USER_ID"], userRole.Columns["U_ROLE_ID"] };
            DataTable roleRight = DataSet.Tables.Add("U_ROLE_RIGHT");
            roleRight.Columns.Add("U_ROLE_ID", typeof(int));
            roleRight.Columns.Add("RIGHT_NAME", typeof(string));
            roleRight.PrimaryKey = new[] { roleRight.Columns["U_ROLE_ID"], roleRight.Columns["RIGHT_NAME"] };
            foreach (DataTable t in new[] { user, role })
            {
                t.Columns["ID"].AutoIncrement = true;
                t.Columns["ID"].AutoIncrementSeed = 1;
            }
            // Each relation also creates a foreign-key constraint with cascading deletes, so
            // deleting a user or role removes its link or right rows as well; the dialog's
            // bindings and GetRights look the relations up by these names.
            DataSet.Relations.Add("U_USER_U_USER_ROLE", user.Columns["ID"], userRole.Columns["U_USER_ID"]);
            DataSet.Relations.Add("U_ROLE_U_USER_ROLE", role.Columns["ID"], userRole.Columns["U_ROLE_ID"]);
            DataSet.Relations.Add("U_ROLE_U_ROLE_RIGHT", role.Columns["ID"], roleRight.Columns["U_ROLE_ID"]);
        }

        public string ConnectionString { get; private set; }

        public DataSet DataSet { get; private set; }

        public DataTable Users { get { return DataSet.Tables["U_USER"]; } }
        public DataTable Roles { get { return DataSet.Tables["U_ROLE"]; } }

        /// <summary>Reads every table of the user database into DataSet.</summary>
        public void Load()
        {
            DataSet.Clear();
            using (var con = new SqlConnection(ConnectionString))
            {
                con.Open();
                // Tables are filled in the order the constructor added them, users and roles
                // before the rows that refer to them, as the relation constraints require.
                foreach (DataTable t in DataSet.Tables)
                    new SqlDataAdapter("SELECT * FROM [" + t.TableName + "]", con).Fill(t);
            }
            foreach (DataTable t in new[] { Users, Roles })
            {
                // A largest stored ID of 7 sets the seed to 8; an empty table yields DBNull and a
                // seed of 1.
                object max = t.Compute("MAX(ID)", null);
                t.Columns["ID"].AutoIncrementSeed = (max is DBNull ? 0 : (int)max) + 1;
            }
            DataSet.AcceptChanges();
        }

        /// <summary>Writes the changes of DataSet: deleted rows children first, then new and changed rows parents first.</summary>
        public void Save()
        {
            using (var con = new SqlConnection(ConnectionString))
            {
                con.Open();
                // Walking the tables backwards deletes right and link rows before the roles and
                // users they point to.
                for (int i = DataSet.Tables.Count - 1; i >= 0; i--)
                    foreach (DataRow row in DataSet.Tables[i].Select(null, null, DataViewRowState.Deleted))
                        Execute(con, row, "DELETE FROM [{0}] WHERE {3}");
                // Forward order inserts a new user or role before the link rows that carry its ID.
                foreach (DataTable t in DataSet.Tables)
                {
                    foreach (DataRow row in t.Select(null, null, DataViewRowState.Added))
                        Execute(con, row, "INSERT INTO [{0}] ({1}) VALUES ({2})");
                    foreach (DataRow row in t.Select(null, null, DataViewRowState.ModifiedCurrent))
                        Execute(con, row, "UPDATE [{0}] SET {4} WHERE {3}");
                }
            }
            // Reached only when every statement succeeded; an exception leaves the pending changes
            // in DataSet, while statements that already ran stay written.
            DataSet.AcceptChanges();
        }

        private static void Execute(SqlConnection con, DataRow row, string format)
        {
            DataTable t = row.Table;
            var cmd = new SqlCommand("", con);
            var columns = new List<string>();
            var values = new List<string>();
            var sets = new List<string>();
            var keys = new List<string>();
            // A deleted row has no current version and reading it would throw, so its original
            // values are used.
            DataRowVersion version = row.RowState == DataRowState.Deleted ? DataRowVersion.Original : DataRowVersion.Current;
            foreach (DataColumn c in t.Columns)
            {
                columns.Add("[" + c.ColumnName + "]");
                values.Add("@" + c.ColumnName);
                sets.Add("[" + c.ColumnName + "] = @" + c.ColumnName);
                // Format slots: {0} table, {1} column list, {2} parameter list, {3} key condition,
                // {4} assignments. For a removed right this yields DELETE FROM [U_ROLE_RIGHT]
                // WHERE [U_ROLE_ID] = @Original_U_ROLE_ID AND [RIGHT_NAME] = @Original_RIGHT_NAME.
                cmd.Parameters.AddWithValue("@" + c.ColumnName, row[c, version]);
            }
            foreach (DataColumn c in t.PrimaryKey)
            {
                keys.Add("[" + c.ColumnName + "] = @Original_" + c.ColumnName);
                // Matching the key by its original value lets an update that changed a key column
                // still find the stored row; an added row has no original version and uses its
                // current one.
                cmd.Parameters.AddWithValue("@Original_" + c.ColumnName,
                    row.HasVersion(DataRowVersion.Original) ? row[c, DataRowVersion.Original] : row[c]);
            }
            cmd.CommandText = string.Format(format, t.TableName, string.Join(", ", columns), string.Join(", ", values),
                string.Join(" AND ", keys), string.Join(", ", sets));
            cmd.ExecuteNonQuery();
        }

        /// <summary>The user row of the given name (case-insensitive), null when there is none.</summary>
        public DataRow FindUser(string UserName)
        {
            foreach (DataRow row in Users.Rows)
                if (row.RowState != DataRowState.Deleted && string.Equals(row["USER_NAME"] as string, UserName, StringComparison.OrdinalIgnoreCase))
                    return row;
            return null;
        }

        /// <summary>The rights of all roles of the user.</summary>
        public List<string> GetRights(DataRow User)
        {
            var rights = new List<string>();
            // Follows each link row to its role and on to that role's rights, keeping only the
            // first occurrence of each right: roles with rights {A, B} and {B, C} give A, B, C.
            foreach (DataRow userRole in User.GetChildRows("U_USER_U_USER_ROLE"))
                foreach (DataRow right in userRole.GetParentRow("U_ROLE_U_USER_ROLE").GetChildRows("U_ROLE_U_ROLE_RIGHT"))
                    if (!rights.Contains((string)right["RIGHT_NAME"]))
                        rights.Add((string)right["RIGHT_NAME"]);
            return rights;
        }

        /// <summary>Stores a new salted hash of Password in the user row.</summary>
        public static void SetPassword(DataRow User, string Password)
        {
            // A fresh random salt per call makes the same password store a different string each
            // time.
            var salt = new byte[SaltSize];
            using (var rng = RandomNumberGenerator.Create())
                rng.GetBytes(salt);
            // With 16 salt bytes and 32 hash bytes, the stored string is 10000, a colon, 24 Base64
            // characters, a colon and 44 more.
            User["PASSWORD"] = Iterations + ":" + Convert.ToBase64String(salt) + ":" + Convert.ToBase64String(Hash(Password, salt, Iterations));
        }

        /// <summary>Whether Password hashes to the hash stored in the user row. A user without a stored hash never matches.</summary>
        public static bool VerifyPassword(DataRow User, string Password)
        {
            // A null or DBNull password becomes an empty string, which splits into one part and
            // fails the count check.
            string[] parts = (User["PASSWORD"] as string ?? "").Split(':');
            if (parts.Length != 3)
                return false;
            int iterations;
            if (!int.TryParse(parts[0], out iterations) || iterations < 1)
                return false;
            // Malformed Base64 in the salt or hash part throws a FormatException instead of
            // returning false.
            byte[] expected = Convert.FromBase64String(parts[2]);
            byte[] actual = Hash(Password ?? "", Convert.FromBase64String(parts[1]), iterations);
            // Differing lengths start diff nonzero; the loop then checks every common byte with no
            // early exit, so the time taken does not show where the hashes first differ.
            int diff = expected.Length ^ actual.Length;
            for (int i = 0; i < Math.Min(expected.Length, actual.Length); i++)
                diff |= expected[i] ^ actual[i];
            return diff == 0;
        }

        private static byte[] Hash(string Password, byte[] Salt, int Iterations)
        {
            using (var pbkdf2 = new Rfc2898DeriveBytes(Password, Salt, Iterations))
                return pbkdf2.GetBytes(HashSize);
        }
    }
}
