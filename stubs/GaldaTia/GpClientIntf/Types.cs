// Stand-in for the SCADA runtime's client API: the host's enums, under every spelling that the built modules use
// (010, 017, 023, 030, 033, 034, 035, 036; the unbuilt copies 029 and 031 spell some differently). The stand-in
// acts on one ItemMode bit: SubOnChange (1) subscribes an item to its variable's changes; any other non-zero mode
// only registers it. ItemState tells what the runtime reported for the item.
using System;

namespace Velvibex.GaldaTia.Types
{
    [Flags]
    public enum ItemMode
    {
        None = 0,
        NosubOnChange = 0,
        Off = 0,
        SubOnChange = 1,
        OnChange = 1,
        Write = 2,
        Update = 3,
        WantOnChange = 4,
        ReadAdvise = 5,
        NotifyAll = 5,
        PERIODIC = 9,
        Exec = 18,
        All = 31,
    }

    [Flags]
    public enum ItemState
    {
        NoValue = 0,
        /// <summary>Registered with the runtime: writes reach the variable.</summary>
        Wom = 2,
        ContainsValue = 4,
        DataValid = 4,
        /// <summary>Subscribed: changes of the variable arrive as OnValue.</summary>
        OnChange = 8,
        Invalid = 32,
        BadNotConnected = 96,
    }

    public enum ItemGroupMode
    {
        Variables = 0,
        AskForItems = 1,
        TransmitOnChange = 2,
    }

    /// <summary>Log level of ApplicationIntf.Log (034).</summary>
    public enum MessageLevel
    {
        Error = 17,
    }
}

namespace Velvibex.GaldaTia.Tools
{
    /// <summary>Log level of ApplicationIntf.Log (033).</summary>
    public enum GpMessageLevels
    {
        Error = 17,
    }
}

namespace Velvibex.CommonTypes
{
    // 033 imports this namespace and uses nothing from it; this type only makes the namespace exist.
    internal static class NamespaceMarker { }
}
