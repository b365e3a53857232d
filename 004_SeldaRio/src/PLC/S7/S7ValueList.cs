using System.Collections.Generic;

namespace SeldaRio.PLC.S7
{
    /// <summary>Values read together by S7Connection.LoadValueList.</summary>
    public class S7ValueList : List<S7Value>
    {
    }
}
