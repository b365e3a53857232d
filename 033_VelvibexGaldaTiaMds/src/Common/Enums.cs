using System;

namespace Velvibex.GaldaTia.Mds.Common
{
    /// <summary>
    /// Rights of the logged-in user in the measurement modules, one bit each, in the order of the runtime's rights
    /// list: MeasurementView (034: LOGIN..OPEN_LAYOUT), its charts (033: PostpChange..., Admin) and the settings
    /// dialog (030: CanRead). The modules mask the module rights to as many bits as this enum has names.
    /// </summary>
    [Flags]
    public enum Rights : uint
    {
        LOGIN = 1,
        CLOSE = 2,
        SELECT_CHANNEL = 4,
        WRITE_LAYOUT = 8,
        OPEN_LAYOUT = 16,
        PostpChangeZoom = 32,
        PostpChangeViewSettings = 64,
        PostpChangeChartProperties = 128,
        PostpChangeTChartProperties = 256,
        Admin = 512,
        CanRead = 1024,
    }

    /// <summary>The tool strips of a chart, as stored in the layout.</summary>
    public enum ToolStripType
    {
        Custom,
        DateTime,
        TimeSpan,
        Zoom,
        Navigate,
        Settings,
    }

    /// <summary>The panel of the chart's ToolStripContainer that holds a tool strip.</summary>
    public enum ToolStripPanelType
    {
        Top,
        Bottom,
        Left,
        Right,
    }

    /// <summary>Side of the chart on which new value axes are placed.</summary>
    public enum AxesPosition
    {
        Left,
        Right,
    }

    /// <summary>Window frame of MeasurementView, in the order of the settings dialog's list.</summary>
    public enum FrameType
    {
        NoFrame,
        ThickFrame,
        ThinFrame,
    }

    /// <summary>Which layout MeasurementView opens at start, in the order of the settings dialog's list.</summary>
    public enum LoadConfigType
    {
        None,
        LastSaved,
        LoadConfigUri,
    }
}
