using System;

namespace Velvibex.GaldaTia.Mds
{
    /// <summary>
    /// Contract for reading archived records for a time range and filter; disposing it releases the
    /// stream, so callers should dispose it once reading is done.
    /// </summary>
    interface IArchiveStream : IDisposable
    {
        /// <summary>
        /// Gibt den aktuellen Datensatz zurück
        /// </summary>
        Data CurrentData { get; }

        /// <summary>
        /// Gibt den aktuell verwendeten Filterschlüssel zurück
        /// </summary>
        short[] Filter { get; }

        /// <summary>
        /// Initiert eine Prozedur um für einen bestimmten Zeitraum einen neuen Record-Stream zu öffnen.
        /// </summary>
        /// <param name="from">Anfangsdatum dessen Daten akquiriert werden sollen</param>
        /// <param name="to">Enddatum bis zu dem die Daten akquiriert werden sollen</param>
        /// <returns>True, falls der Request erfolgreich geöffnet werden konnte.</returns>
        bool Request(DateTime from, DateTime to);
        /// <summary>
        /// Advances to the next record of the opened request; read CurrentData only after this
        /// returns true.
        /// </summary>
        bool MoveNext();
    }
}
