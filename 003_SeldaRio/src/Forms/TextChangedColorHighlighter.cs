/*
 * Briefly paints a watched control's text in a highlight color whenever its text changes, then
 * puts the earlier color back once a timer interval has passed. Assigning Control subscribes to
 * the control's TextChanged and ForeColorChanged events and records its current ForeColor as the
 * color to restore. Each text change paints the highlight color and starts the timer, and the
 * timer's tick restores the recorded color and stops the timer. The _isHighlighting flag is shared
 * by these handlers so that a ForeColorChanged caused by the highlight itself is not recorded as
 * the color to restore. Color changes are run on the control's own thread through Invoke when they
 * are called from another thread.
 */
namespace SeldaRio.Forms
{
    using System;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.Drawing;
    using System.Runtime.CompilerServices;
    using System.Windows.Forms;

    public class TextChangedColorHighlighter : System.ComponentModel.Component
    {

        /// <summary>
        /// Code assigns the timer only through the _Timer property, which moves the Tick
        /// subscription from the old timer to the new one.
        /// </summary>
        [field: AccessedThroughProperty("_Timer")]
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private Timer __Timer;


        private Control _Control;

        private bool _isHighlighting;

        private Color _ControlColor;

        private Color _HighlightColor;

        public TextChangedColorHighlighter()
        {
            // Assigning through the property subscribes _Timer_Tick. The default highlight lasts
            // 500 ms.
            this._Timer = new Timer
            {
                Interval = 500
            };
            this._isHighlighting = false;
            this._ControlColor = Color.Black;
            this._HighlightColor = Color.Red;
        }

        private Timer _Timer
        {
            get
            {
                return this.__Timer;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // A new delegate still unsubscribes the earlier one, because delegates with the
                // same target and method compare equal.
                EventHandler handler = new EventHandler(this._Timer_Tick);
                if (this.__Timer != null)
                {
                    this.__Timer.Tick -= handler;
                }
                this.__Timer = value;
                if (this.__Timer != null)
                {
                    this.__Timer.Tick += handler;
                }
            }
        }

        public Control Control
        {
            get
            {
                return this._Control;
            }
            set
            {
                if (this._Control != null)
                {
                    // The old control gets its recorded color back before it is unhooked, so it
                    // does not stay in the highlight color.
                    this.ResetColor();
                    this._Control.TextChanged -= new EventHandler(this.OnTextChanged);
                    this._Control.ForeColorChanged -= new EventHandler(this.OnForeColorChanged);
                }
                this._Control = value;
                if (this._Control != null)
                {
                    this._Control.TextChanged += new EventHandler(this.OnTextChanged);
                    this._Control.ForeColorChanged += new EventHandler(this.OnForeColorChanged);
                    // This is the color that ResetColor restores on this control.
                    this._ControlColor = this._Control.ForeColor;
                }
            }
        }

        public Color HighlightColor
        {
            get
            {
                return this._HighlightColor;
            }
            set
            {
                this._HighlightColor = value;
            }
        }

        public TimeSpan HighlightTime
        {
            get
            {
                // Interval is in milliseconds, so 500 becomes a TimeSpan of 0.5 seconds.
                return new TimeSpan(0, 0, 0, 0, this._Timer.Interval);
            }
            set
            {
                // Milliseconds are rounded to the nearest integer, so 1.2504 s becomes 1250. In
                // the checked context, a span longer than int.MaxValue milliseconds throws
                // OverflowException.
                this._Timer.Interval = checked((int)Math.Round(value.TotalMilliseconds));
            }
        }

        private void OnTextChanged(object sender, System.EventArgs e)
        {
            this.SetColor();
            this._Timer.Start();
        }

        private void OnForeColorChanged(object sender, System.EventArgs e)
        {
            // While highlighting, the ForeColorChanged comes from SetColor itself and must not
            // replace the color to restore.
            if (!this._isHighlighting)
            {
                this._ControlColor = this._Control.ForeColor;
            }
        }

        private void _Timer_Tick(object sender, System.EventArgs e)
        {
            this.ResetColor();
            // Stopping here ends the highlight after a single tick.
            this._Timer.Stop();
        }

        private void SetColor()
        {
            if (this._Control != null)
            {
                if (this._Control.InvokeRequired)
                {
                    // Invoke blocks until SetColor has run on the control's thread, and there it
                    // takes the else branch.
                    this._Control.Invoke(new MethodInvoker(this.SetColor));
                }
                else
                {
                    // The flag is set before ForeColor is assigned, because that assignment raises
                    // ForeColorChanged and OnForeColorChanged must see the flag already set.
                    this._isHighlighting = true;
                    this._Control.ForeColor = this._HighlightColor;
                }
            }
        }

        private void ResetColor()
        {
            if (this._Control != null)
            {
                if (this._Control.InvokeRequired)
                {
                    this._Control.Invoke(new MethodInvoker(this.ResetColor));
                }
                else
                {
                    this._Control.ForeColor = this._ControlColor;
                    // The flag is cleared only after the restore, so the ForeColorChanged raised
                    // by the restore is also ignored.
                    this._isHighlighting = false;
                }
            }
        }
    }

}
