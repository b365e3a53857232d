/*
 * Edits a SqlConnection's connection string through an embedded SQLDatabaseSelection control. A
 * given connection replaces the blank one created first, and its string is loaded into the
 * control. OK writes the control's string back into that same object, so the caller sees the
 * change. Cancel leaves it untouched.
 */
using System;
using System.Data.SqlClient;

namespace SeldaRio.Forms
{
public partial class SQLConnectionSettingDialog
{

    public SQLConnectionSettingDialog(SqlConnection SQL) : base()
    {
        _SQL = new System.Data.SqlClient.SqlConnection();

        //Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent();

        //Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Init(SQL);
    }

    public SQLConnectionSettingDialog(string SQL) : this(new SqlConnection(SQL))
    {
    }

    public SqlConnection SQL
    {
        get { return _SQL; }
        set { _SQL = value; }
    }

    private System.Data.SqlClient.SqlConnection _SQL;

    private void Init(SqlConnection SQL)
    {
        // With null, the blank connection and the designer's default string stay in place.
        if (SQL == null)
            return;
        _SQL = SQL;

        SqlDatabaseSelection.ConnectionString = _SQL.ConnectionString;
    }
    private void ButtonOK_Click(object sender, EventArgs e)
    {
        _SQL.ConnectionString = SqlDatabaseSelection.ConnectionString;
        DialogResult = System.Windows.Forms.DialogResult.OK;
        Close();
    }
    private void ButtonCancel_Click(object sender, EventArgs e)
    {
        DialogResult = System.Windows.Forms.DialogResult.Cancel;
        Close();
    }
}
}
