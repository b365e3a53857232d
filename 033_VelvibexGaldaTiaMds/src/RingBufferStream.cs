using System;
using System.IO;
using Velvibex.GaldaTia.Ms.Common;
using Velvibex.GaldaTia.Mds;
using Common = Velvibex.GaldaTia.Mds.Common;

namespace Velvibex.GaldaTia.Mds {
	/// <summary>
	/// Reads a ring buffer file whose oldest record sits at a pointer kept in the pre-header, so
	/// positions wrap from the file end back to the first record after the header.
	/// </summary>
	internal class RingBufferStream : ArchiveStreamBase {
		FileChangedListener fcl;
		/// <summary>
		/// Zeiger auf den ältesten Datensatz.
		/// </summary>
		long pointer;
		/// <summary>
		/// Position im Stream.
		/// </summary>
		long currentPosition;
		/// <summary>
		/// Wird true gesetzt, während der Zeiger aktualisiert wird.
		/// </summary>
		volatile bool updatingPointer = false;
		/// <summary>
		/// Lock-Object
		/// </summary>
		readonly object updateLock = new object();
		/// <summary>
		/// Stays true when the listener is passed in from outside, so Dispose only disposes a
		/// listener this stream created itself.
		/// </summary>
		bool sharedFileChangedListener = true;
		
		private RingBufferStream() { }
		
		internal RingBufferStream(string archiveUri, short[] filter)
			: this(archiveUri, filter, new FileChangedListener(archiveUri)) {
			// The listener was created by the other constructor, so this stream owns it and must
			// dispose it.
			sharedFileChangedListener = false;
		}
		
		internal RingBufferStream(string archiveUri, short[] filter, FileChangedListener fcl)
			: base(archiveUri, filter) {
			this.fcl = fcl;
			// The pointer must be read before any seek, because every record offset is taken
			// relative to it.
			RefreshPointer();
			this.fcl.FileChanged += new EventHandler(fcl_FileChanged);
		}

		void fcl_FileChanged(object sender, EventArgs e) {
			// A change event arriving during a refresh is dropped rather than queued; the refresh
			// in progress already rereads the pointer.
			if (updatingPointer)
				return;
			try {
				updatingPointer = true;
				lock(fsLock)
					RefreshPointer();
			} finally {
				updatingPointer = false;
			}
		}
		
		/// <summary>
		/// Aktualisiert den internen Zeiger auf den ältesten Datensatz.
		/// </summary>
		private void RefreshPointer() {
			// The caller's position is restored afterwards, so a refresh does not move the current
			// record.
			long tPos = fs.Position;
			byte[] pointerText = new byte[20];
			fs.Seek(0, SeekOrigin.Begin);
			// Skip the pre-header up to the fourth space character.
			for (int i = 0; i < 4; ) {
				int b = fs.ReadByte();
				if (b == 32)
					++i;
				// Gives up after 100 bytes if four spaces have not turned up, so a file of the
				// wrong kind fails instead of being read to its end.
				if (fs.Position > 100 || b < 0)
					throw new ArgumentException("The provided URI points to a file that has no valid pre-header", "archiveUri");
			}
			// Read current pointer
			fs.Read(pointerText, 0, pointerText.Length);
			fs.Seek(tPos, SeekOrigin.Begin);
			// The 20 bytes after the fourth space hold the pointer as decimal text padded with
			// whitespace, which TrimEnd(null) removes before parsing.
			pointer = Int64.Parse(System.Text.Encoding.UTF8.GetString(pointerText).TrimEnd(null));
		}
		
		/// <summary>
		/// Setzt den internen Zeiger und die Variable currentPosition auf die
		/// angegebene Position im  FileStream.
		/// NUR INNERHALB VON "lock" VERWENDEN!
		/// </summary>
		private bool InternalSeek(long offset) {
			// Offsets are counted from the oldest record, so offset 0 is always the record at the
			// pointer.
			offset += pointer;
			// Hinter dem Dateiende am Anfang der Daten nach dem Header fortsetzen.
			long dataEnd = fs.Length - (fs.Length - preHeader.headerLength) % Data.RecordLength;
			if (offset >= dataEnd) {
				// Wraps past the end. For example, with full records ending at 1000, header 100 and offset 1040,
				// the position becomes 140; reaching the pointer again means all records have been
				// passed.
				offset = preHeader.headerLength + (offset - dataEnd);
				if (offset >= pointer)
					return false;
			}
			
			// Every position must fall on a record boundary after the header.
			if ((offset - preHeader.headerLength) % Data.RecordLength != 0)
				throw new Exception();
			fs.Seek(offset, SeekOrigin.Begin);
			currentPosition = offset;
			currentData = null;
			return true;
		}

		public override bool Request(DateTime from, DateTime to) {
			lock (fsLock) {
				currentRequestParameters = new CurrentHdRequestParameters(from, to);
				if (fs.Length < preHeader.headerLength + Data.RecordLength)
					return false;
				// Record count across the whole data area; a partial record at the end is not
				// counted.
				long num = (fs.Length - preHeader.headerLength) / Data.RecordLength;
				long min = 0;
				long max = num - 1;
				while (min <= max) {
					long mid = (min + max) / 2;
					// mid is a logical index from the oldest record, so this binary search runs in
					// time order even though the physical order wraps.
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
		}
		
		/// <summary>
		/// Wechselt zum vorigen Datensatz im Stream.
		/// </summary>
		public override bool MovePrevious() {
			lock (fsLock) {
				// The second case stops at the first physical record when the pointer lies in the
				// partial tail, since no valid record comes before it then.
				if (currentPosition == pointer ||										// Wenn der Stream bereits beim ältesten Datensatz ist.
					(pointer > fs.Length - Data.RecordLength && currentPosition == preHeader.headerLength))	// Wenn der Stream beim jüngsten Datensatz ist und die 
					return false;														// Ringbufferstruktur nicht eingehalten wird.
				
				currentPosition -= Data.RecordLength;
				// Vor dem Anfang der Daten: zum letzten vollständigen Datensatz
				// am Dateiende springen.
				if (currentPosition < preHeader.headerLength)
					currentPosition = fs.Length - Data.RecordLength - (fs.Length - preHeader.headerLength) % Data.RecordLength;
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
				
				// The record just before the pointer is the newest, so there is nothing after it.
				if (currentPosition == pointer - Data.RecordLength)
					return false;
				
				currentPosition += Data.RecordLength;
				// Wenn das Ende des Files beinahe erreicht ist. -> Wieder zum Anfang anhängen
				if (currentPosition > fs.Length - Data.RecordLength) {
					// Bei einem Ringbuffer, der noch nie beschrieben wurde ist pointer = headerLength.
					if (pointer == preHeader.headerLength)
						return false;
					// Wraps to the first record after the header once the next full record would
					// run past the end.
					currentPosition = preHeader.headerLength;
					fs.Seek(currentPosition, SeekOrigin.Begin);
				}
				currentData = null;
				return true;
			}
		}

		public override void Dispose() {
			// Unsubscribes even from a shared listener, which would otherwise keep this stream
			// alive and keep calling it.
			fcl.FileChanged -= new EventHandler(fcl_FileChanged);
			if (!sharedFileChangedListener)
				fcl.Dispose();
			base.Dispose();
		}
	}
}
