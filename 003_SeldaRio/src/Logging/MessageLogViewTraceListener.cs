using System;
using System.Diagnostics;
using VB = Microsoft.VisualBasic;

namespace SeldaRio.Logging
{
    /// <summary>
    /// Trace Listener for the MessageLogView control in the SeldaRio.Forms namespace. Enables use of the Trace and Debug classes in combinnation with the LogManager and the MessageLogView control.
    /// an example would be
    /// 'Create LogManager Instance
    /// Dim LogManager as SeldaRio.LogManager = LogManager.GetInstance()
    /// 'Create MessageLogViewTraceListener, for displaying debug outpout in MesageLogView
    /// Debug.Listeners.Add(new MessageLogViewTraceListener(MyMessageLogView));
    /// 'Setting the Log level
    /// LogManager.LoggingLevel = LogManager.LoggingLevel.Debug
    /// LogManager.AddLoggingTarget( new MessageLogViewLoggingTarget(MyMessageLogView) });
    /// 'Setting the Log level
    /// MessageLogViewLoggingTarget.LogLevel = LogManager.LoggingLevel.Debug
    /// 'Logging some sample messages
    /// LogManager.Debug("Debug Messages dont show up here")
    /// LogManager.Info("Info")
    /// LogManager.Warning("Warning is more important then info")
    /// LogManager.Error("Error is more important then warning")
    /// LogManager.Critical("Critical is most important")
    /// </summary>
    public class MessageLogViewTraceListener : TraceListener
    {
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private LogManager.LoggingLevel _LogLevel;

        /// <summary>
        /// The maimum Level of Log Events shown in the Log view. Default is Debug. Change this to Critical to event output and change to Debug to show all events
        /// </summary>
        public LogManager.LoggingLevel LogLevel
        {
            get
            {
                return _LogLevel;
            }
            set
            {
                _LogLevel = value;
            }
        }

        private SeldaRio.Forms.MessageLogView _MessageView;

        /// <summary>
        /// The view is called outside the try block for every message that passes the filter, so it
        /// must be set before any trace output arrives.
        /// </summary>
        public MessageLogViewTraceListener(SeldaRio.Forms.MessageLogView messageLogView)
        {
            LogLevel = LogManager.LoggingLevel.Debug;

            _MessageView = messageLogView;
        }



        /// <summary>
        /// Overrides TraceListener Write method, appends messages to text
        /// </summary>
        /// <param name="message"></param>
        public override void Write(string message)
        {
            // Write and WriteLine both go through Parse without buffering, so each call becomes
            // one separate event.
            Parse(message);
        }


        /// <summary>
        /// Overrides TraceListener WriteLine method, appends messages to text and new line character
        /// </summary>
        /// <param name="message"></param>
        public override void WriteLine(string message)
        {
            Parse(message);
        }


        private void Parse(string message)
        {
            SeldaRio.Forms.MessageLogViewEvent Event = null;

            try
            {
                LogMessage Message = new LogMessage(message);

                SeldaRio.Forms.MessageLogViewEvent.EnumEventType EventType;
                // The level name is compared in lower case, so the match does not depend on how
                // LogManager.LoggingLevel spells its members. Critical is shown as Error, because
                // the view has no separate critical type. Any other level falls back to Info.
                switch (Message.LoggingLevel.ToString().ToLower())
                {
                    case "debug":
                        EventType = SeldaRio.Forms.MessageLogViewEvent.EnumEventType.Debug;
                        break;
                    case "info":
                        EventType = SeldaRio.Forms.MessageLogViewEvent.EnumEventType.Info;
                        break;
                    case "warning":
                        EventType = SeldaRio.Forms.MessageLogViewEvent.EnumEventType.Warning;
                        break;
                    case "error":
                        EventType = SeldaRio.Forms.MessageLogViewEvent.EnumEventType.Error;
                        break;
                    case "critical":
                        EventType = SeldaRio.Forms.MessageLogViewEvent.EnumEventType.Error;
                        break;
                    default:
                        EventType = SeldaRio.Forms.MessageLogViewEvent.EnumEventType.Info;
                        break;
                }

                // The filter compares the raw integer values of EnumEventType and
                // LogManager.LoggingLevel, so both enums must order their levels the same way,
                // from least to most important. Events below LogLevel return here and never reach
                // the view.
                if ((int)EventType < (int)LogLevel)
                {
                    return;
                }

                Event = new SeldaRio.Forms.MessageLogViewEvent(Message.Message, EventType, Message.Time);

                Event.SubItems.Add(Message.Category);

            }
            catch (Exception)
            {
                // If the text cannot be turned into a LogMessage or an event, it is still shown as
                // plain Info. This path skips the LogLevel filter, so such text appears even when
                // LogLevel is Critical.
                Event = new SeldaRio.Forms.MessageLogViewEvent(message, SeldaRio.Forms.MessageLogViewEvent.EnumEventType.Info);
            }
            // Both paths keep the unparsed trace text in Tag.
            Event.Tag = message;

            _MessageView.LogMessage(Event);
        }
    }
}
