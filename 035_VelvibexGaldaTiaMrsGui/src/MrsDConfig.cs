/*
 * A DataSet named MrsDConfig that holds one table, Settings, with an int ConfigVersion column and
 * a bool CheckOnSave column; rows are added and read through typed members instead of column
 * names.
 */
using System.Data;
using Velvibex.GaldaTia.Ms.Common;

namespace Velvibex.GaldaTia.Mrs.Gui
{
    /// <summary>The editor's own settings (mrsDConfig.xml): the configuration version and whether saving checks the channels.</summary>
    public class MrsDConfig : DataSet
    {
        public SettingsDataTable Settings { get; private set; }

        public MrsDConfig()
        {
            DataSetName = "MrsDConfig";
            Tables.Add(Settings = new SettingsDataTable());
        }

        public class SettingsDataTable : TypedTable<SettingsRow>
        {
            public SettingsDataTable() : base("Settings", "ConfigVersion", typeof(int), "CheckOnSave", typeof(bool)) { }
            /// <summary>
            /// The values go in column order, version first.
            /// </summary>
            public SettingsRow AddSettingsRow(int configVersion, bool checkOnSave) { return (SettingsRow)Rows.Add(configVersion, checkOnSave); }
        }

        public class SettingsRow : TypedRow
        {
            internal SettingsRow(DataRowBuilder b) : base(b) { }
            /// <summary>
            /// Get and Set use the same column names as the table constructor, so a rename must
            /// change both.
            /// </summary>
            public int ConfigVersion { get { return Get<int>("ConfigVersion"); } set { Set("ConfigVersion", value); } }
            public bool CheckOnSave { get { return Get<bool>("CheckOnSave"); } set { Set("CheckOnSave", value); } }
        }
    }
}
