/*
 * Opens a modal connection-settings dialog for a property holding either a connection string or an
 * SqlConnection. It returns the edited value in the same form it came in: the dialog's connection
 * string for a string, and the dialog's SqlConnection for a connection. Any other value goes to
 * the base editor.
 */
using System;
using System.Data.SqlClient;
using System.Drawing.Design;

namespace SeldaRio.Design
{
    public class SQLConnectionUIEditor : UITypeEditor
    {
        public override object EditValue(System.ComponentModel.ITypeDescriptorContext context, IServiceProvider provider, object value)
        {
            if (value is string)
            {
                Forms.SQLConnectionSettingDialog f = new Forms.SQLConnectionSettingDialog(value.ToString());
                // The ShowDialog result is not read. Whatever f.SQL holds after the dialog closes
                // is returned.
                f.ShowDialog();
                return f.SQL.ConnectionString;
            }
            else if (value is SqlConnection)
            {
                Forms.SQLConnectionSettingDialog f = new Forms.SQLConnectionSettingDialog((SqlConnection)value);
                f.ShowDialog();
                return f.SQL;
            }
            else
            {
                return base.EditValue(context, provider, value);
            }
        }

        public override UITypeEditorEditStyle GetEditStyle(System.ComponentModel.ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.Modal;
        }
    }
}
