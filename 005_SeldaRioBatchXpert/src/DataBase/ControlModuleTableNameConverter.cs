/*
 * Converts control module types to database table names and back. ValueX, Counter and Unit have
 * fixed table names, and every other type uses "BC_" plus its uppercased short module name.
 */
using System;

namespace SeldaRio.BatchXpert.DataBase
{
    /// <summary>
    /// Module name converter
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(true)]
    public class ControlModuleTableNameConverter
    {
        /// <summary>
        /// Returns database table name of module
        /// </summary>
        /// <param name="moduleType">Module type</param>
        /// <returns>database table name of module</returns>
        public static string GetDataBaseTableName(EnumControlModules moduleType)
        {
            // These three types are checked first because their table names do not follow the
            // short-name pattern.
            if (moduleType == EnumControlModules.ValueX) return "BC_VALUES";
            else if (moduleType == EnumControlModules.Counter) return "BC_COUNTER";
            else if (moduleType == EnumControlModules.Unit) return "BC_UNITS";
            else return "BC_" + ControlModuleNameConverter.GetShortModuleNameOf(moduleType).ToUpper();
        }

        public static EnumControlModules GetControlModuleType(string TableName)
        {
            // The fixed names are matched case-insensitively. Any other name drops its first three
            // characters, assumed to be "BC_", and the rest is passed on unchanged in case. A name
            // shorter than three characters makes Substring throw.
            if (TableName.ToUpper() == "BC_VALUES") return EnumControlModules.ValueX;
            else if(TableName.ToUpper() == "BC_COUNTER") return EnumControlModules.Counter;
            else if (TableName.ToUpper() == "BC_UNITS") return EnumControlModules.Unit;
            else return ControlModuleNameConverter.GetFromShortModuleName(TableName.Substring(3));

        }
    }
}
