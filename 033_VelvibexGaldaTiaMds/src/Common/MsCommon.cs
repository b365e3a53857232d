using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Velvibex.GaldaTia.GpClientIntf;

namespace Velvibex.GaldaTia.Ms.Common
{
    /// <summary>The flag byte of an archived value (19-byte record, last byte).</summary>
    [Flags]
    public enum VariableFlags : byte
    {
        None = 0,
        /// <summary>The runtime had no valid value (no connection, bad quality).</summary>
        Invalid = 1,
        /// <summary>Marker inserted before imported data: the line is broken from here.</summary>
        AuxillaryNullFrom = 2,
        /// <summary>Marker inserted after imported data: the line is broken up to here.</summary>
        AuxillaryNullTo = 4,
    }

    /// <summary>Log levels of the archive readers.</summary>
    public enum LogLevel
    {
        ERROR = 17,
    }

    public static class ExtensionMethods
    {
        /// <summary>True when the record holds a real value (not invalid, not a break marker).</summary>
        public static bool IsValidValue(this VariableFlags flags)
        {
            return (flags & (VariableFlags.Invalid | VariableFlags.AuxillaryNullFrom | VariableFlags.AuxillaryNullTo)) == 0;
        }

        public static void Log(this ApplicationIntf gp, string text, LogLevel level)
        {
            gp.Log(text, (int)level);
        }

        /// <summary>Same tables, with the same rows in the same order and equal values.</summary>
        public static bool DeepEquals(this DataSet a, DataSet b)
        {
            if (ReferenceEquals(a, b)) return true;
            if (a == null || b == null || a.Tables.Count != b.Tables.Count) return false;
            foreach (DataTable ta in a.Tables)
            {
                if (!b.Tables.Contains(ta.TableName)) return false;
                DataTable tb = b.Tables[ta.TableName];
                if (ta.Rows.Count != tb.Rows.Count || ta.Columns.Count != tb.Columns.Count) return false;
                for (int r = 0; r < ta.Rows.Count; r++)
                    foreach (DataColumn c in ta.Columns)
                    {
                        if (!tb.Columns.Contains(c.ColumnName)) return false;
                        if (!Equals(ta.Rows[r][c.ColumnName], tb.Rows[r][c.ColumnName])) return false;
                    }
            }
            return true;
        }
    }

    public static class Tools
    {
        /// <summary>Appends the exception to "&lt;module&gt;Exceptions.log" in the temporary folder.</summary>
        public static void LogException(DateTime time, string moduleName, bool isTerminating, object exception)
        {
            try
            {
                File.AppendAllText(Path.Combine(Path.GetTempPath(), moduleName + "Exceptions.log"),
                    String.Format("{0:yyyy-MM-dd HH:mm:ss} terminating={1}{2}{3}{2}{2}", time, isTerminating, Environment.NewLine, exception));
            }
            catch (IOException) { }
            catch (UnauthorizedAccessException) { }
        }
    }

    /// <summary>
    /// Switches the language of open forms: applies each form's resources (texts, tool tips) for a culture again.
    /// </summary>
    public class UICultureChanger : Component
    {
        readonly List<Form> forms = new List<Form>();
        public bool ApplyToolTip { get; set; }

        public void AddForm(Form form) { if (!forms.Contains(form)) forms.Add(form); }

        public void ApplyCulture(CultureInfo culture)
        {
            foreach (Form form in forms)
            {
                var resources = new ComponentResourceManager(form.GetType());
                Apply(resources, form, "$this", culture);
                ApplyControls(resources, form.Controls, culture);
            }
        }

        void ApplyControls(ComponentResourceManager resources, Control.ControlCollection controls, CultureInfo culture)
        {
            foreach (Control control in controls)
            {
                Apply(resources, control, control.Name, culture);
                var strip = control as ToolStrip;
                if (strip != null) ApplyItems(resources, strip.Items, culture);
                if (control.ContextMenuStrip != null) ApplyItems(resources, control.ContextMenuStrip.Items, culture);
                ApplyControls(resources, control.Controls, culture);
            }
        }

        void ApplyItems(ComponentResourceManager resources, ToolStripItemCollection items, CultureInfo culture)
        {
            foreach (ToolStripItem item in items)
            {
                Apply(resources, item, item.Name, culture);
                var menu = item as ToolStripDropDownItem;
                if (menu != null) ApplyItems(resources, menu.DropDownItems, culture);
            }
        }

        void Apply(ComponentResourceManager resources, object component, string name, CultureInfo culture)
        {
            if (String.IsNullOrEmpty(name)) return;
            // only the texts: layout stays as the user left it
            string text = resources.GetString(name + ".Text", culture);
            if (text == null) return;
            var control = component as Control;
            if (control != null) control.Text = text;
            var item = component as ToolStripItem;
            if (item != null)
            {
                item.Text = text;
                if (ApplyToolTip) item.ToolTipText = resources.GetString(name + ".ToolTipText", culture) ?? item.ToolTipText;
            }
        }
    }
}
