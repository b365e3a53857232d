/*
 * Shows a tool-strip item's text in a highlight colour for a short time whenever the text changes,
 * then restores the normal colour. A text change sets the highlight colour and starts a Windows
 * Forms timer; the timer's Tick resets the colour and stops the timer. The normal colour is
 * captured when an item is attached, and ForeColorChanged updates it only while no highlight is
 * shown. Colour changes are passed to the owning strip's thread through Invoke when needed.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Diagnostics;
using System.Runtime.CompilerServices;


namespace SeldaRio.Forms
{
    public class ToolStripItemTextChangedColorHighlighter : System.ComponentModel.Component
    {
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private Timer __Timer;
        /// <summary>
        /// The setter moves the Tick handler from the old timer to the new one, so only the current
        /// timer drives ResetColor.
        /// </summary>
        private Timer _Timer
        {
            get { return __Timer; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = _Timer_Tick;
                Timer temp = __Timer;
                if (temp != null)
                {
                    temp.Tick -= handler;
                }
                __Timer = value;
                temp = __Timer;
                if (temp != null)
                {
                    temp.Tick += handler;
                }
                return;
            }
        }

        private ToolStripItem _Control;
        private bool _isHighlighting;
        private Color _ControlColor;
        private Color _HighlightColor;

        public ToolStripItemTextChangedColorHighlighter()
        {
            // By default the highlight lasts 500 ms.
            _Timer = new Timer() { Interval = 500};
            _isHighlighting = false;
            _ControlColor = System.Drawing.Color.Black;
            _HighlightColor = System.Drawing.Color.Red;
        }

        public ToolStripItem Control
        {
            get { return _Control; }

            // Replacing the item first restores the old item's colour and unhooks its events, so
            // it is not left highlighted or still tracked.
            set
            {
                if (_Control != null)
                {
                    ResetColor();
                    _Control.TextChanged -= OnTextChanged;
                    _Control.ForeColorChanged -= OnForeColorChanged;
                }
                _Control = value;
                if (_Control != null)
                {
                    _Control.TextChanged += OnTextChanged;
                    _Control.ForeColorChanged += OnForeColorChanged;
                    _ControlColor = _Control.ForeColor;
                }
            }
        }

        public Color HighlightColor
        {
            get { return _HighlightColor; }
            set { _HighlightColor = value; }
        }

        public TimeSpan HighlightTime
        {
            // Converts milliseconds to 100 ns ticks: 500 ms × 10000 = 5,000,000 ticks, or 0.5 s.
            get { return new TimeSpan((long)System.Math.Round(checked(_Timer.Interval * 10000.0d))); }
            // Rounded to whole milliseconds; because of checked, a span longer than int.MaxValue
            // ms throws OverflowException.
            set { _Timer.Interval = checked((int)System.Math.Round(value.TotalMilliseconds)); }
        }

        private void OnTextChanged(object sender, System.EventArgs e)
        {
            // The timer must be started on the toolstrip's UI thread so that it ticks.
            if (_Control != null && _Control.Owner != null && _Control.Owner.InvokeRequired)
            {
                _Control.Owner.Invoke(new EventHandler(OnTextChanged), sender, e);
                return;
            }
            SetColor();
            _Timer.Start();
        }

        private void OnForeColorChanged(object sender, System.EventArgs e)
        {
            // Skipped while highlighting, because SetColor's own ForeColor change raises this
            // event and must not be taken as the normal colour.
            if (!_isHighlighting)
            {
                _ControlColor = _Control.ForeColor;
            }
        }
        private void _Timer_Tick(object sender, System.EventArgs e)
        {
            ResetColor();
            _Timer.Stop();
        }
        private void SetColor()
        {
            if (_Control == null)
                return;

            if (_Control.Owner != null && _Control.Owner.InvokeRequired)
            {
                _Control.Owner.Invoke(new MethodInvoker(SetColor));
                return;
            }
            // The flag is set before ForeColor changes so that OnForeColorChanged ignores the
            // highlight colour.
            _isHighlighting = true;
            _Control.ForeColor = _HighlightColor;
        }
        private void ResetColor()
        {
            // Stops the timer even when no item is attached.
            _Timer.Stop();
            if (_Control == null)
                return;

            if (_Control.Owner != null && _Control.Owner.InvokeRequired)
            {
                _Control.Owner.Invoke(new MethodInvoker(ResetColor));
                return;
            }

            _Control.ForeColor = _ControlColor;
            _isHighlighting = false;
        }
    }
}
