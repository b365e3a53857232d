using System;
using System.Collections.Generic;
using SeldaRio.BatchXpert.PLC.ControlModules;
using SeldaRio.PLC.S7;

namespace SeldaRio.BatchXpert.PLC
{
    /// <summary>
    /// Reads the tags of control modules from their PLC, one module after the other.
    /// </summary>
    public class CMReader
    {
        public class ModuleLoadedEventArgs : EventArgs
        {
            private readonly int _ModuleNo;
            private readonly int _ModuleCount;

            public ModuleLoadedEventArgs(int ModuleNo, int ModuleCount)
            {
                _ModuleNo = ModuleNo;
                _ModuleCount = ModuleCount;
            }

            /// <summary>1 for the first module read.</summary>
            public int ModuleNo
            {
                get { return _ModuleNo; }
            }

            public int ModuleCount
            {
                get { return _ModuleCount; }
            }
        }

        private readonly BxPlcConnection _Connection;
        private volatile bool _CancelationPending;

        public event EventHandler<ModuleLoadedEventArgs> ModuleLoaded;

        public CMReader(BxPlcConnection Connection)
        {
            _Connection = Connection;
        }

        /// <summary>
        /// Reads every module; Cancel stops before the next module.
        /// </summary>
        public void ReadModules(IList<CMBase> Modules)
        {
            _CancelationPending = false;
            for (int i = 0; i < Modules.Count && !_CancelationPending; i++)
            {
                _Connection.LoadValueList(Modules[i].GetValueList());
                Modules[i].OnLoaded();
                EventHandler<ModuleLoadedEventArgs> handler = ModuleLoaded;
                if (handler != null)
                {
                    handler(this, new ModuleLoadedEventArgs(i + 1, Modules.Count));
                }
            }
        }

        /// <summary>
        /// Writes the parameter tags of every module that hold a value (the values last read) to the PLC.
        /// </summary>
        public void WriteModules(IList<CMBase> Modules)
        {
            foreach (CMBase module in Modules)
            {
                S7ValueList values = new S7ValueList();
                foreach (CMTag tag in module.Tags.Values)
                {
                    if (tag.TagType == CMTag.EnumTagType.ParameterTag && tag.Value != null)
                    {
                        values.Add(tag.S7Value);
                    }
                }
                _Connection.WriteValueList(values);
            }
        }

        public void Cancel()
        {
            _CancelationPending = true;
        }
    }
}
