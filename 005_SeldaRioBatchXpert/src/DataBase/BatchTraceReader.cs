/*
 * Hands out BatchTracing objects for batches, keeping one static instance shared by every reader.
 * A new tracing is built only when none exists yet or the requested batch has a different Prid.
 */
using SeldaRio.BatchXpert.DataBase.BatchReport;
using SeldaRio.BatchXpert.DataBase.BatchTrace;
using System;
using System.Runtime.InteropServices;
namespace SeldaRio.BatchXpert.DataBase
{
	[ComVisible(true)]
	public class BatchTraceReader
	{
		[System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
		private BatchTraceSettings _Settings;
		/// <summary>
		/// Static, so a reader with other Settings gets the cached tracing whenever the Prid
		/// matches.
		/// </summary>
		private static BatchTracing CachedBatchTrace = null;
		public BatchTraceSettings Settings
		{
			get
			{
				return this._Settings;
			}
			set
			{
				this._Settings = value;
			}
		}
		public BatchTraceReader()
		{
			this.Settings = new BatchTraceSettings();
		}
		public BatchTracing GetBatchTraceForBatch(Batch batch)
		{
			// Null is rejected before the cache is checked.
			if (batch == null)
			{
				throw new ArgumentNullException("batch");
			}
			if (CachedBatchTrace == null)
			{
				CachedBatchTrace = new BatchTracing(batch, this.Settings);
			}
			else
			{
				if (CachedBatchTrace.SelectedBatch.Prid != batch.Prid)
				{
					CachedBatchTrace = new BatchTracing(batch, this.Settings);
				}
			}
			return CachedBatchTrace;
		}
	}
}
