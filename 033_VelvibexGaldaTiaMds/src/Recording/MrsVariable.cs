/*
 * Holds one recorded variable's settings and its sampling filter. ToRow and FromRow map the
 * settings to a row of the MrsVariableConfig table, storing numbers, times and flags as invariant
 * text; FromRow supplies defaults for empty columns. While recording, the owning system calls
 * Sample from a timer or from the item's value event. Sample drops values that the hysteresis or
 * optimisation settings filter out, comparing against the last value written, and passes the rest
 * to the archive.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Globalization;
using Velvibex.GaldaTia.GpClientIntf;
using Velvibex.GaldaTia.Types;

namespace Velvibex.GaldaTia.Ms.Common
{
    /// <summary>
    /// A recorded variable: which runtime variable (VarName "group:name"), into which archive and under which id,
    /// how it is sampled, and how the display shows it (name, unit, limits, colour, preprocessing formula).
    /// </summary>
    public class MrsVariable
    {
        internal MeasurementRecordingSystem Mrs;
        string name;
        /// <summary>
        /// The last valid value written. It is null before the first sample and after an invalid
        /// one, which turns off filtering for the next sample.
        /// </summary>
        double? lastValue;

        [Browsable(false)]
        public Guid Guid { get; internal set; }

        public string Name
        {
            get { return name; }
            set
            {
                // NameChanged fires on every assignment, even of the same name. FromRow sets the
                // field directly, so loading raises no event.
                name = value;
                if (NameChanged != null) NameChanged(this, EventArgs.Empty);
            }
        }

        [ReadOnly(true)]
        public string VarName { get; set; }
        public string Unit { get; set; }
        [ReadOnly(true)]
        public ArchiveBase Archive { get; internal set; }
        [ReadOnly(true)]
        public short IdInArchive { get; internal set; }
        [Browsable(false)]
        public Type Type { get; internal set; }
        public double? MinDisplayValue { get; set; }
        public double? MaxDisplayValue { get; set; }
        public Color DisplayColor { get; set; }
        public SampleMode SampleMode { get; set; }
        public TimeSpan SampleInterval { get; set; }
        public bool Record { get; set; }
        public double Hysteresis { get; set; }
        public HysteresisMode HysteresisMode { get; set; }
        /// <summary>Records an unchanged value only once.</summary>
        public bool Optimize { get; set; }
        public string PreprocessingExpression { get; set; }

        public event EventHandler NameChanged;

        public MrsVariable()
        {
            Unit = "";
            PreprocessingExpression = "";
            // These defaults match the fallbacks FromRow uses for empty columns.
            SampleMode = SampleMode.Asynchronous;
            SampleInterval = TimeSpan.FromSeconds(1);
            Record = true;
            DisplayColor = Color.Empty;
        }

        public override string ToString() { return Name; }

        /// <summary>Writes the item's value into the archive unless hysteresis or optimisation leave it out.</summary>
        internal void Sample(ValueItem item)
        {
            // A sample is invalid when the item's state has the Invalid bit or its value is null.
            VariableFlags flags = (item.State & ItemState.Invalid) == ItemState.Invalid || item.Value == null ? VariableFlags.Invalid : VariableFlags.None;
            if (flags == VariableFlags.None)
            {
                double value = Convert.ToDouble(item.Value, CultureInfo.InvariantCulture);
                // Filtering applies only in asynchronous mode and only after a valid value;
                // synchronous samples are always written.
                if (lastValue.HasValue && SampleMode == SampleMode.Asynchronous)
                {
                    double change = Math.Abs(value - lastValue.Value);
                    // Absolute with Hysteresis 0.5 and last value 10: 10.3 is skipped, and because
                    // lastValue stays 10, a later 10.6 is written. Percent with Hysteresis 2 and
                    // last value 50 gives a threshold of 1: 50.8 is skipped, and 51 is written
                    // since 1 is not below 1.
                    if ((Optimize && change == 0)
                        || (HysteresisMode == HysteresisMode.Absolute && change < Hysteresis)
                        || (HysteresisMode == HysteresisMode.Percent && change < Math.Abs(lastValue.Value) * Hysteresis / 100))
                        return;
                }
                // lastValue moves only when a value is actually written.
                lastValue = value;
            }
            else
                lastValue = null;
            // The raw item value is written, not the converted double, with a UTC time stamp;
            // invalid samples are still written with the Invalid flag.
            Archive.Write(this, item.Value, DateTime.UtcNow, flags);
        }

        internal void ToRow(DataTable table)
        {
            // The values go in by position, so their order must match the column order of the
            // MrsVariableConfig table; the interval uses the "c" format, such as "00:00:01".
            table.Rows.Add(Guid.ToString(), Archive.Guid.ToString(), IdInArchive.ToString(CultureInfo.InvariantCulture), Name, VarName,
                Type == null ? null : Type.FullName, Unit,
                MinDisplayValue.HasValue ? MeasurementRecordingSystem.Invariant(MinDisplayValue.Value) : null,
                MaxDisplayValue.HasValue ? MeasurementRecordingSystem.Invariant(MaxDisplayValue.Value) : null,
                DisplayColor.IsEmpty ? null : ColorTranslator.ToHtml(DisplayColor), SampleMode.ToString(),
                SampleInterval.ToString("c", CultureInfo.InvariantCulture), Record ? "True" : "False",
                MeasurementRecordingSystem.Invariant(Hysteresis), HysteresisMode.ToString(), Optimize ? "True" : "False", PreprocessingExpression ?? "");
        }

        internal static MrsVariable FromRow(MeasurementRecordingSystem mrs, DataRow row)
        {
            Func<string, string> t = c => MeasurementRecordingSystem.Text(row, c);
            // Find returns null when no loaded archive has this Guid.
            Guid archiveGuid = new Guid(t("ArchiveGuid"));
            return new MrsVariable
            {
                Mrs = mrs,
                Guid = new Guid(t("Guid")),
                Archive = mrs.Archives.Find(a => a.Guid == archiveGuid),
                IdInArchive = short.Parse(t("IdInArchive"), CultureInfo.InvariantCulture),
                name = t("Name"),
                VarName = t("VarName"),
                Type = Type.GetType(t("Type") ?? "System.Double"),
                Unit = t("Unit") ?? "",
                MinDisplayValue = t("MinDisplayValue") == null ? (double?)null : double.Parse(t("MinDisplayValue"), CultureInfo.InvariantCulture),
                MaxDisplayValue = t("MaxDisplayValue") == null ? (double?)null : double.Parse(t("MaxDisplayValue"), CultureInfo.InvariantCulture),
                DisplayColor = t("DisplayColor") == null ? Color.Empty : ColorTranslator.FromHtml(t("DisplayColor")),
                SampleMode = (SampleMode)Enum.Parse(typeof(SampleMode), t("SampleMode") ?? "Asynchronous"),
                SampleInterval = TimeSpan.Parse(t("SampleInterval") ?? "00:00:01", CultureInfo.InvariantCulture),
                Record = bool.Parse(t("Record") ?? "True"),
                Hysteresis = double.Parse(t("Hysteresis") ?? "0", CultureInfo.InvariantCulture),
                HysteresisMode = (HysteresisMode)Enum.Parse(typeof(HysteresisMode), t("HysteresisMode") ?? "None"),
                Optimize = bool.Parse(t("Optimize") ?? "False"),
                PreprocessingExpression = t("PreprocessingExpression") ?? "",
            };
        }
    }
}
