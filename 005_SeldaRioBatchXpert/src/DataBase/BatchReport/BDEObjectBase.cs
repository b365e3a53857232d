/*
 * Base for report objects that each wrap one DataRow. Each object also holds the BDE used for
 * further queries and a typed parent. The BDE and the parent are created on first read when none
 * was supplied.
 */
using System.Data;
using System.Data.SqlClient;
using System.ComponentModel;
using System.Runtime.InteropServices;

namespace SeldaRio.BatchXpert.DataBase.BatchReport
{
    [ComVisible(false)]
    public abstract class BDEObjectBase<ParentType> where ParentType : class
    {
        private DataRow _Data;
        private BDE _BDE;
        private ParentType _Parent;

        [Browsable(false)]
        public BDE BDE
        {
            get
            {
                // With no BDE given, the first read builds a new default BDE and keeps it for all
                // later reads.
                if (_BDE == null)
                    _BDE = new BDE();
                return _BDE;
            }
            set { _BDE = value; }
        }
        [Browsable(false)]
        public DataRow Data
        {
            get { return _Data; }
        }
        [Browsable(false)]
        public virtual ParentType Parent
        {
            get
            {
                // A null parent, such as the one Batch.GetBatch passes, is built once by the
                // subclass and then cached.
                if (_Parent == null)
                    _Parent = CreatNewParent();
                return _Parent;
            }
        }
        /// <summary>
        /// Subclasses state how to build a parent when the object was created without one.
        /// </summary>
        protected abstract ParentType CreatNewParent();
        internal BDEObjectBase(DataRow Data, BDE BDE, ParentType Parent)
        {
            _Data = Data;
            _BDE = BDE;
            _Parent = Parent;
        }
    }
}
