/*
 * Edits a SqlConnection's connection string through an embedded SQLServerSelection control. The
 * constructor stores the passed connection and loads its string into the control. OK copies the
 * control's string back into that same object, so the caller's connection changes, while Cancel
 * leaves it as it was.
 */
using System;
using System.Data.SqlClient;

namespace SeldaRio.Forms
{
public partial class SQLServerSelectionDialog
{
    public SQLServerSelectionDialog(SqlConnection SQL) : base()
    {
        _SQL = new System.Data.SqlClient.SqlConnection();

        //Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent();

        //Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Init(SQL);
    }

    public SQLServerSelectionDialog(string SQL) : this(new SqlConnection(SQL))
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
        _SQL = SQL;
        // InitializeComponent must have run first, since it creates this control.
        SqlServerSelection.ConnectionString = _SQL.ConnectionString;
    }
    private void ButtonOK_Click(object sender, EventArgs e)
    {
        _SQL.ConnectionString = SqlServerSelection.ConnectionString;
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
