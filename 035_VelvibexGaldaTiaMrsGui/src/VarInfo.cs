/*
 * Holds a variable's name, value type and refresh interval, fixed at construction. ToString
 * returns only the name, which is the text controls show for the object.
 */
using System;

namespace Velvibex.GaldaTia.Mrs.Gui
{
    class VarInfo
    {
        internal string Name { get; private set; }
        internal int RefreshTime { get; private set; }
        internal Type Type { get; private set; }

        internal VarInfo(string name, Type type, int refreshTime)
        {
            this.Name = name;
            this.Type = type;
            this.RefreshTime = refreshTime;
        }

        public override string ToString()
        {
            return this.Name;
        }
    }
}
