/*
 * Builds DataTables listing an enum's members, one row per member with its integer value, its
 * GetDisplayName text and optionally its GetDescription text. The public overloads create the
 * columns and then share one private filler that writes by column name.
 * LocalizedEnumerationDatatable fixes the column names as Value, Name and Description.
 */
using System;
using System.Data;
using SeldaRio.Localization;

namespace SeldaRio.Tools
{
    public static class DataTableTools
    {
        public static LocalizedEnumerationDatatable CreateDataTableFromEnumeration(Type EnumType)
        {
            return new LocalizedEnumerationDatatable(EnumType);
        }
        public static DataTable CreateDataTableFromEnumeration(Type EnumType, string ValueColumnName, string NameColumnName, string DescriptionColumnName)
        {
            DataTable ret = new DataTable();

            // The columns must exist before filling because the filler writes by column name. A
            // null DescriptionColumnName leaves that column out, and the filler then skips it.
            ret.Columns.Add(ValueColumnName).DataType = typeof(Int32);
            ret.Columns.Add(NameColumnName).DataType = typeof(string);
            if (DescriptionColumnName != null)
            {
                ret.Columns.Add(DescriptionColumnName).DataType = typeof(string);
            }

            CreateDataTableFromEnumeration(EnumType, ret, ValueColumnName, NameColumnName, DescriptionColumnName);
            return ret;
        }

        private static DataTable CreateDataTableFromEnumeration(Type EnumType, DataTable DT, string ValueColumnName, string NameColumnName, string DescriptionColumnName)
        {
            // Enum.GetValues throws for a type that is not an enum. Rows are added in the order it
            // returns.
            Array Enums = Enum.GetValues(EnumType);

            foreach (object enumValue in Enums)
            {
                DataRow newRow = DT.NewRow();
                newRow[ValueColumnName] = enumValue;
                // Parsing the member's name gives back the same value typed as Enum, on which the
                // localization extension methods are called.
                newRow[NameColumnName] = ((Enum)Enum.Parse(EnumType, enumValue.ToString())).GetDisplayName();
                if (DescriptionColumnName != null)
                    newRow[DescriptionColumnName] = ((Enum)Enum.Parse(EnumType, enumValue.ToString())).GetDescription();
                DT.Rows.Add(newRow);
            }

            return DT;
        }

        public class LocalizedEnumerationDatatable : DataTable
        {
            public LocalizedEnumerationDatatable()
                : base()
            {
                this.Columns.Add("Value").DataType = typeof(Int32);
                this.Columns.Add("Name").DataType = typeof(string);
                this.Columns.Add("Description").DataType = typeof(string);
            }
            public LocalizedEnumerationDatatable(Type EnumType)
                : this()
            {
                // The parameterless constructor runs first through this(), so the three fixed
                // columns exist before rows are filled.
                DataTableTools.CreateDataTableFromEnumeration(EnumType, this, "Value", "Name", "Description");
            }
        }
    }
}
