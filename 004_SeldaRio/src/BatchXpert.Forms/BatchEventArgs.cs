using System;
using SeldaRio.BatchXpert.DataBase.BatchReport;

namespace SeldaRio.BatchXpert.Forms
{
    /// <summary>Names the batch that a view asks to be shown.</summary>
    public class BatchEventArgs : EventArgs
    {
        public BatchEventArgs(Batch batch)
        {
            Batch = batch;
        }

        public Batch Batch { get; }
    }
}
