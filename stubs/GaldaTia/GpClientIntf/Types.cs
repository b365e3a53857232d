// Stand-in for the SCADA runtime's client API: the host's enums, under every spelling that the built modules use
// (010, 017, 023, 033, 034, 036). The stand-in acts on these bits: ItemMode.SubOnChange (1) subscribes an item
// to its variable's changes; any other non-zero mode registers it for writing. ItemState tells what the runtime
// reported for the item.
using System;

namespace Velvibex.GaldaTia.Types
{
    [Flags]
    public enum ItemMode
    {
        None = 0,
        NosubOnChange = 0,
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
