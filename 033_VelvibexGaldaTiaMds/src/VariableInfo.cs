using System;
using System.Drawing;
using Velvibex.GaldaTia.Ms.Common;

namespace Velvibex.GaldaTia.Mds {
	/// <summary>
	/// Informationsklasse der Variable.
	/// </summary>
	internal partial class VariableInfo {
		#region Properties
		
		/// <summary>
		/// Die Variablen GUID
		/// </summary>
		internal Guid Guid {
			// Identity values can be set only through the constructor.
			get;
			private set;
		}

		/// <summary>
		/// Variable GUID des Archivs
		/// </summary>
		internal Guid ArchiveGuid {
			get;
			private set;
		}

		/// <summary>
		/// Der Variablennamen in der Profibus Konfiguration.
		/// </summary>
		internal string Name {
			get;
			set;
		}

		/// <summary>
		/// Der Gp Name der Variablen.
		/// </summary>
		internal string GpName {
			get;
			private set;
		}

		/// <summary>
		/// Diese ID muss aufsteigend und lückenlos von number of variables -1 bestehen.
		/// Die ID dient zur eindeutigen Variablenidentifikation beim UDP Frame.
		/// </summary>
		internal short IdInArchive {
			// Ids must run without gaps from 0 to the variable count minus one, because the UDP
			// frame identifies a variable by this id.
			get;
			private set;
		}

		/// <summary>
		/// Die Einheit der Variablen.
		/// </summary>
		internal string Unit {
			get;
			set;
		}

		/// <summary>
		/// Minimalwert der Variablen. Wird in der Chart-UI verwendet.
		/// </summary>
		internal double? MinDisplayValue {
			// Null leaves the chart axis limits undetermined.
			get;
			set;
		}

		/// <summary>
		/// Maximalwert der Variablen.  Wird in der Chart-UI verwendet.
		/// </summary>
		internal double? MaxDisplayValue {
			get;
			set;
		}

		/// <summary>
		/// Die Displayfarbe der Variablen.
		/// </summary>
		internal Color? DisplayColor {
			get;
			set;
		}

		/// <summary>
		/// Der Datentyp der Variablen.
		/// </summary>
		internal Type DataType {
			get;
			private set;
		}

		/// <summary>
		/// Der Sample Modus der Variablen.
		/// </summary>
		internal SampleMode SampleMode {
			get;
			private set;
		}

		/// <summary>
		/// Das Sample Intervall der Variablen.
		/// </summary>
		internal TimeSpan SampleInterval {
			get;
			private set;
		}

		/// <summary>
		/// Gibt an ob die Variable vom Server zum Client gesendet wird.
		/// </summary>
		internal bool Record {
			// Always false after construction; it has to be set explicitly.
			get;
			set;
		}

		/// <summary>
		/// Expression der Preprocessing Funktion.
		/// </summary>
		internal string PreprocessingExpression {
			get;
			set;
		}
		
		/// <summary>
		/// Index im TChart Series-Array, in welchem die Series dieser Variablen aufgeführt wird.
		/// </summary>
		internal int SeriesIndex {
			// Only valid while the chart series array keeps its order.
			get;
			set;
		}

		/// <summary>
		/// Index im TChartConfigs-Array, in welchem der ChartConfig dieser Variablen aufgeführt wird.
		/// </summary>
		internal int TChartConfigIndex {
			// -1 after construction means no chart config has been assigned yet.
			get;
			set;
		}
		
		#endregion

		#region Constructor
		
		internal VariableInfo(Guid guid, Guid archiveGuid, string name, string gpName,
		short idInArchive, string unit, double? minDisplayValue,
		double? maxDisplayValue, Color? color, Type dataType,
		SampleMode sampleMode, TimeSpan sampleInterval, string preprocessingExpression) {
			Guid = guid;
			ArchiveGuid = archiveGuid;
			Name = name;
			GpName = gpName;
			IdInArchive = idInArchive;
			Unit = unit;
			MinDisplayValue = minDisplayValue;
			MaxDisplayValue = maxDisplayValue;
			DisplayColor = color;
			DataType = dataType;
			SampleMode = sampleMode;
			SampleInterval = sampleInterval;
			PreprocessingExpression = preprocessingExpression;
			Record = false;
			TChartConfigIndex = -1;
		}
		
		#endregion

		#region Methods
		
		/// <summary>
		/// Returns Name, so list controls show the variable by name.
		/// </summary>
		public override string ToString() {
			return Name;
		}
		
		#endregion
	}
}
