/*
 * Holds five on/off flags, one per event type, and reports every change through PropertyChanged.
 * Each setter stores its value and then raises the event with the property's own name. The event
 * is raised even when the new value equals the old one. The type converter attribute lets a
 * property grid show an instance as an expandable set of these flags.
 */
using System;
using System.ComponentModel;
using Microsoft.VisualBasic.CompilerServices;
namespace SeldaRio.Forms
{
    [TypeConverter(typeof(ExpandableObjectConverter))]
    public class MessageLogViewFilter : INotifyPropertyChanged
    {
        private bool _InfoVisible;
        /// <summary>
        /// All five flags start true, so a new filter shows every event type.
        /// </summary>
        public MessageLogViewFilter()
        {
            _InfoVisible = true;
            _WarningVisible = true;
            _ErrorVisible = true;
            _DebugVisible = true;
            _SuccessVisible = true;
        }

        /// <summary>
        /// Backing delegate for PropertyChanged; the public accessors replace it as a whole rather
        /// than locking.
        /// </summary>
        private event PropertyChangedEventHandler PropertyChangedEvent;

        public event PropertyChangedEventHandler PropertyChanged
        {
            add
            {
                // Lock-free subscribe: build the combined delegate from the value just read, and
                // CompareExchange stores it only if the field still holds that value. If another
                // thread changed the field in between, the loop retries with the newer value, so
                // no concurrent subscription is lost.
                PropertyChangedEventHandler propertyChangedEventHandler = PropertyChangedEvent;
                PropertyChangedEventHandler propertyChangedEventHandler2;
                do
                {
                    propertyChangedEventHandler2 = propertyChangedEventHandler;
                    PropertyChangedEventHandler value2 = (PropertyChangedEventHandler)Delegate.Combine(propertyChangedEventHandler2, value);
                    propertyChangedEventHandler = System.Threading.Interlocked.CompareExchange(ref PropertyChangedEvent, value2, propertyChangedEventHandler2);
                }
                while (propertyChangedEventHandler != propertyChangedEventHandler2);
            }

            remove
            {
                // Same retry loop for unsubscribe; removing a handler that was never added leaves
                // the list as it was.
                PropertyChangedEventHandler propertyChangedEventHandler = PropertyChangedEvent;
                PropertyChangedEventHandler propertyChangedEventHandler2;
                do
                {
                    propertyChangedEventHandler2 = propertyChangedEventHandler;
                    PropertyChangedEventHandler value2 = (PropertyChangedEventHandler)Delegate.Remove(propertyChangedEventHandler2, value);
                    propertyChangedEventHandler = System.Threading.Interlocked.CompareExchange(ref PropertyChangedEvent, value2, propertyChangedEventHandler2);
                }
                while (propertyChangedEventHandler != propertyChangedEventHandler2);
            }
        }

        public bool InfoVisible
        {
            get
            {
                return _InfoVisible;
            }

            set
            {
                // The value is stored before notifying so a handler that reads the getter sees the
                // new value. Copying the delegate to a local before the null test keeps a handler
                // removed on another thread between test and call from causing a call on null.
                _InfoVisible = value;
                PropertyChangedEventHandler propertyChangedEvent = PropertyChangedEvent;
                if (propertyChangedEvent is object)
                {
                    // Listeners tell which flag changed by this string, so it must match the
                    // property name.
                    propertyChangedEvent(this, new PropertyChangedEventArgs("InfoVisible"));
                }
            }
        }

        private bool _WarningVisible;

        public bool WarningVisible
        {
            get
            {
                return _WarningVisible;
            }

            set
            {
                // Same store-then-notify pattern as InfoVisible, with no check for an unchanged
                // value.
                _WarningVisible = value;
                PropertyChangedEventHandler propertyChangedEvent = PropertyChangedEvent;
                if (propertyChangedEvent is object)
                {
                    propertyChangedEvent(this, new PropertyChangedEventArgs("WarningVisible"));
                }
            }
        }

        private bool _ErrorVisible;

        public bool ErrorVisible
        {
            get
            {
                return _ErrorVisible;
            }

            set
            {
                // Same store-then-notify pattern; raised on every assignment.
                _ErrorVisible = value;
                PropertyChangedEventHandler propertyChangedEvent = PropertyChangedEvent;
                if (propertyChangedEvent is object)
                {
                    propertyChangedEvent(this, new PropertyChangedEventArgs("ErrorVisible"));
                }
            }
        }

        private bool _DebugVisible;

        public bool DebugVisible
        {
            get
            {
                return _DebugVisible;
            }

            set
            {
                // Same store-then-notify pattern; raised on every assignment.
                _DebugVisible = value;
                PropertyChangedEventHandler propertyChangedEvent = PropertyChangedEvent;
                if (propertyChangedEvent is object)
                {
                    propertyChangedEvent(this, new PropertyChangedEventArgs("DebugVisible"));
                }
            }
        }

        private bool _SuccessVisible;

        public bool SuccessVisible
        {
            get
            {
                return _SuccessVisible;
            }

            set
            {
                // Same store-then-notify pattern; raised on every assignment.
                _SuccessVisible = value;
                PropertyChangedEventHandler propertyChangedEvent = PropertyChangedEvent;
                if (propertyChangedEvent is object)
                {
                    propertyChangedEvent(this, new PropertyChangedEventArgs("SuccessVisible"));
                }
            }
        }
    }
}
