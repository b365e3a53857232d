/*
 * Holds a localizable text string as a designer component and raises both PropertyChanged and
 * TextChanged whenever Text is assigned. Both events share one lock-free subscription pattern:
 * each accessor swaps its backing delegate with Interlocked.CompareExchange and retries if another
 * thread changed it meanwhile. The ToString overloads treat Text as a composite format string and
 * fill its placeholders from the supplied arguments.
 */
using System.ComponentModel;
using System.Diagnostics;
using System.Threading;
using System;
namespace SeldaRio.Localization
{

    [Serializable()]
    public class LocalizedText : System.ComponentModel.Component, INotifyPropertyChanged
    {
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private PropertyChangedEventHandler PropertyChangedEvent;
        public event PropertyChangedEventHandler PropertyChanged
        {
            add
            {
                // Lock-free add: snapshot the field, build the combined delegate, and store it
                // only if the field still equals the snapshot. CompareExchange returns the value
                // it found, so a mismatch means another thread changed the field first, and the
                // loop retries with that newer value.
                PropertyChangedEventHandler PropertyChangedEvent = this.PropertyChangedEvent;
                PropertyChangedEventHandler PropertyChangedEvent2;
                do
                {
                    PropertyChangedEvent2 = PropertyChangedEvent;
                    PropertyChangedEventHandler value2 = (PropertyChangedEventHandler)Delegate.Combine(PropertyChangedEvent2, value);
                    PropertyChangedEvent = Interlocked.CompareExchange(ref this.PropertyChangedEvent, value2, PropertyChangedEvent2);
                }
                while (PropertyChangedEvent != PropertyChangedEvent2);
            }
            remove
            {
                PropertyChangedEventHandler PropertyChangedEvent = this.PropertyChangedEvent;
                PropertyChangedEventHandler PropertyChangedEvent2;
                do
                {
                    PropertyChangedEvent2 = PropertyChangedEvent;
                    // Same retry loop as add, but with Delegate.Remove; removing a handler that
                    // isn't subscribed leaves the list unchanged.
                    PropertyChangedEventHandler value2 = (PropertyChangedEventHandler)Delegate.Remove(PropertyChangedEvent2, value);
                    PropertyChangedEvent = Interlocked.CompareExchange(ref this.PropertyChangedEvent, value2, PropertyChangedEvent2);
                }
                while (PropertyChangedEvent != PropertyChangedEvent2);
            }
        }
        public delegate void TextChangedEventHandler(object sender, EventArgs e);
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private TextChangedEventHandler TextChangedEvent;
        public event TextChangedEventHandler TextChanged
        {
            add
            {
                TextChangedEventHandler TextChangedEvent = this.TextChangedEvent;
                TextChangedEventHandler TextChangedEvent2;
                do
                {
                    TextChangedEvent2 = TextChangedEvent;
                    TextChangedEventHandler value2 = (TextChangedEventHandler)Delegate.Combine(TextChangedEvent2, value);
                    TextChangedEvent = Interlocked.CompareExchange(ref this.TextChangedEvent, value2, TextChangedEvent2);
                }
                while (TextChangedEvent != TextChangedEvent2);
            }
            remove
            {
                TextChangedEventHandler TextChangedEvent = this.TextChangedEvent;
                TextChangedEventHandler TextChangedEvent2;
                do
                {
                    TextChangedEvent2 = TextChangedEvent;
                    TextChangedEventHandler value2 = (TextChangedEventHandler)Delegate.Remove(TextChangedEvent2, value);
                    TextChangedEvent = Interlocked.CompareExchange(ref this.TextChangedEvent, value2, TextChangedEvent2);
                }
                while (TextChangedEvent != TextChangedEvent2);
            }
        }
        private string _Text;
        /// <summary>
        /// Localizable(true) makes the designer store Text in the resource file for each culture,
        /// so reapplying resources replaces the string.
        /// </summary>
        [Localizable(true)]
        [Editor(typeof(SeldaRio.Design.MultiLineStringUIEditor), typeof(System.Drawing.Design.UITypeEditor))]

        public string Text
        {
            get
            {
                return _Text;
            }
            set
            {
                // The field is set before either event fires, so handlers that read Text see the
                // new value; both events fire even when the value is unchanged.
                _Text = value;
                // Copying the delegate to a local keeps a concurrent unsubscribe from nulling it
                // between the check and the call.
                PropertyChangedEventHandler PropertyChangedEvent = this.PropertyChangedEvent;
                if (PropertyChangedEvent != null)
                {
                    PropertyChangedEvent(this, new PropertyChangedEventArgs("Text"));
                }

                TextChangedEventHandler TextChangedEvent = this.TextChangedEvent;
                TextChangedEvent?.Invoke(this, EventArgs.Empty);
            }
        }


        public LocalizedText()
        {
            _Text = "LocalizedText";
        }

        public override string ToString()
        {
            return _Text;
        }

        public string ToString(ref object arg0)
        {
            // Text is the format string: with Text "File {0}" and arg0 = 3 the result is "File 3".
            // A placeholder index beyond the supplied arguments makes string.Format throw
            // FormatException.
            return string.Format(Text, arg0);
        }

        public string ToString(ref object arg0, ref object arg1)
        {
            return string.Format(Text, arg0, arg1);
        }


        public string ToString(ref object arg0, ref object arg1, ref object arg2)
        {
            return string.Format(Text, arg0, arg1, arg2);
        }


        /// <summary>
        /// The array's elements fill {0}, {1} and so on, in order; ref only forces the caller to
        /// pass a variable, and the array isn't reassigned here.
        /// </summary>
        public string ToString(ref object[] args)
        {
            return string.Format(Text, args);
        }
    }
}
