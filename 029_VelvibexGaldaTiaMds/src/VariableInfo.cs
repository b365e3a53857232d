using System;
using System.Drawing;
using System.Runtime.InteropServices;
using Steema.TeeChart.Styles;

namespace Velvibex.GaldaTia.Mds
{
  /// <summary>
  /// Repräsentiert eine Variable
  /// </summary>
  internal class VariableInfo
  {
    #region Eigenschaften

    /// <summary>
    /// Eindeutige Id der Variablen
    /// </summary>
    internal Guid Guid { get; private set; }

    /// <summary>
    /// Die Id des Archivs, zu dem diese Variable gehört
    /// </summary>
    internal Guid ArchiveGuid { get; private set; }

    /// <summary>
    /// Variablenname, ggf. modifiziert bei doppeltem Namen innerhalb der GaldaTia-Datei.
    /// </summary>
    internal string Name { get; set; }

    /// <summary>
    /// Der Name wie er in GaldaTia vergeben wurde.
    /// </summary>
    internal string GpName { get; private set; }

    /// <summary>
    /// Id der Variable innerhalb ihres Archivs
    /// </summary>
    internal Int16 IdInArchive { get; private set; }

    /// <summary>
    /// Einheit der Variablen
    /// </summary>
    internal string Unit { get; set; }

    /// <summary>
    /// Min.-Angezeigter Wert der Variablen
    /// </summary>
    internal double? MinDisplayValue { get; set; }

    /// <summary>
    /// Max.-Angezeigter Wert der Variablen
    /// </summary>
    internal double? MaxDisplayValue { get; set; }

    /// <summary>
    /// Anzeigefarbe der Variablen
    /// </summary>
    internal Color? DisplayColor { get; set; }

    /// <summary>
    /// Typ der Variablen
    /// </summary>
    internal Type DataType { get; private set; }

    /// <summary>
    /// Abtastmodus
    /// </summary>
    internal SampleMode SampleMode { get; private set; }

    /// <summary>
    /// Intervall für die Abtastung des Aufzeichenungsmodus 
    /// </summary>
    internal TimeSpan SampleInterval  { get; private set; }

    /// <summary>
    /// ob die Variable für anzeigen ausgewählt wurde oder nicht
    /// </summary>
    internal bool Record { get; set; }

    /// <summary>
    /// Der Wert kann bei der Anzeige manipuliert werden. var value = PreprocessingExpression;
    /// </summary>
    internal string PreprocessingExpression { get; set; }

    /// <summary>
    /// Index der Variablen innerhalb der Series-Collection des TChart controlls.
    /// </summary>
    internal int SeriesIndex { get; set; }

    /// <summary>
    /// Index des ChartControls zu dem der GpChart-Wert gehört.
    /// </summary>
    internal int TChartConfigIndex { get; set; }
    #endregion

    #region Konstruktor

    /// <summary>
    /// Konstruktor
    /// </summary>
    /// <param name="guid">ID der Variablen</param>
    /// <param name="archiveGuid">ID des Archivs, das die Variable enthaelt</param>
    /// <param name="name">Name der Variablen. Doppelte Namen werden durch Voranstellen 
    ///             der Archiv-ID bzw. laufender Nummer eindeutig gemacht</param>
    /// <param name="gpName">Name der Variable, wie er von GaldaTia verwendet wird</param>
    /// <param name="idInArchive">ID der Variablen innerhalb ihres Archivs</param>
    /// <param name="unit">Einheit der Variablen</param>
    /// <param name="minDisplayValue">Min.-Anzeigewert</param>
    /// <param name="maxDisplayValue">Max.-Anzeigewert</param>
    /// <param name="color">Anzeigefarbe der Variablen</param>
    /// <param name="dataType">Datentyp der Variablen</param>
    /// <param name="sampleMode">Abtastmodus der Variablen</param>
    /// <param name="sampleInterval">Abtastintervall der Variablen</param>
    /// <param name="preprocessingExpression">Ausdruck für Vorverarbeitung. Dieser wird verwendet vor dem anzeigen 
    ///   oder speichern in einer PNG-Datei.</param>
    internal VariableInfo(Guid guid, Guid archiveGuid, string name, string gpName, Int16 idInArchive,
                string unit, double? minDisplayValue, double? maxDisplayValue, Color? color, Type dataType, 
                        SampleMode sampleMode, TimeSpan sampleInterval, string preprocessingExpression)
    {
      Guid = guid;
      ArchiveGuid = archiveGuid;
      // Name may already carry a prefix that makes duplicate names unique. GpName keeps the
      // unchanged name, so lookups against GaldaTia should use GpName rather than Name.
      Name = name;
      GpName = gpName;
      IdInArchive = idInArchive;
      Unit = unit;
      // Null for either bound means no display range was given for that side. Nothing here checks
      // that the minimum is below the maximum.
      MinDisplayValue = minDisplayValue;
      MaxDisplayValue = maxDisplayValue;
      DisplayColor = color;
      DataType = dataType;
      SampleMode = sampleMode;
      SampleInterval = sampleInterval;
      // The expression is stored as text only. It is not parsed or validated here, and null is
      // passed through as given.
      PreprocessingExpression = preprocessingExpression;
      // New variables start unselected for display; only callers set Record to true once the user
      // picks the variable.
      Record = false;
      // -1 marks that the variable belongs to no chart configuration yet. Code that uses it as an
      // index must first check for -1. SeriesIndex is not set here and stays at 0 until a series
      // is assigned.
      TChartConfigIndex = -1;
    }

    /// <summary>
    /// string representation of the VariableInfo object.
    /// </summary>
    /// <returns>Variable name of this VariableInfo object.</returns>
    public override string ToString()
    {
      // Returns the possibly modified Name, not GpName, so lists show the unique name. A null Name
      // yields null.
      return Name;
    }
    #endregion
  }
}
