/*
 * Provides a panel that keeps one header control docked at its top and can shrink to that header's
 * height (collapse) or return to its last expanded height (expand). A derived class supplies the
 * header through GetExtenderControl, which the constructor calls once. While expanded,
 * OnSizeChanged records each new height as _OriginalHeight, and Expand and Colllapse use that
 * value. When the panel is Fill-docked, they resize the nearest non-Fill ancestor or move a
 * horizontal SplitContainer's splitter instead of the panel. Expanded and Collapsed fire after
 * each real state change; a call that does not change the state does nothing.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Windows.Forms;
using System.Threading;


namespace SeldaRio.Forms
{
    [Localizable(true)]
    public abstract class ExpanderBaseControl<ExpanderControlType> : Panel where ExpanderControlType : Control
    {

        #region properties

        public event EventHandler Expanded
        {
            // Lock-free add: it combines the new handler with the list read at the start and
            // stores the result only if the field still holds that list. If another thread swapped
            // the list in between, CompareExchange returns the newer list and the loop retries
            // with it.
            add
            {
                EventHandler handler2;
                EventHandler expandedEvent = this.ExpandedEvent;
                do
                {
                    handler2 = expandedEvent;
                    EventHandler handler3 = (EventHandler)Delegate.Combine(handler2, value);
                    expandedEvent = Interlocked.CompareExchange<EventHandler>(ref this.ExpandedEvent, handler3, handler2);
                }
                while (expandedEvent != handler2);
            }
            // Same retry loop as add, using Delegate.Remove; removing a handler that is not in the
            // list leaves the list unchanged.
            remove
            {
                EventHandler handler2;
                EventHandler expandedEvent = this.ExpandedEvent;
                do
                {
                    handler2 = expandedEvent;
                    EventHandler handler3 = (EventHandler)Delegate.Remove(handler2, value);
                    expandedEvent = Interlocked.CompareExchange<EventHandler>(ref this.ExpandedEvent, handler3, handler2);
                }
                while (expandedEvent != handler2);
            }
        }

        public event EventHandler Collapsed
        {
            // Uses the same compare-and-swap retry loop as Expanded, but on CollapsedEvent.
            add
            {
                EventHandler handler2;
                EventHandler collapsedEvent = this.CollapsedEvent;
                do
                {
                    handler2 = collapsedEvent;
                    EventHandler handler3 = (EventHandler)Delegate.Combine(handler2, value);
                    collapsedEvent = Interlocked.CompareExchange<EventHandler>(ref this.CollapsedEvent, handler3, handler2);
                }
                while (collapsedEvent != handler2);
            }
            remove
            {
                EventHandler handler2;
                EventHandler collapsedEvent = this.CollapsedEvent;
                do
                {
                    handler2 = collapsedEvent;
                    EventHandler handler3 = (EventHandler)Delegate.Remove(handler2, value);
                    collapsedEvent = Interlocked.CompareExchange<EventHandler>(ref this.CollapsedEvent, handler3, handler2);
                }
                while (collapsedEvent != handler2);
            }
        }



        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private EventHandler CollapsedEvent;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private EventHandler ExpandedEvent;





        private ExpanderControlType _ExtenderControl;

        /// <summary>
        /// _isExpanded is the state that the guards in Expand and Colllapse test. _OriginalHeight
        /// is the height to restore and is updated only while expanded. _IsAutosize is the AutoSize
        /// wanted when expanded, because base.AutoSize is forced off while collapsed.
        /// </summary>
        private bool _isExpanded;
        private int _OriginalHeight;
        private bool _IsAutosize;

        /// <summary>
        /// Called once from the base constructor, before the derived constructor body runs, so an
        /// override must not depend on fields that body sets. It must return a non-null control,
        /// which is then added and docked at the top.
        /// </summary>
        protected abstract ExpanderControlType GetExtenderControl();


        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [Localizable(true)]
        public ExpanderControlType ExpanderControl
        {
            get { return _ExtenderControl; }
        }
        /// <summary>
        /// Setting this routes to Expand or Colllapse, so the events fire only when the value
        /// actually changes.
        /// </summary>
        public bool isExpanded
        {
            get { return _isExpanded; }
            set
            {
                if (value)
                {
                    this.Expand();
                }
                else
                {
                    this.Colllapse();
                }

            }
        }

        /// <summary>
        /// Hides Panel.AutoSize: setting it only stores the value, which is applied to
        /// base.AutoSize on the next Expand. While collapsed, base.AutoSize stays false.
        /// </summary>
        public new bool AutoSize
        {
            get { return _IsAutosize; }
            set { _IsAutosize = value; }
        }


        #endregion //properties

        public ExpanderBaseControl() : base()
        {
            _isExpanded = true;
            // Starts expanded, with the panel's default height as the height to restore.
            _OriginalHeight = this.Height;
            _IsAutosize = base.AutoSize;
            _ExtenderControl = GetExtenderControl();
            _ExtenderControl.SizeChanged += OnExtenderControl_SizeChanged;
            // This raises OnControlAdded with the header itself, so no reordering happens here.
            Controls.Add(_ExtenderControl);
            _ExtenderControl.Dock = DockStyle.Top;
        }



        //Expands the Panel to the original size.
        public void Expand()
        {
            if (!_isExpanded)
            {
                _isExpanded = true;
                // Restores the AutoSize that Colllapse turned off.
                base.AutoSize = _IsAutosize;

                //if the dock is set to fill the container then
                //we will change the sice of the topmost control above the filling one,
                //othervise we will set the size of the panel.
                if (this.Dock == DockStyle.Fill)
                {
                    Control topLevelControl = GetTopLevelControlWithoutFill(this);
                    if (topLevelControl is SplitterPanel)
                    {
                        SplitContainer splitContainer = topLevelControl.Parent as SplitContainer;
                        if (splitContainer != null && splitContainer.Orientation == Orientation.Horizontal)
                        {
                            // Leaves _OriginalHeight below the splitter; for example, a 400 px
                            // container and an _OriginalHeight of 150 give a SplitterDistance of
                            // 250. Because of checked, an overflow throws OverflowException.
                            splitContainer.SplitterDistance = checked(splitContainer.Height - _OriginalHeight);
                        }
                    }
                    else
                    {
                        // Grows the ancestor back by the part that was hidden; for example, an
                        // _OriginalHeight of 150 and a 25 px header add 125 px, undoing Colllapse.
                        topLevelControl.Height = checked(topLevelControl.Height + (_OriginalHeight - _ExtenderControl.Height));
                    }
                }
                else
                {
                    this.Height = _OriginalHeight;
                }

                // Also applied in the Fill case, after the surrounding control has been resized.
                this.Height = _OriginalHeight;
                OnExpanded(System.EventArgs.Empty);
            }
        }


        //Collapses the Panel to show just the Extender
        public void Colllapse()
        {

            if (_isExpanded)
            {
                // Cleared before any height change so that OnSizeChanged does not record the
                // collapsed height as _OriginalHeight.
                _isExpanded = false;
                // Turned off so the panel does not grow back to fit its contents while collapsed.
                base.AutoSize = false;

                //if the dock is set to fill the container then
                //we will change the sice of the topmost control above the filling one,
                //othervise we will set the size of the panel.
                if (this.Dock == DockStyle.Fill)
                {
                    Control topLevelControl = GetTopLevelControlWithoutFill(this);

                    if (topLevelControl is SplitterPanel)
                    {
                        SplitContainer splitContainer = topLevelControl.Parent as SplitContainer;
                        if (splitContainer != null && splitContainer.Orientation == Orientation.Horizontal)
                        {
                            // Leaves only the header below the splitter: with a 400 px container,
                            // a 25 px header and a 4 px splitter, the distance is 400 - 25 - 4 - 1
                            // = 370.
                            splitContainer.SplitterDistance = checked(splitContainer.Height - this._ExtenderControl.Height - splitContainer.SplitterWidth - 1);
                        }
                    }
                    else
                    {
                        // Shrinks the ancestor by exactly the amount Expand adds back, so repeated
                        // toggles return it to the same height.
                        topLevelControl.Height = checked(topLevelControl.Height - (_OriginalHeight - _ExtenderControl.Height));
                    }
                }
                else
                {
                    this.Height = this._ExtenderControl.Height;
                }
                OnCollabsed(System.EventArgs.Empty);
            }
        }


        /// <summary>
        /// Goes through isExpanded, so Expanded or Collapsed fires each time.
        /// </summary>
        public void ToggleExpandedState()
        {
            isExpanded = !isExpanded;
        }

        //returns the highst controll in the tree that doest have the Dock property set to Fill.
        private Control GetTopLevelControlWithoutFill(Control control)
        {

            // Walks up while the current control is Fill-docked. Returns the control itself if it
            // is not Fill-docked, or the root if every ancestor is.
            Control ret = control;
            while (ret.Parent != null && ret.Dock == DockStyle.Fill)
            {
                ret = ret.Parent;
            }
            return ret;
        }

        protected virtual void OnExpanded(EventArgs e)
        {
            // Copied to a local so that a handler removed on another thread after the null check
            // cannot leave a null delegate to call.
            EventHandler handler = ExpandedEvent;
            if ((handler != null))
            {
                handler(this, e);
            }
        }
        protected virtual void OnCollabsed(EventArgs e)
        {
            EventHandler handler = CollapsedEvent;
            if ((handler != null))
            {
                handler(this, e);
            }
        }

        protected override void OnSizeChanged(EventArgs e)
        {
            base.OnSizeChanged(e);
            if (_isExpanded)
            {
                // While expanded, the panel cannot be shorter than its header. Setting Height here
                // raises SizeChanged again, and that call records the clamped height.
                if (Height < _ExtenderControl.Height)
                {
                    Height = _ExtenderControl.Height;
                }
                _OriginalHeight = Height;
            }

        }

        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            // Re-adding the header puts it last in the collection, which WinForms docks first, so
            // it keeps the top edge above controls added later. Re-adding raises this method with
            // the header itself, which ends the chain.
            if (e.Control != _ExtenderControl)
            {
                //we are adding aditional controls inot the container. move them to the bottom
                Controls.Remove(_ExtenderControl);
                Controls.Add(_ExtenderControl);
            }
        }
        private void OnExtenderControl_SizeChanged(object sender, System.EventArgs e)
        {
            // Keeps the collapsed panel exactly as tall as the header when the header resizes;
            // while expanded, OnSizeChanged handles size changes.
            if (!isExpanded)
            {
                this.Height = this._ExtenderControl.Height;
            }
        }

    }
}
