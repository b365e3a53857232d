/*
 * Wraps one DataRow that describes a material transfer between batches, and exposes its columns as
 * typed, read-only properties. The source and destination batches are either handed in by the
 * caller or loaded by PRID through Batch.GetBatch on first access, then cached in private fields.
 * A PRID of 0 means there is no batch on that side. Localized names pick a column suffix from
 * BDE.LanguageID. CreatNewParent builds a BatchTracing rooted at whichever batch exists, and
 * ToString and ToDetailString format the values for display.
 */
using System;
using System.Runtime.InteropServices;
using SeldaRio.BatchXpert.DataBase.BatchReport;
using Microsoft.VisualBasic.CompilerServices;
using System.Data;

namespace SeldaRio.BatchXpert.DataBase.BatchTrace
{
    [ComVisible(true)]
    public class BatchTransfer : BDEObjectBase<BatchTracing>
    {
        /// <summary>
        /// Members map to the numeric STATUS column: BeginTransfer is 0 and EndTransfer implicitly
        /// 1.
        /// </summary>
        public enum BatchTransferStatus
        {
            BeginTransfer = 0,
            EndTransfer
        }

        /// <summary>
        /// Members map to the numeric TRANSFER_TYPE column: RawMaterial 0, Product 1, SideProduct
        /// 2.
        /// </summary>
        public enum BatchTransferType
        {
            RawMaterial = 0,
            Product,
            SideProduct
        }

        /// <summary>
        /// Caches for the batch objects. They stay null until supplied by the constructor or loaded
        /// lazily by the matching getter.
        /// </summary>
        private Batch _SourceBatch = null;
        private Batch _DestinationBatch = null;

        /// <summary>
        /// Callers that already hold the batch objects pass them here, so the getters need no
        /// GetBatch lookup for them.
        /// </summary>
        public BatchTransfer(DataRow data, BDE BDE, BatchTracing Parent, Batch SourceBatch, Batch DestinationBatch)
            : base(data, BDE, Parent)
        {
            this._SourceBatch = SourceBatch;
            this._DestinationBatch = DestinationBatch;
        }

        /// <summary>
        /// Both caches start null, so SourceBatch and DestinationBatch load their batches on first
        /// access.
        /// </summary>
        public BatchTransfer(DataRow data, BDE BDE, BatchTracing Parent) : base(data, BDE, Parent)
        {
            this._SourceBatch = null;
            this._DestinationBatch = null;
        }

        public int TelegramNo
        {
            get
            {
                return Conversions.ToInteger(Data["TELEGR_NO"]);
            }
        }

        public DateTime StartTime
        {
            get
            {
                return Conversions.ToDate(Data["TIME_ID_START"]);
            }
        }

        public DateTime EndTime
        {
            get
            {
                return Conversions.ToDate(Data["TIME_ID_END"]);
            }
        }

        public int TransferID
        {
            get
            {
                return Conversions.ToInteger(Data["TRANSFER_ID"]);
            }
        }

        public BatchTransferStatus Status
        {
            get
            {
                // The column value goes through int and string and back through Enum.Parse. A
                // STATUS of 1 yields EndTransfer. A number with no member, such as 7, still parses
                // and comes back as (BatchTransferStatus)7 without throwing.
                return (BatchTransferStatus)Conversions.ToInteger(Enum.Parse(typeof(BatchTransferStatus), Conversions.ToString(Conversions.ToInteger(Data["STATUS"]))));
            }
        }

        public BatchTransferType TransferType
        {
            get
            {
                // Uses the same numeric round trip as Status, so a TRANSFER_TYPE of 2 gives
                // SideProduct.
                return (BatchTransferType)Conversions.ToInteger(Enum.Parse(typeof(BatchTransferType), Conversions.ToString(Conversions.ToInteger(Data["TRANSFER_TYPE"]))));
            }
        }

        public Batch SourceBatch
        {
            get
            {
                // A SOURCE_PRID of 0 returns null before the cache is read, even if a batch was
                // passed to the constructor.
                if (Operators.ConditionalCompareObjectEqual(Data["SOURCE_PRID"], 0, false))
                {
                    return null;
                }
                else
                {
                    // Only a non-null cache is reused. If GetBatch returns null, the lookup
                    // repeats on the next access.
                    if (object.ReferenceEquals(_SourceBatch, null))
                    {
                        _SourceBatch = Batch.GetBatch(BDE, Conversions.ToInteger(Data["SOURCE_PRID"]));
                    }
                    return _SourceBatch;
                }
            }
        }

        public int SourcePRID
        {
            get
            {
                return Conversions.ToInteger(Data["SOURCE_PRID"]);
            }
        }

        public float SourceStartID
        {
            get
            {
                return Conversions.ToSingle(Data["SOURCE_START_ID"]);
            }
        }

        public float SourceEndID
        {
            get
            {
                return Conversions.ToSingle(Data["SOURCE_End_ID"]);
            }
        }

        public Batch DestinationBatch
        {
            get
            {
                if (Operators.ConditionalCompareObjectEqual(Data["DEST_PRID"], 0, false))
                {
                    return null;
                }
                else
                {
                    // Mirrors SourceBatch: the DEST_PRID batch is loaded once and then served from
                    // _DestinationBatch.
                    if (object.ReferenceEquals(_DestinationBatch, null))
                    {
                        _DestinationBatch = Batch.GetBatch(BDE, Conversions.ToInteger(Data["DEST_PRID"]));
                    }
                    return _DestinationBatch;
                }
            }
        }

        public int DestinationPRID
        {
            get
            {
                return Conversions.ToInteger(Data["DEST_PRID"]);
            }
        }

        public float DestinationStartID
        {
            get
            {
                return Conversions.ToSingle(Data["DEST_START_ID"]);
            }
        }

        public float DestinationEndID
        {
            get
            {
                return Conversions.ToSingle(Data["DEST_End_ID"]);
            }
        }

        public string MaterialName
        {
            get
            {
                // Lang1 reads the _1 column and Lang2 the _2 column. Any other language ID falls
                // back to the _0 column.
                switch (BDE.LanguageID)
                {
                    case EnumLanguageID.Lang1:
                        return Conversions.ToString(Data["MATERIAL_TEXT_1"]);
                    case EnumLanguageID.Lang2:
                        return Conversions.ToString(Data["MATERIAL_TEXT_2"]);
                    default:
                        return Conversions.ToString(Data["MATERIAL_TEXT_0"]);
                }
            }
        }

        public string MaterialTypeName
        {
            get
            {
                switch (BDE.LanguageID)
                {
                    case EnumLanguageID.Lang1:
                        return Conversions.ToString(Data["MATERIAL_TYPE_TEXT_1"]);
                    case EnumLanguageID.Lang2:
                        return Conversions.ToString(Data["MATERIAL_TYPE_TEXT_2"]);
                    default:
                        return Conversions.ToString(Data["MATERIAL_TYPE_TEXT_0"]);
                }
            }
        }

        public string BaseMaterialName
        {
            get
            {
                switch (BDE.LanguageID)
                {
                    case EnumLanguageID.Lang1:
                        return Conversions.ToString(Data["MATERIAL_BASIC_TEXT_1"]);
                    case EnumLanguageID.Lang2:
                        return Conversions.ToString(Data["MATERIAL_BASIC_TEXT_2"]);
                    default:
                        return Conversions.ToString(Data["MATERIAL_BASIC_TEXT_0"]);
                }
            }
        }

        public float Value
        {
            get
            {
                return Conversions.ToSingle(Data["VAL"]);
            }
        }

        public float Share
        {
            get
            {
                return Conversions.ToSingle(Data["SHARE"]);
            }
        }

        public string UnitOfMeasurement
        {
            get
            {
                // Rows whose table lacks an ENG_UNIT column report "kg". When the column exists,
                // its value is returned as is.
                if (Data.Table.Columns.Contains("ENG_UNIT"))
                {
                    return Conversions.ToString(Data["ENG_UNIT"]);
                }
                else
                {
                    return "kg";
                }
            }
        }

        protected override BatchTracing CreatNewParent()
        {
            // The source batch wins when both sides exist, and reading it may trigger its GetBatch
            // load. The result is null only when both PRIDs are 0.
            if (!((object)SourceBatch == null))
            {
                return new BatchTracing(SourceBatch);
            }
            else if (!((object)DestinationBatch == null))
            {
                return new BatchTracing(DestinationBatch);
            }
            else
            {
                return null;
            }
        }

        public override string ToString()
        {
            // For example, Value 12.5, ENG_UNIT "kg" and MaterialTypeName "Flour" give "12.5 kg of
            // Flour".
            return Conversions.ToString(Value) + " " + UnitOfMeasurement + " of " + MaterialTypeName;
        }

        public string ToDetailString()
        {
            // Builds these lines in order: the summary, the material name, the time range, the
            // transfer type, and then optional "from" and "to" lines for the batches that exist.
            var returnValue = new System.Text.StringBuilder();
            returnValue.AppendLine(ToString());
            returnValue.AppendLine(MaterialName);
            // AppendFormat adds no line break, so AppendLine is chained to end the time-range
            // line.
            returnValue.AppendFormat("{0} - {1}", StartTime.ToString(), EndTime.ToString()).AppendLine();
            returnValue.AppendLine(TransferType.ToString());
            if ((object)SourceBatch != null)
            {
                returnValue.Append("from ").AppendLine(SourceBatch.ToString());
            }
            if ((object)DestinationBatch != null)
            {
                returnValue.Append("to ").AppendLine(DestinationBatch.ToString());
            }
            // TrimEnd removes the line break left by the last AppendLine, so the text ends on
            // content.
            return returnValue.ToString().TrimEnd();
        }
    }
}
