using System;
using System.IO;
using System.Security;
using System.Security.Permissions;
using Velvibex.GaldaTia.Ms.Common;
using Velvibex.GaldaTia.Mds.Common;
using Velvibex.GaldaTia.Mds;
using Common = Velvibex.GaldaTia.Mds.Common;

namespace Velvibex.GaldaTia.Mds {
	/// <summary>
	/// Reads an archive split into several files. The active file keeps the base name; closed parts
	/// carry their start and end times in the file name.
	/// </summary>
	internal class SplitArchiveStream : ArchiveStreamBase {
		string archiveUri;
		/// <summary>
		/// Alle verfügbaren Archive-URIs
		/// </summary>
		string[] archiveUris;
		/// <summary>
		/// Format des String-DateTime im Dateinamen
		/// </summary>
		const string FILE_DATETIME_FORMAT = "yyyy-MM-dd HH.mm.ss";
		// Startzeitpunkt des gerade geöffneten Archives in UTC.
		DateTime archiveStart;
		// Endzeitpunkt des gerade geöffneten Archives in UTC.
		DateTime archiveEnd;
		/// <summary>
		/// Position im Stream.
		/// </summary>
		long currentPosition;
		/// <summary>
		/// Anzahl der Records in 10MB
		/// </summary>
		const int RECORDS_IN_10MB = 10 * 1024 * 1024 / Data.RecordLength;
		/// <summary>
		/// Feste Headerlänge einer Archivdatei für das Lesen von Start- und Endzeitpunkt.
		/// </summary>
		const long ARCHIVE_HEADER_LENGTH = 1024 * 1024;
		
		private SplitArchiveStream() { }
		
		internal SplitArchiveStream(string archiveUri, short[] filter) : base(archiveUri, filter) {
			this.archiveUri = fs.Name;
			SetStartEnd();
		}
		
		/// <summary>
		/// Start- und Endzeit des gerade geöffneten Archives werden gesetzt.
		/// </summary>
		void SetStartEnd() {
			// For the active file the times come from its first and last records; for closed parts
			// they are parsed from the name.
			if (fs.Name.EndsWith(archiveUri, true, null)) {
				lock (fsLock) {
					// With no complete record present, both times become default(DateTime), so no
					// requested time falls inside them.
					if (fs.Length < ARCHIVE_HEADER_LENGTH + Data.RecordLength) {
						archiveEnd = archiveStart = default(DateTime);
						return;
					}
					long pos = fs.Position;
					// Skips two bytes of the record before the timestamp, read as the binary form
					// of an Int64.
					fs.Position = ARCHIVE_HEADER_LENGTH + 2;		// Der erste Datensatz enthält schon Daten, wiel die Datei teilung aufgrund der Zeitspanne im Dateinamen funktioniert.
					archiveStart = DateTime.FromBinary(br.ReadInt64()).ToLocalTime();
					// Reads the last complete record, ignoring a partial record that is still
					// being written.
					fs.Position = fs.Length - Data.RecordLength - (fs.Length - ARCHIVE_HEADER_LENGTH) % Data.RecordLength + 2;
					archiveEnd = DateTime.FromBinary(br.ReadInt64()).ToLocalTime();
					fs.Position = pos;
				}
			} else {
				// The time part starts three characters before the base name's length, so it holds
				// only where the base name and the part name share the same prefix.
				string file = fs.Name.ToLower();
				// Start- und Endzeitpunkt vom Dateinamen holen.
				// archiveUri.Length - 3 enspricht dem Index des ersten Zeichens im Time Layer des Dateinamens.
				string time = file.Substring(archiveUri.Length - 3, file.Length - archiveUri.Length - 1);
				// Wenn die Endzeit im Dateinahmen steht, das .gdf entfernen
				if (time.Length > FILE_DATETIME_FORMAT.Length * 2 + 1)
					time = time.Substring(0, time.Length - 4);
				// A name that cannot be parsed yields default times instead of an exception, so
				// that part is never matched.
				try {
					archiveStart = DateTime.ParseExact(time.Split('_')[0], FILE_DATETIME_FORMAT, null).ToLocalTime();
					archiveEnd = DateTime.ParseExact(time.Split('_')[1], FILE_DATETIME_FORMAT, null).ToLocalTime();
				} catch(Exception) {
					archiveEnd = archiveStart = default(DateTime);
				}
			}
		}
		
		/// <summary>
		/// archiveEnd wird gesetzt. NUR FÜR DIE AKTIVE DATEI!!!
		/// </summary>
		void SetEnd() {
			lock (fsLock) {
				if (fs.Length < ARCHIVE_HEADER_LENGTH + Data.RecordLength) {
					archiveEnd = archiveStart = default(DateTime);
					return;
				}
				long pos = fs.Position;
				fs.Position = fs.Length - Data.RecordLength - (fs.Length - ARCHIVE_HEADER_LENGTH) % Data.RecordLength + 2;
				archiveEnd = DateTime.FromBinary(br.ReadInt64()).ToLocalTime();
				fs.Position = pos;
			}
		}
		
		/// <summary>
		/// Setzt den Datensatz an den übergebenen Zeitpunkt im Datenstrom.
		/// Ändert wenn nötig das Archive.
		/// Gibt true wenn der Datensatz an der Stelle gefunden wurde.
		/// </summary>
		public override bool Request(DateTime from, DateTime to) {
			// Request does not lock as a whole; only the single calls it makes take fsLock.
			currentRequestParameters = new CurrentHdRequestParameters(from, to);
			// Die aktive Datei im Archive überprüfen
			if (fs.Length < preHeader.headerLength + Data.RecordLength && !CheckForData())
				return false;
			// The active file keeps growing, so its end time is read again on every request.
			if (fs.Name.EndsWith(archiveUri, true, null))
				SetEnd();
			// Check ob der Zeitpunkt in der Datei liegt
			if (from < archiveStart || from > archiveEnd) {
				if (!SeekFile(from))
					return false;
				SetStartEnd();
				// The time falls into a gap before this file, so the stream stays on its first
				// record.
				if (archiveStart > from)
					return true;
			}
			// This search mirrors the ring buffer search but with no wrap-around; a from before
			// the first record returns at the first record.
			long num = (fs.Length - preHeader.headerLength) / Data.RecordLength;
			long min = 0;
			long max = num - 1;
			while (min <= max) {
				long mid = (min + max) / 2;
				InternalSeek(mid * Data.RecordLength);
				if (CurrentData.timeStamp > from) {	// Suchstartzeitpunkt ist vor diesem Mittelpunkt
					if (mid > 0) {
						MovePrevious();				// Um zu sehen, ob der vorangehende Datensatz beim Suchstart liegt.
						// Wenn ja, wird auf den vorangehenden Datensatz positioniert,
						// ansonsten sind wir mitten im Datensatz.
						if (CurrentData.timeStamp < from)
							return true;
					} else {					// Wir sind schon am ersten Datensatz und die Suche geht immer weiter nach vorne.
						return true;			// Positionierung am ersten Datensatz.
					}
					max = mid - 1;
				} else if (CurrentData.timeStamp < from) {
					if (mid < num - 1) {			// Gibt es noch einen Datensatz nach diesem Datensatz
						MoveNext();					// und liegt der nachfolgende Datensatz nach dem Suchzeitpunkt?
						if (CurrentData.timeStamp > from) {
							MovePrevious();
							return true;
						}
					} else {
						return false;
					}
					min = mid + 1;
				} else {
					return true;
				}
			}
			return false;
		}
		
		/// <summary>
		/// Setzt den internen Zeiger und die Variable currentPosition auf die
		/// angegebene Position im  FileStream.
		/// NUR INNERHALB VON "lock" VERWENDEN!
		/// </summary>
		private bool InternalSeek(long offset) {
			// Fails instead of wrapping when the offset falls outside the data area.
			offset += preHeader.headerLength;
			if (offset > fs.Length || offset < preHeader.headerLength)
				return false;
			
			if ((offset - preHeader.headerLength) % Data.RecordLength != 0)
				throw new Exception();
			fs.Seek(offset, SeekOrigin.Begin);
			currentPosition = offset;
			currentData = null;
			return true;
		}
		
		/// <summary>
		/// Sucht rückwärts die Datei, in welcher timeStamp vorkommt, und öffnet sie.
		/// Setzt neues Archive und Pointer
		/// </summary>
		private bool SeekFile(DateTime timeStamp) {
			// The file list is reread each time, because new parts can show up while the stream is
			// open.
			RefreshArchiveUris();	// Verfügbare Dateiliste aktualisieren.
			bool ret = false;
			// Alle Archive rückwärts durchgehen und prüfen, in welchem der Zeitpunkt liegt.
			for (int i = archiveUris.Length - 1; i >= 0; i--) {
				// Start- und Endzeitpunkt des nächsten Archives ermitteln.
				DateTime start, end;
				bool isValid = false;
				// Only the active file has a name as long as the base name; every other part has
				// its times added to the name.
				if (archiveUris[i].Length == archiveUri.Length) {
					GetDateTimeFromFileData(archiveUris[i], out start, out end);
				} else {
					GetDateTimeFromFileName(archiveUris[i], out start, out end);
				}
				// A part without a time range holds no complete record, so the search moves on to
				// older parts.
				if (start == default(DateTime) && end == default(DateTime))
					continue;
				// Check, ob die Zeitspanne passt
				if (start <= timeStamp && end >= timeStamp) {
					isValid = true;
				} else if (end < timeStamp) {
					// Wenn es die letzte Datei im Archiv ist.
					if (i == archiveUris.Length - 1)
						return false;
					// The time falls in the gap after file i, so the next newer file is opened
					// instead.
					i++;
					isValid = true;
				} else if (i == 0 && start > timeStamp) {
					isValid = true;
				}
				// Wenn die Zeitspanne passt, die Datei öffnen.
				if (isValid) {
					// A part that fails to open is logged and skipped, and the next newer part is
					// tried.
					for (int j = i; j < archiveUris.Length; j++) {
						try {
							ChangeFile(archiveUris[j]);
							ret = true;
						} catch (Exception ex) {
							GaldaTiaInterface.CurrentInstance.Log(String.Format("Failed to load archive part '{0}': {1}", archiveUris[j], ex.Message), LogLevel.ERROR);
							continue;
						}
						break;
					}
					return ret;
				}
			}
			return false;
		}
		
		/// <summary>
		/// Wechselt die Datei
		/// </summary>
		void ChangeFile(string archiveUri) {
			lock (fsLock) {
				// Shares write and delete so the recording process can keep writing to or removing
				// the file.
				FileStream newFs = new FileStream(archiveUri, FileMode.Open, FileAccess.Read, FileShare.Read | FileShare.Write | FileShare.Delete);
				// The old reader and stream are closed before the new ones replace them, inside
				// the lock, so no read can see a half-changed state.
				br.Close();
				fs.Close();
				fs.Dispose();
				fs = newFs;
				br = new BinaryReader(fs);
				// The pre-header is read again because each file carries its own header length.
				RefreshPreHeader();
				fs.Position = preHeader.headerLength;
				SetStartEnd();
				currentPosition = fs.Position;
				currentData = null;
			}
		}
		
		/// <summary>
		/// Liest Start- und Endzeitpunkt der als archiveUri angegebenen Datei aus.
		/// </summary>
		void GetDateTimeFromFileData(string fileName, out DateTime start, out DateTime end) {
			using (FileStream fi = new FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.Read | FileShare.Write | FileShare.Delete)) {
				using (BinaryReader bi = new BinaryReader(fi)) {
					if (fi.Length < ARCHIVE_HEADER_LENGTH + Data.RecordLength) {
						end = start = default(DateTime);
						return;
					}
					fi.Position = ARCHIVE_HEADER_LENGTH + 2;		// Der erste Datensatz enthält schon Daten, wiel die Datei teilung aufgrund der Zeitspanne im Dateinamen funktioniert.
					start = DateTime.FromBinary(bi.ReadInt64()).ToLocalTime();
					fi.Position = fi.Length - Data.RecordLength - (fi.Length - ARCHIVE_HEADER_LENGTH) % Data.RecordLength + 2;
					end = DateTime.FromBinary(bi.ReadInt64()).ToLocalTime();
				}
			}
		}
		
		/// <summary>
		/// Liest in den Dateinamen im Format USER_2008-09-29 15.51.48_2008-09-30 12.02.31.gdf
		/// die Start- und Endzeitpunkt ein.
		/// </summary>
		void GetDateTimeFromFileName(string fileName, out DateTime start, out DateTime end) {
			// archiveUri.Length - 3 enspricht dem Index des ersten Zeichens im Time Layer des Dateinamens.
			string temp = fileName.Substring(archiveUri.Length - 3, fileName.Length - archiveUri.Length - 1);
			// Wenn die Endzeit im Dateinahmen steht, das .gdf entfernen
			if (temp.Length > FILE_DATETIME_FORMAT.Length * 2 + 1)
				temp = temp.Substring(0, temp.Length - 4);
			try {
				start = DateTime.ParseExact(temp.Split('_')[0], FILE_DATETIME_FORMAT, null).ToLocalTime();
				end = DateTime.ParseExact(temp.Split('_')[1], FILE_DATETIME_FORMAT, null).ToLocalTime();
			} catch(Exception) {
				end = start = default(DateTime);
			}
		}
		
		/// <summary>
		/// Prüft, ob die aktuelle Datei oder das Archive einen Datensatz enthält
		/// </summary>
		/// <returns>true, wenn ein Datensatz vorkommt, ansonten false</returns>
		private bool CheckForData() {
			RefreshArchiveUris();
			for (int i = 0; i < archiveUris.Length; i++) {
				if (new FileInfo(archiveUris[i]).Length >= preHeader.headerLength + Data.RecordLength)
					return true;
			}
			return false;
		}
		
		/// <summary>
		/// Erstellt ein Array mit allen verfügbaren Dateien in diesem Archive
		/// </summary>
		void RefreshArchiveUris() {
			// Finds every part of the archive by inserting a wildcard before the extension of the
			// base name.
			string[] arch = Directory.GetFiles(Path.GetDirectoryName(archiveUri), Path.GetFileName(archiveUri).Replace(".gdf", "*.gdf"));
			// Das Array so umsortieren, dass die neuesten Daten am Schluss kommen.
			Array.Sort(arch);
			// Die aktive Datei am Schluss einreihen.
			if (string.Equals(arch[0], archiveUri, StringComparison.OrdinalIgnoreCase)) {
				for (int i = 0; i < arch.Length - 1; i++)
					arch[i] = arch[i + 1];
				arch[arch.Length - 1] = archiveUri;
			}
			archiveUris = arch;
		}
		
		/// <summary>
		/// Wechselt zum vorigen Datensatz im Stream.
		/// </summary>
		public override bool MovePrevious() {
			lock (fsLock) {
				if (currentPosition == preHeader.headerLength)		// Wenn der Stream bereits bei Datensatz 0 ist.
					return false;
				
				currentPosition -= Data.RecordLength;
				fs.Seek(currentPosition, SeekOrigin.Begin);
				currentData = null;
				return true;
			}
		}
		
		/// <summary>
		/// Wechselt zum nächsten Datensatz im Stream.
		/// </summary>
		public override bool MoveNext() {
			lock (fsLock) {
				// Der Datensatz wurde noch nicht gelesen.
				if (currentData == null)
					fs.Seek(currentPosition + Data.RecordLength, SeekOrigin.Begin);
				
				// The current record is the last complete one, so the next record is read from the
				// next file.
				if (currentPosition > fs.Length - 2 * Data.RecordLength) {	// Wenn das Ende des Files beinahe erreicht ist? -> Nächste Datei laden.
					if (!ChangeToNextFile())
						return false;
					currentPosition = fs.Position;
					currentData = null;
					return true;
				} else {
					currentPosition += Data.RecordLength;
					currentData = null;
					return true;
				}
			}
		}
		
		/// <summary>
		/// Moves to the next newer part that holds at least one record.
		/// </summary>
		bool ChangeToNextFile() {
			string fileName = fs.Name;
			// Wenn die aktive Datei geöffnet ist.
			if (string.Equals(fileName, archiveUri, StringComparison.OrdinalIgnoreCase)) {
				// Nach einer neueren Datei nach dem aktuellen Datensatz suchen.
				if (currentData != null && SeekFile(currentData.timeStamp.AddSeconds(1)))
					return true;
				else
					return false;
			} else {
				RefreshArchiveUris();
				for (int i = 0; i < archiveUris.Length; i++) {
					if (string.Equals(fileName, archiveUris[i], StringComparison.OrdinalIgnoreCase)) {
						// Die nächste Datei mit Daten öffnen.
						for (int j = i + 1; j < archiveUris.Length; j++) {
							try {
								ChangeFile(archiveUris[j]);
								if (fs.Length >= preHeader.headerLength + Data.RecordLength)
									return true;
							} catch (Exception ex) {
								GaldaTiaInterface.CurrentInstance.Log(String.Format("Failed to load archive part '{0}': {1}", archiveUris[j], ex.Message), LogLevel.ERROR);
								continue;
							}
						}
						return false;
					}
				}
				return false;
			}
		}
	}
}
