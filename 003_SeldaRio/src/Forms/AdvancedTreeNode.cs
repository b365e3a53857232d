/*
 * Lets code attach handlers to an individual tree node rather than to the whole TreeView. Every
 * event keeps its handlers in a private multicast delegate field. The add and remove accessors
 * update that field with a compare-and-swap retry loop, so subscriptions made at the same time
 * from several threads do not overwrite one another. Each internal On method reads its field once
 * into a local and, when it is non-null, invokes every handler with the node itself as sender. The
 * class does not call the On methods itself, so a handler runs only when other code in the
 * assembly calls the matching On method with event args it has built. Two virtual hooks, AllowDrop
 * and Drop, give subclasses a place to decide on and take dropped objects; by default nothing is
 * accepted.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Diagnostics.CodeAnalysis;
using System.Runtime.CompilerServices;
using System.Runtime.Serialization;
using System.Security.Permissions;
using System.Threading;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;

namespace SeldaRio.Forms
{
    /// <summary>
    /// Because it derives from TreeNode, an instance can be placed in any TreeView's Nodes
    /// collection like a plain node. The events declared here are separate from the TreeView's
    /// events of the same names, and nothing in this class subscribes to the TreeView, so they fire
    /// only through the On methods below.
    /// </summary>
    public class AdvancedTreeNode : TreeNode
    {
        /// <summary>
        /// Backing store for the BeforeExpand event. It is null while there are no subscribers;
        /// otherwise it holds a multicast delegate whose invocation list has the handlers in the
        /// order they were added. The attribute hides the field from debugger variable windows.
        /// Each field below follows the same pattern, one per event.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private BeforeExpandEventHandler BeforeExpandEvent;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private AfterExpandEventHandler AfterExpandEvent;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private BeforeCollapseEventHandler BeforeCollapseEvent;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private AfterCollapseEventHandler AfterCollapseEvent;

        /// <summary>
        /// The Before fields for expand, collapse, select and check hold handlers taking
        /// TreeViewCancelEventArgs, so a handler can set Cancel on the shared args object. The
        /// matching After fields take TreeViewEventArgs, which has no Cancel flag.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private BeforeSelectEventHandler BeforeSelectEvent;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private AfterSelectEventHandler AfterSelectEvent;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private AfterCheckEventHandler AfterCheckEvent;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private BeforeCheckEventHandler BeforeCheckEvent;

        /// <summary>
        /// The label-edit pair uses NodeLabelEditEventArgs, which carries the edited Label and a
        /// CancelEdit flag. Both fields share that args type but have distinct delegate types, so
        /// one field cannot hold the other's delegate instances.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private AfterLabelEditEventHandler AfterLabelEditEvent;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private BeforeLabelEditEventHandler BeforeLabelEditEvent;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private ItemDragEventHandler ItemDragEvent;

        /// <summary>
        /// Of the pointer-related fields, Click, DoubleClick, MouseHover, MouseEnter and MouseLeave
        /// take plain EventArgs and so carry no position. MouseClick, MouseDoubleClick, MouseDown,
        /// MouseUp and MouseMove take MouseEventArgs, which carry the button, click count and
        /// location.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private ClickEventHandler ClickEvent;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private DoubleClickEventHandler DoubleClickEvent;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private MouseClickEventHandler MouseClickEvent;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private MouseDoubleClickEventHandler MouseDoubleClickEvent;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private MouseDownEventHandler MouseDownEvent;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private MouseUpEventHandler MouseUpEvent;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private MouseHoverEventHandler MouseHoverEvent;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private MouseEnterEventHandler MouseEnterEvent;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private MouseLeaveEventHandler MouseLeaveEvent;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private MouseMoveEventHandler MouseMoveEvent;

        /// <summary>
        /// Handlers stored here receive DrawTreeNodeEventArgs, which include the Graphics to paint
        /// with, the bounds and the node's draw state.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private DrawNodeEventHandler DrawNodeEvent;

        /// <summary>
        /// KeyDown and KeyUp share KeyEventArgs, which carry the key code plus modifiers. KeyPress,
        /// declared between them, takes KeyPressEventArgs carrying the typed character.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private KeyDownEventHandler KeyDownEvent;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private KeyPressEventHandler KeyPressEvent;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private KeyUpEventHandler KeyUpEvent;

        /// <summary>
        /// Creates a node with the base class defaults and no children. Every event field starts
        /// null, so raising any event before a handler is added does nothing.
        /// </summary>
        public AdvancedTreeNode()
        {
        }

        /// <summary>
        /// Sets only the label text; image indices and children keep the base defaults.
        /// </summary>
        public AdvancedTreeNode(string text) : base(text)
        {
        }

        /// <summary>
        /// Rebuilds a node through the base serialization constructor. This constructor restores
        /// nothing of its own, so a deserialized node starts with all event fields null, and
        /// handlers must be attached again.
        /// </summary>
        public AdvancedTreeNode(SerializationInfo serializationInfo, StreamingContext context) : base(serializationInfo, context)
        {
        }

        /// <summary>
        /// Children may be any TreeNode, not only AdvancedTreeNode; the base constructor adds them
        /// to this node's Nodes collection in array order.
        /// </summary>
        public AdvancedTreeNode(string text, TreeNode[] children) : base(text, children)
        {
        }

        /// <summary>
        /// Sets the label plus the image indices used when the node is unselected and when it is
        /// selected. Both indices go to the base constructor unchanged; nothing here checks them
        /// against an image list.
        /// </summary>
        public AdvancedTreeNode(string text, int ImageIndex, int selectedImageIndex) : base(text, ImageIndex, selectedImageIndex)
        {
        }

        /// <summary>
        /// Unlike the two-argument constructor, this overload accepts only AdvancedTreeNode
        /// children. The array is passed where the base expects TreeNode[], which array covariance
        /// allows, so plain TreeNode children cannot be supplied through this overload.
        /// </summary>
        public AdvancedTreeNode(string text, int imageIndex, int selectedImageIndex, AdvancedTreeNode[] children) : base(text, imageIndex, selectedImageIndex, children)
        {
        }

        /// <summary>
        /// Hook that a subclass overrides to say whether it accepts the dragged object in Source.
        /// The base version answers false for any source, including null. Drop below is the
        /// separate hook for taking the object; this class does not link the two.
        /// </summary>
        protected virtual bool AllowDrop(object Source)
        {
            bool result = false;
            return result;
        }

        /// <summary>
        /// Receives the dropped object in Soure. The base version ignores it, so a subclass that
        /// answers true from AllowDrop has to override this as well for a drop to have any effect.
        /// </summary>
        protected virtual void Drop(object Soure)
        {
        }

        /// <summary>
        /// Subscribes and unsubscribes handlers without a lock. The add and remove bodies follow a
        /// read, compute, compare-and-swap loop. Every other event in this class repeats that loop,
        /// changing only its field and delegate type.
        /// </summary>
        public event BeforeExpandEventHandler BeforeExpand
        {
            add
            {
                // Takes a snapshot of the current invocation list; the swap below expects to still
                // find this value in the field.
                BeforeExpandEventHandler beforeExpandEventHandler = this.BeforeExpandEvent;
                BeforeExpandEventHandler beforeExpandEventHandler2;
                do
                {
                    // Records which list the new value is built from, so the loop condition can
                    // tell whether the swap succeeded.
                    beforeExpandEventHandler2 = beforeExpandEventHandler;
                    // Delegate.Combine returns a new delegate with value appended to the end of
                    // the snapshot's list. Delegates are immutable, so the snapshot itself is left
                    // as it was, which lets readers use it without locking. A null snapshot yields
                    // value itself, and a null value yields the snapshot unchanged. The same
                    // handler can be added twice and then runs twice.
                    BeforeExpandEventHandler value2 = (BeforeExpandEventHandler)Delegate.Combine(beforeExpandEventHandler2, value);
                    // CompareExchange writes value2 only if the field still holds the snapshot,
                    // and it returns what the field held. Example: threads A and B both read list
                    // L. A swaps in L+a, gets L back and exits. B's exchange finds L+a, so it
                    // fails and returns L+a; B then loops, builds L+a+b and swaps again. Without
                    // the loop, B would overwrite A's handler.
                    beforeExpandEventHandler = Interlocked.CompareExchange(ref this.BeforeExpandEvent, value2, beforeExpandEventHandler2);
                } while ((object)beforeExpandEventHandler != (object)beforeExpandEventHandler2);
            }
            // Removal runs the same retry loop, so a concurrent add and remove both take effect
            // instead of one overwriting the other.
            remove
            {
                BeforeExpandEventHandler beforeExpandEventHandler = this.BeforeExpandEvent;
                BeforeExpandEventHandler beforeExpandEventHandler2;
                do
                {
                    beforeExpandEventHandler2 = beforeExpandEventHandler;
                    // Delegate.Remove drops the last occurrence of value from the snapshot's list.
                    // If value is not subscribed, the snapshot comes back unchanged. Removing the
                    // only handler yields null, which returns the event to its no-subscriber
                    // state. Example: the list [h1, h2, h1] minus h1 becomes [h1, h2].
                    BeforeExpandEventHandler value2 = (BeforeExpandEventHandler)Delegate.Remove(beforeExpandEventHandler2, value);
                    // If another thread changed the field after the snapshot, the exchange fails,
                    // and the removal is recomputed from the newer list rather than from stale
                    // data.
                    beforeExpandEventHandler = Interlocked.CompareExchange(ref this.BeforeExpandEvent, value2, beforeExpandEventHandler2);
                } while ((object)beforeExpandEventHandler != (object)beforeExpandEventHandler2);
            }
        }

        /// <summary>
        /// Same lock-free pattern as BeforeExpand, storing into AfterExpandEvent. Handlers receive
        /// TreeViewEventArgs, which has no Cancel flag, so they can only react to the change.
        /// </summary>
        public event AfterExpandEventHandler AfterExpand
        {
            add
            {
                AfterExpandEventHandler afterExpandEventHandler = this.AfterExpandEvent;
                AfterExpandEventHandler afterExpandEventHandler2;
                do
                {
                    afterExpandEventHandler2 = afterExpandEventHandler;
                    // Appends to the list read in this iteration. If the exchange then fails, this
                    // combined delegate is discarded and rebuilt from the newer list.
                    AfterExpandEventHandler value2 = (AfterExpandEventHandler)Delegate.Combine(afterExpandEventHandler2, value);
                    afterExpandEventHandler = Interlocked.CompareExchange(ref this.AfterExpandEvent, value2, afterExpandEventHandler2);
                } while ((object)afterExpandEventHandler != (object)afterExpandEventHandler2);
            }
            remove
            {
                AfterExpandEventHandler afterExpandEventHandler = this.AfterExpandEvent;
                AfterExpandEventHandler afterExpandEventHandler2;
                do
                {
                    afterExpandEventHandler2 = afterExpandEventHandler;
                    AfterExpandEventHandler value2 = (AfterExpandEventHandler)Delegate.Remove(afterExpandEventHandler2, value);
                    afterExpandEventHandler = Interlocked.CompareExchange(ref this.AfterExpandEvent, value2, afterExpandEventHandler2);
                } while ((object)afterExpandEventHandler != (object)afterExpandEventHandler2);
            }
        }

        /// <summary>
        /// Collapse counterpart of BeforeExpand. Handlers get TreeViewCancelEventArgs and can set
        /// Cancel, which OnBeforeCollapse leaves for its caller to read.
        /// </summary>
        public event BeforeCollapseEventHandler BeforeCollapse
        {
            add
            {
                BeforeCollapseEventHandler beforeCollapseEventHandler = this.BeforeCollapseEvent;
                BeforeCollapseEventHandler beforeCollapseEventHandler2;
                do
                {
                    beforeCollapseEventHandler2 = beforeCollapseEventHandler;
                    BeforeCollapseEventHandler value2 = (BeforeCollapseEventHandler)Delegate.Combine(beforeCollapseEventHandler2, value);
                    beforeCollapseEventHandler = Interlocked.CompareExchange(ref this.BeforeCollapseEvent, value2, beforeCollapseEventHandler2);
                } while ((object)beforeCollapseEventHandler != (object)beforeCollapseEventHandler2);
            }
            remove
            {
                BeforeCollapseEventHandler beforeCollapseEventHandler = this.BeforeCollapseEvent;
                BeforeCollapseEventHandler beforeCollapseEventHandler2;
                do
                {
                    beforeCollapseEventHandler2 = beforeCollapseEventHandler;
                    // Unsubscribing a handler that was never added leaves the list as it is; the
                    // exchange still runs and simply writes back the same reference.
                    BeforeCollapseEventHandler value2 = (BeforeCollapseEventHandler)Delegate.Remove(beforeCollapseEventHandler2, value);
                    beforeCollapseEventHandler = Interlocked.CompareExchange(ref this.BeforeCollapseEvent, value2, beforeCollapseEventHandler2);
                } while ((object)beforeCollapseEventHandler != (object)beforeCollapseEventHandler2);
            }
        }

        /// <summary>
        /// Stores handlers in AfterCollapseEvent. This list is independent of AfterExpand, so
        /// reacting to both state changes needs two subscriptions.
        /// </summary>
        public event AfterCollapseEventHandler AfterCollapse
        {
            add
            {
                AfterCollapseEventHandler afterCollapseEventHandler = this.AfterCollapseEvent;
                AfterCollapseEventHandler afterCollapseEventHandler2;
                do
                {
                    afterCollapseEventHandler2 = afterCollapseEventHandler;
                    AfterCollapseEventHandler value2 = (AfterCollapseEventHandler)Delegate.Combine(afterCollapseEventHandler2, value);
                    // The loop condition below casts both delegates to object to force a reference
                    // comparison. The delegate equality operator compares targets and methods
                    // instead, and could call a changed field equal to the snapshot, ending the
                    // loop after a failed swap.
                    afterCollapseEventHandler = Interlocked.CompareExchange(ref this.AfterCollapseEvent, value2, afterCollapseEventHandler2);
                } while ((object)afterCollapseEventHandler != (object)afterCollapseEventHandler2);
            }
            remove
            {
                AfterCollapseEventHandler afterCollapseEventHandler = this.AfterCollapseEvent;
                AfterCollapseEventHandler afterCollapseEventHandler2;
                do
                {
                    afterCollapseEventHandler2 = afterCollapseEventHandler;
                    AfterCollapseEventHandler value2 = (AfterCollapseEventHandler)Delegate.Remove(afterCollapseEventHandler2, value);
                    afterCollapseEventHandler = Interlocked.CompareExchange(ref this.AfterCollapseEvent, value2, afterCollapseEventHandler2);
                } while ((object)afterCollapseEventHandler != (object)afterCollapseEventHandler2);
            }
        }

        /// <summary>
        /// Subscribers get TreeViewCancelEventArgs for selection. Every handler sees the same args
        /// object, so a later handler can see, or undo, an earlier one's Cancel.
        /// </summary>
        public event BeforeSelectEventHandler BeforeSelect
        {
            add
            {
                BeforeSelectEventHandler beforeSelectEventHandler = this.BeforeSelectEvent;
                BeforeSelectEventHandler beforeSelectEventHandler2;
                do
                {
                    beforeSelectEventHandler2 = beforeSelectEventHandler;
                    BeforeSelectEventHandler value2 = (BeforeSelectEventHandler)Delegate.Combine(beforeSelectEventHandler2, value);
                    beforeSelectEventHandler = Interlocked.CompareExchange(ref this.BeforeSelectEvent, value2, beforeSelectEventHandler2);
                } while ((object)beforeSelectEventHandler != (object)beforeSelectEventHandler2);
            }
            remove
            {
                BeforeSelectEventHandler beforeSelectEventHandler = this.BeforeSelectEvent;
                BeforeSelectEventHandler beforeSelectEventHandler2;
                do
                {
                    beforeSelectEventHandler2 = beforeSelectEventHandler;
                    BeforeSelectEventHandler value2 = (BeforeSelectEventHandler)Delegate.Remove(beforeSelectEventHandler2, value);
                    beforeSelectEventHandler = Interlocked.CompareExchange(ref this.BeforeSelectEvent, value2, beforeSelectEventHandler2);
                } while ((object)beforeSelectEventHandler != (object)beforeSelectEventHandler2);
            }
        }

        /// <summary>
        /// The accessors only change the field. A handler added from inside another AfterSelect
        /// handler therefore takes effect from the next raise, because OnAfterSelect invokes the
        /// list it read when it started.
        /// </summary>
        public event AfterSelectEventHandler AfterSelect
        {
            add
            {
                AfterSelectEventHandler afterSelectEventHandler = this.AfterSelectEvent;
                AfterSelectEventHandler afterSelectEventHandler2;
                do
                {
                    afterSelectEventHandler2 = afterSelectEventHandler;
                    AfterSelectEventHandler value2 = (AfterSelectEventHandler)Delegate.Combine(afterSelectEventHandler2, value);
                    afterSelectEventHandler = Interlocked.CompareExchange(ref this.AfterSelectEvent, value2, afterSelectEventHandler2);
                } while ((object)afterSelectEventHandler != (object)afterSelectEventHandler2);
            }
            remove
            {
                AfterSelectEventHandler afterSelectEventHandler = this.AfterSelectEvent;
                AfterSelectEventHandler afterSelectEventHandler2;
                do
                {
                    afterSelectEventHandler2 = afterSelectEventHandler;
                    AfterSelectEventHandler value2 = (AfterSelectEventHandler)Delegate.Remove(afterSelectEventHandler2, value);
                    afterSelectEventHandler = Interlocked.CompareExchange(ref this.AfterSelectEvent, value2, afterSelectEventHandler2);
                } while ((object)afterSelectEventHandler != (object)afterSelectEventHandler2);
            }
        }

        /// <summary>
        /// TreeViewEventArgs carries the node and a TreeViewAction value. Handlers read the checked
        /// state from the node itself, which is also the sender that OnAfterCheck passes.
        /// </summary>
        public event AfterCheckEventHandler AfterCheck
        {
            add
            {
                AfterCheckEventHandler afterCheckEventHandler = this.AfterCheckEvent;
                AfterCheckEventHandler afterCheckEventHandler2;
                do
                {
                    afterCheckEventHandler2 = afterCheckEventHandler;
                    AfterCheckEventHandler value2 = (AfterCheckEventHandler)Delegate.Combine(afterCheckEventHandler2, value);
                    afterCheckEventHandler = Interlocked.CompareExchange(ref this.AfterCheckEvent, value2, afterCheckEventHandler2);
                } while ((object)afterCheckEventHandler != (object)afterCheckEventHandler2);
            }
            remove
            {
                AfterCheckEventHandler afterCheckEventHandler = this.AfterCheckEvent;
                AfterCheckEventHandler afterCheckEventHandler2;
                do
                {
                    afterCheckEventHandler2 = afterCheckEventHandler;
                    AfterCheckEventHandler value2 = (AfterCheckEventHandler)Delegate.Remove(afterCheckEventHandler2, value);
                    afterCheckEventHandler = Interlocked.CompareExchange(ref this.AfterCheckEvent, value2, afterCheckEventHandler2);
                } while ((object)afterCheckEventHandler != (object)afterCheckEventHandler2);
            }
        }

        /// <summary>
        /// Cancelable check notification. Handlers can set Cancel on the TreeViewCancelEventArgs
        /// they receive, and the caller of OnBeforeCheck sees that value afterwards.
        /// </summary>
        public event BeforeCheckEventHandler BeforeCheck
        {
            add
            {
                BeforeCheckEventHandler beforeCheckEventHandler = this.BeforeCheckEvent;
                BeforeCheckEventHandler beforeCheckEventHandler2;
                do
                {
                    beforeCheckEventHandler2 = beforeCheckEventHandler;
                    BeforeCheckEventHandler value2 = (BeforeCheckEventHandler)Delegate.Combine(beforeCheckEventHandler2, value);
                    beforeCheckEventHandler = Interlocked.CompareExchange(ref this.BeforeCheckEvent, value2, beforeCheckEventHandler2);
                } while ((object)beforeCheckEventHandler != (object)beforeCheckEventHandler2);
            }
            remove
            {
                BeforeCheckEventHandler beforeCheckEventHandler = this.BeforeCheckEvent;
                BeforeCheckEventHandler beforeCheckEventHandler2;
                do
                {
                    beforeCheckEventHandler2 = beforeCheckEventHandler;
                    BeforeCheckEventHandler value2 = (BeforeCheckEventHandler)Delegate.Remove(beforeCheckEventHandler2, value);
                    beforeCheckEventHandler = Interlocked.CompareExchange(ref this.BeforeCheckEvent, value2, beforeCheckEventHandler2);
                } while ((object)beforeCheckEventHandler != (object)beforeCheckEventHandler2);
            }
        }

        /// <summary>
        /// Handlers get NodeLabelEditEventArgs. In Windows Forms, Label is null when an edit is
        /// cancelled, so handlers that read it need a null check.
        /// </summary>
        public event AfterLabelEditEventHandler AfterLabelEdit
        {
            add
            {
                AfterLabelEditEventHandler afterLabelEditEventHandler = this.AfterLabelEditEvent;
                AfterLabelEditEventHandler afterLabelEditEventHandler2;
                do
                {
                    afterLabelEditEventHandler2 = afterLabelEditEventHandler;
                    AfterLabelEditEventHandler value2 = (AfterLabelEditEventHandler)Delegate.Combine(afterLabelEditEventHandler2, value);
                    afterLabelEditEventHandler = Interlocked.CompareExchange(ref this.AfterLabelEditEvent, value2, afterLabelEditEventHandler2);
                } while ((object)afterLabelEditEventHandler != (object)afterLabelEditEventHandler2);
            }
            remove
            {
                AfterLabelEditEventHandler afterLabelEditEventHandler = this.AfterLabelEditEvent;
                AfterLabelEditEventHandler afterLabelEditEventHandler2;
                do
                {
                    afterLabelEditEventHandler2 = afterLabelEditEventHandler;
                    AfterLabelEditEventHandler value2 = (AfterLabelEditEventHandler)Delegate.Remove(afterLabelEditEventHandler2, value);
                    afterLabelEditEventHandler = Interlocked.CompareExchange(ref this.AfterLabelEditEvent, value2, afterLabelEditEventHandler2);
                } while ((object)afterLabelEditEventHandler != (object)afterLabelEditEventHandler2);
            }
        }

        /// <summary>
        /// Subscribers can veto an edit through CancelEdit on the args. As with the Cancel flags,
        /// OnBeforeLabelEdit does not read it back.
        /// </summary>
        public event BeforeLabelEditEventHandler BeforeLabelEdit
        {
            add
            {
                BeforeLabelEditEventHandler beforeLabelEditEventHandler = this.BeforeLabelEditEvent;
                BeforeLabelEditEventHandler beforeLabelEditEventHandler2;
                do
                {
                    beforeLabelEditEventHandler2 = beforeLabelEditEventHandler;
                    BeforeLabelEditEventHandler value2 = (BeforeLabelEditEventHandler)Delegate.Combine(beforeLabelEditEventHandler2, value);
                    beforeLabelEditEventHandler = Interlocked.CompareExchange(ref this.BeforeLabelEditEvent, value2, beforeLabelEditEventHandler2);
                } while ((object)beforeLabelEditEventHandler != (object)beforeLabelEditEventHandler2);
            }
            remove
            {
                BeforeLabelEditEventHandler beforeLabelEditEventHandler = this.BeforeLabelEditEvent;
                BeforeLabelEditEventHandler beforeLabelEditEventHandler2;
                do
                {
                    beforeLabelEditEventHandler2 = beforeLabelEditEventHandler;
                    BeforeLabelEditEventHandler value2 = (BeforeLabelEditEventHandler)Delegate.Remove(beforeLabelEditEventHandler2, value);
                    beforeLabelEditEventHandler = Interlocked.CompareExchange(ref this.BeforeLabelEditEvent, value2, beforeLabelEditEventHandler2);
                } while ((object)beforeLabelEditEventHandler != (object)beforeLabelEditEventHandler2);
            }
        }

        /// <summary>
        /// Handlers receive ItemDragEventArgs with the mouse button and the dragged item. This
        /// event only notifies; AllowDrop and Drop above are separate overridable hooks with no
        /// link to it in this class.
        /// </summary>
        public event ItemDragEventHandler ItemDrag
        {
            add
            {
                ItemDragEventHandler itemDragEventHandler = this.ItemDragEvent;
                ItemDragEventHandler itemDragEventHandler2;
                do
                {
                    itemDragEventHandler2 = itemDragEventHandler;
                    ItemDragEventHandler value2 = (ItemDragEventHandler)Delegate.Combine(itemDragEventHandler2, value);
                    itemDragEventHandler = Interlocked.CompareExchange(ref this.ItemDragEvent, value2, itemDragEventHandler2);
                } while ((object)itemDragEventHandler != (object)itemDragEventHandler2);
            }
            remove
            {
                ItemDragEventHandler itemDragEventHandler = this.ItemDragEvent;
                ItemDragEventHandler itemDragEventHandler2;
                do
                {
                    itemDragEventHandler2 = itemDragEventHandler;
                    ItemDragEventHandler value2 = (ItemDragEventHandler)Delegate.Remove(itemDragEventHandler2, value);
                    itemDragEventHandler = Interlocked.CompareExchange(ref this.ItemDragEvent, value2, itemDragEventHandler2);
                } while ((object)itemDragEventHandler != (object)itemDragEventHandler2);
            }
        }

        /// <summary>
        /// Click handlers take plain EventArgs, so they learn which node was clicked only from the
        /// sender argument.
        /// </summary>
        public event ClickEventHandler Click
        {
            add
            {
                ClickEventHandler clickEventHandler = this.ClickEvent;
                ClickEventHandler clickEventHandler2;
                do
                {
                    clickEventHandler2 = clickEventHandler;
                    ClickEventHandler value2 = (ClickEventHandler)Delegate.Combine(clickEventHandler2, value);
                    clickEventHandler = Interlocked.CompareExchange(ref this.ClickEvent, value2, clickEventHandler2);
                } while ((object)clickEventHandler != (object)clickEventHandler2);
            }
            remove
            {
                ClickEventHandler clickEventHandler = this.ClickEvent;
                ClickEventHandler clickEventHandler2;
                do
                {
                    clickEventHandler2 = clickEventHandler;
                    ClickEventHandler value2 = (ClickEventHandler)Delegate.Remove(clickEventHandler2, value);
                    clickEventHandler = Interlocked.CompareExchange(ref this.ClickEvent, value2, clickEventHandler2);
                } while ((object)clickEventHandler != (object)clickEventHandler2);
            }
        }

        /// <summary>
        /// Independent of Click: whether OnClick was also called before OnDoubleClick depends
        /// entirely on the code that raises them.
        /// </summary>
        public event DoubleClickEventHandler DoubleClick
        {
            add
            {
                DoubleClickEventHandler doubleClickEventHandler = this.DoubleClickEvent;
                DoubleClickEventHandler doubleClickEventHandler2;
                do
                {
                    doubleClickEventHandler2 = doubleClickEventHandler;
                    DoubleClickEventHandler value2 = (DoubleClickEventHandler)Delegate.Combine(doubleClickEventHandler2, value);
                    doubleClickEventHandler = Interlocked.CompareExchange(ref this.DoubleClickEvent, value2, doubleClickEventHandler2);
                } while ((object)doubleClickEventHandler != (object)doubleClickEventHandler2);
            }
            remove
            {
                DoubleClickEventHandler doubleClickEventHandler = this.DoubleClickEvent;
                DoubleClickEventHandler doubleClickEventHandler2;
                do
                {
                    doubleClickEventHandler2 = doubleClickEventHandler;
                    DoubleClickEventHandler value2 = (DoubleClickEventHandler)Delegate.Remove(doubleClickEventHandler2, value);
                    doubleClickEventHandler = Interlocked.CompareExchange(ref this.DoubleClickEvent, value2, doubleClickEventHandler2);
                } while ((object)doubleClickEventHandler != (object)doubleClickEventHandler2);
            }
        }

        /// <summary>
        /// Unlike Click, these handlers get MouseEventArgs, whose Button and Location give the
        /// button used and the pointer position, in whatever coordinates the caller supplied.
        /// </summary>
        public event MouseClickEventHandler MouseClick
        {
            add
            {
                MouseClickEventHandler mouseClickEventHandler = this.MouseClickEvent;
                MouseClickEventHandler mouseClickEventHandler2;
                do
                {
                    mouseClickEventHandler2 = mouseClickEventHandler;
                    MouseClickEventHandler value2 = (MouseClickEventHandler)Delegate.Combine(mouseClickEventHandler2, value);
                    mouseClickEventHandler = Interlocked.CompareExchange(ref this.MouseClickEvent, value2, mouseClickEventHandler2);
                } while ((object)mouseClickEventHandler != (object)mouseClickEventHandler2);
            }
            remove
            {
                MouseClickEventHandler mouseClickEventHandler = this.MouseClickEvent;
                MouseClickEventHandler mouseClickEventHandler2;
                do
                {
                    mouseClickEventHandler2 = mouseClickEventHandler;
                    MouseClickEventHandler value2 = (MouseClickEventHandler)Delegate.Remove(mouseClickEventHandler2, value);
                    mouseClickEventHandler = Interlocked.CompareExchange(ref this.MouseClickEvent, value2, mouseClickEventHandler2);
                } while ((object)mouseClickEventHandler != (object)mouseClickEventHandler2);
            }
        }

        /// <summary>
        /// Same accessor pattern for MouseDoubleClickEvent. MouseEventArgs.Clicks gives handlers
        /// the click count the caller reported.
        /// </summary>
        public event MouseDoubleClickEventHandler MouseDoubleClick
        {
            add
            {
                MouseDoubleClickEventHandler mouseDoubleClickEventHandler = this.MouseDoubleClickEvent;
                MouseDoubleClickEventHandler mouseDoubleClickEventHandler2;
                do
                {
                    mouseDoubleClickEventHandler2 = mouseDoubleClickEventHandler;
                    MouseDoubleClickEventHandler value2 = (MouseDoubleClickEventHandler)Delegate.Combine(mouseDoubleClickEventHandler2, value);
                    mouseDoubleClickEventHandler = Interlocked.CompareExchange(ref this.MouseDoubleClickEvent, value2, mouseDoubleClickEventHandler2);
                } while ((object)mouseDoubleClickEventHandler != (object)mouseDoubleClickEventHandler2);
            }
            remove
            {
                MouseDoubleClickEventHandler mouseDoubleClickEventHandler = this.MouseDoubleClickEvent;
                MouseDoubleClickEventHandler mouseDoubleClickEventHandler2;
                do
                {
                    mouseDoubleClickEventHandler2 = mouseDoubleClickEventHandler;
                    MouseDoubleClickEventHandler value2 = (MouseDoubleClickEventHandler)Delegate.Remove(mouseDoubleClickEventHandler2, value);
                    mouseDoubleClickEventHandler = Interlocked.CompareExchange(ref this.MouseDoubleClickEvent, value2, mouseDoubleClickEventHandler2);
                } while ((object)mouseDoubleClickEventHandler != (object)mouseDoubleClickEventHandler2);
            }
        }

        /// <summary>
        /// MouseDown and MouseUp keep separate lists, so a handler attached only here is not told
        /// when the button is released.
        /// </summary>
        public event MouseDownEventHandler MouseDown
        {
            add
            {
                MouseDownEventHandler mouseDownEventHandler = this.MouseDownEvent;
                MouseDownEventHandler mouseDownEventHandler2;
                do
                {
                    mouseDownEventHandler2 = mouseDownEventHandler;
                    MouseDownEventHandler value2 = (MouseDownEventHandler)Delegate.Combine(mouseDownEventHandler2, value);
                    mouseDownEventHandler = Interlocked.CompareExchange(ref this.MouseDownEvent, value2, mouseDownEventHandler2);
                } while ((object)mouseDownEventHandler != (object)mouseDownEventHandler2);
            }
            remove
            {
                MouseDownEventHandler mouseDownEventHandler = this.MouseDownEvent;
                MouseDownEventHandler mouseDownEventHandler2;
                do
                {
                    mouseDownEventHandler2 = mouseDownEventHandler;
                    MouseDownEventHandler value2 = (MouseDownEventHandler)Delegate.Remove(mouseDownEventHandler2, value);
                    mouseDownEventHandler = Interlocked.CompareExchange(ref this.MouseDownEvent, value2, mouseDownEventHandler2);
                } while ((object)mouseDownEventHandler != (object)mouseDownEventHandler2);
            }
        }

        /// <summary>
        /// Pairs with MouseDown. The node keeps no record of a pressed button between the two, so
        /// any press-and-release tracking lives in the handlers.
        /// </summary>
        public event MouseUpEventHandler MouseUp
        {
            add
            {
                MouseUpEventHandler mouseUpEventHandler = this.MouseUpEvent;
                MouseUpEventHandler mouseUpEventHandler2;
                do
                {
                    mouseUpEventHandler2 = mouseUpEventHandler;
                    MouseUpEventHandler value2 = (MouseUpEventHandler)Delegate.Combine(mouseUpEventHandler2, value);
                    mouseUpEventHandler = Interlocked.CompareExchange(ref this.MouseUpEvent, value2, mouseUpEventHandler2);
                } while ((object)mouseUpEventHandler != (object)mouseUpEventHandler2);
            }
            remove
            {
                MouseUpEventHandler mouseUpEventHandler = this.MouseUpEvent;
                MouseUpEventHandler mouseUpEventHandler2;
                do
                {
                    mouseUpEventHandler2 = mouseUpEventHandler;
                    MouseUpEventHandler value2 = (MouseUpEventHandler)Delegate.Remove(mouseUpEventHandler2, value);
                    mouseUpEventHandler = Interlocked.CompareExchange(ref this.MouseUpEvent, value2, mouseUpEventHandler2);
                } while ((object)mouseUpEventHandler != (object)mouseUpEventHandler2);
            }
        }

        /// <summary>
        /// Hover handlers receive plain EventArgs, so handlers that need the pointer position must
        /// get it from somewhere other than the args.
        /// </summary>
        public event MouseHoverEventHandler MouseHover
        {
            add
            {
                MouseHoverEventHandler mouseHoverEventHandler = this.MouseHoverEvent;
                MouseHoverEventHandler mouseHoverEventHandler2;
                do
                {
                    mouseHoverEventHandler2 = mouseHoverEventHandler;
                    MouseHoverEventHandler value2 = (MouseHoverEventHandler)Delegate.Combine(mouseHoverEventHandler2, value);
                    mouseHoverEventHandler = Interlocked.CompareExchange(ref this.MouseHoverEvent, value2, mouseHoverEventHandler2);
                } while ((object)mouseHoverEventHandler != (object)mouseHoverEventHandler2);
            }
            remove
            {
                MouseHoverEventHandler mouseHoverEventHandler = this.MouseHoverEvent;
                MouseHoverEventHandler mouseHoverEventHandler2;
                do
                {
                    mouseHoverEventHandler2 = mouseHoverEventHandler;
                    MouseHoverEventHandler value2 = (MouseHoverEventHandler)Delegate.Remove(mouseHoverEventHandler2, value);
                    mouseHoverEventHandler = Interlocked.CompareExchange(ref this.MouseHoverEvent, value2, mouseHoverEventHandler2);
                } while ((object)mouseHoverEventHandler != (object)mouseHoverEventHandler2);
            }
        }

        /// <summary>
        /// Enter and leave are held in separate fields. Nothing in the node records whether the
        /// pointer is currently inside it, so such state belongs to the handlers or the caller.
        /// </summary>
        public event MouseEnterEventHandler MouseEnter
        {
            add
            {
                MouseEnterEventHandler mouseEnterEventHandler = this.MouseEnterEvent;
                MouseEnterEventHandler mouseEnterEventHandler2;
                do
                {
                    mouseEnterEventHandler2 = mouseEnterEventHandler;
                    MouseEnterEventHandler value2 = (MouseEnterEventHandler)Delegate.Combine(mouseEnterEventHandler2, value);
                    mouseEnterEventHandler = Interlocked.CompareExchange(ref this.MouseEnterEvent, value2, mouseEnterEventHandler2);
                } while ((object)mouseEnterEventHandler != (object)mouseEnterEventHandler2);
            }
            remove
            {
                MouseEnterEventHandler mouseEnterEventHandler = this.MouseEnterEvent;
                MouseEnterEventHandler mouseEnterEventHandler2;
                do
                {
                    mouseEnterEventHandler2 = mouseEnterEventHandler;
                    MouseEnterEventHandler value2 = (MouseEnterEventHandler)Delegate.Remove(mouseEnterEventHandler2, value);
                    mouseEnterEventHandler = Interlocked.CompareExchange(ref this.MouseEnterEvent, value2, mouseEnterEventHandler2);
                } while ((object)mouseEnterEventHandler != (object)mouseEnterEventHandler2);
            }
        }

        /// <summary>
        /// Same compare-and-swap accessors for MouseLeaveEvent, the counterpart of MouseEnter
        /// above.
        /// </summary>
        public event MouseLeaveEventHandler MouseLeave
        {
            add
            {
                MouseLeaveEventHandler mouseLeaveEventHandler = this.MouseLeaveEvent;
                MouseLeaveEventHandler mouseLeaveEventHandler2;
                do
                {
                    mouseLeaveEventHandler2 = mouseLeaveEventHandler;
                    MouseLeaveEventHandler value2 = (MouseLeaveEventHandler)Delegate.Combine(mouseLeaveEventHandler2, value);
                    mouseLeaveEventHandler = Interlocked.CompareExchange(ref this.MouseLeaveEvent, value2, mouseLeaveEventHandler2);
                } while ((object)mouseLeaveEventHandler != (object)mouseLeaveEventHandler2);
            }
            remove
            {
                MouseLeaveEventHandler mouseLeaveEventHandler = this.MouseLeaveEvent;
                MouseLeaveEventHandler mouseLeaveEventHandler2;
                do
                {
                    mouseLeaveEventHandler2 = mouseLeaveEventHandler;
                    MouseLeaveEventHandler value2 = (MouseLeaveEventHandler)Delegate.Remove(mouseLeaveEventHandler2, value);
                    mouseLeaveEventHandler = Interlocked.CompareExchange(ref this.MouseLeaveEvent, value2, mouseLeaveEventHandler2);
                } while ((object)mouseLeaveEventHandler != (object)mouseLeaveEventHandler2);
            }
        }

        /// <summary>
        /// If a caller forwards every pointer movement, this list is invoked on each one, so its
        /// handlers run far more often than the click handlers.
        /// </summary>
        public event MouseMoveEventHandler MouseMove
        {
            add
            {
                MouseMoveEventHandler mouseMoveEventHandler = this.MouseMoveEvent;
                MouseMoveEventHandler mouseMoveEventHandler2;
                do
                {
                    mouseMoveEventHandler2 = mouseMoveEventHandler;
                    MouseMoveEventHandler value2 = (MouseMoveEventHandler)Delegate.Combine(mouseMoveEventHandler2, value);
                    mouseMoveEventHandler = Interlocked.CompareExchange(ref this.MouseMoveEvent, value2, mouseMoveEventHandler2);
                } while ((object)mouseMoveEventHandler != (object)mouseMoveEventHandler2);
            }
            remove
            {
                MouseMoveEventHandler mouseMoveEventHandler = this.MouseMoveEvent;
                MouseMoveEventHandler mouseMoveEventHandler2;
                do
                {
                    mouseMoveEventHandler2 = mouseMoveEventHandler;
                    MouseMoveEventHandler value2 = (MouseMoveEventHandler)Delegate.Remove(mouseMoveEventHandler2, value);
                    mouseMoveEventHandler = Interlocked.CompareExchange(ref this.MouseMoveEvent, value2, mouseMoveEventHandler2);
                } while ((object)mouseMoveEventHandler != (object)mouseMoveEventHandler2);
            }
        }

        /// <summary>
        /// Handlers receive DrawTreeNodeEventArgs. A DrawDefault value set by a handler is left for
        /// the caller to act on after OnDrawNode returns.
        /// </summary>
        public event DrawNodeEventHandler DrawNode
        {
            add
            {
                DrawNodeEventHandler drawNodeEventHandler = this.DrawNodeEvent;
                DrawNodeEventHandler drawNodeEventHandler2;
                do
                {
                    drawNodeEventHandler2 = drawNodeEventHandler;
                    DrawNodeEventHandler value2 = (DrawNodeEventHandler)Delegate.Combine(drawNodeEventHandler2, value);
                    drawNodeEventHandler = Interlocked.CompareExchange(ref this.DrawNodeEvent, value2, drawNodeEventHandler2);
                } while ((object)drawNodeEventHandler != (object)drawNodeEventHandler2);
            }
            remove
            {
                DrawNodeEventHandler drawNodeEventHandler = this.DrawNodeEvent;
                DrawNodeEventHandler drawNodeEventHandler2;
                do
                {
                    drawNodeEventHandler2 = drawNodeEventHandler;
                    DrawNodeEventHandler value2 = (DrawNodeEventHandler)Delegate.Remove(drawNodeEventHandler2, value);
                    drawNodeEventHandler = Interlocked.CompareExchange(ref this.DrawNodeEvent, value2, drawNodeEventHandler2);
                } while ((object)drawNodeEventHandler != (object)drawNodeEventHandler2);
            }
        }

        /// <summary>
        /// KeyEventArgs carries Handled and SuppressKeyPress. Handlers set them on the shared args,
        /// and OnKeyDown returns without reading them.
        /// </summary>
        public event KeyDownEventHandler KeyDown
        {
            add
            {
                KeyDownEventHandler keyDownEventHandler = this.KeyDownEvent;
                KeyDownEventHandler keyDownEventHandler2;
                do
                {
                    keyDownEventHandler2 = keyDownEventHandler;
                    KeyDownEventHandler value2 = (KeyDownEventHandler)Delegate.Combine(keyDownEventHandler2, value);
                    keyDownEventHandler = Interlocked.CompareExchange(ref this.KeyDownEvent, value2, keyDownEventHandler2);
                } while ((object)keyDownEventHandler != (object)keyDownEventHandler2);
            }
            remove
            {
                KeyDownEventHandler keyDownEventHandler = this.KeyDownEvent;
                KeyDownEventHandler keyDownEventHandler2;
                do
                {
                    keyDownEventHandler2 = keyDownEventHandler;
                    KeyDownEventHandler value2 = (KeyDownEventHandler)Delegate.Remove(keyDownEventHandler2, value);
                    keyDownEventHandler = Interlocked.CompareExchange(ref this.KeyDownEvent, value2, keyDownEventHandler2);
                } while ((object)keyDownEventHandler != (object)keyDownEventHandler2);
            }
        }

        /// <summary>
        /// Handlers receive KeyPressEventArgs with the typed character in KeyChar. Setting Handled
        /// is visible to the caller after OnKeyPress returns.
        /// </summary>
        public event KeyPressEventHandler KeyPress
        {
            add
            {
                KeyPressEventHandler keyPressEventHandler = this.KeyPressEvent;
                KeyPressEventHandler keyPressEventHandler2;
                do
                {
                    keyPressEventHandler2 = keyPressEventHandler;
                    KeyPressEventHandler value2 = (KeyPressEventHandler)Delegate.Combine(keyPressEventHandler2, value);
                    keyPressEventHandler = Interlocked.CompareExchange(ref this.KeyPressEvent, value2, keyPressEventHandler2);
                } while ((object)keyPressEventHandler != (object)keyPressEventHandler2);
            }
            remove
            {
                KeyPressEventHandler keyPressEventHandler = this.KeyPressEvent;
                KeyPressEventHandler keyPressEventHandler2;
                do
                {
                    keyPressEventHandler2 = keyPressEventHandler;
                    KeyPressEventHandler value2 = (KeyPressEventHandler)Delegate.Remove(keyPressEventHandler2, value);
                    keyPressEventHandler = Interlocked.CompareExchange(ref this.KeyPressEvent, value2, keyPressEventHandler2);
                } while ((object)keyPressEventHandler != (object)keyPressEventHandler2);
            }
        }

        /// <summary>
        /// Last accessor pair, using the same compare-and-swap loop over KeyUpEvent as the events
        /// above.
        /// </summary>
        public event KeyUpEventHandler KeyUp
        {
            add
            {
                KeyUpEventHandler keyUpEventHandler = this.KeyUpEvent;
                KeyUpEventHandler keyUpEventHandler2;
                do
                {
                    keyUpEventHandler2 = keyUpEventHandler;
                    KeyUpEventHandler value2 = (KeyUpEventHandler)Delegate.Combine(keyUpEventHandler2, value);
                    keyUpEventHandler = Interlocked.CompareExchange(ref this.KeyUpEvent, value2, keyUpEventHandler2);
                } while ((object)keyUpEventHandler != (object)keyUpEventHandler2);
            }
            remove
            {
                KeyUpEventHandler keyUpEventHandler = this.KeyUpEvent;
                KeyUpEventHandler keyUpEventHandler2;
                do
                {
                    keyUpEventHandler2 = keyUpEventHandler;
                    // Removing from a null field is allowed. Delegate.Remove with a null source
                    // returns null, so unsubscribing from an event with no handlers leaves it
                    // null.
                    KeyUpEventHandler value2 = (KeyUpEventHandler)Delegate.Remove(keyUpEventHandler2, value);
                    keyUpEventHandler = Interlocked.CompareExchange(ref this.KeyUpEvent, value2, keyUpEventHandler2);
                } while ((object)keyUpEventHandler != (object)keyUpEventHandler2);
            }
        }

        /// <summary>
        /// Raises BeforeExpand to every handler, with this node as sender. Being internal virtual,
        /// it can be called and overridden only from within this assembly. An override that skips
        /// the base call stops the event from reaching subscribers.
        /// </summary>
        internal virtual void OnBeforeExpand(TreeViewCancelEventArgs e)
        {
            // Reading the field once into a local keeps the list as it was at this moment. A
            // handler removed by another thread between the null check and the call cannot turn
            // the call into a NullReferenceException.
            BeforeExpandEventHandler beforeExpandEvent = this.BeforeExpandEvent;
            // With no subscribers the field is null, and the method returns without doing
            // anything.
            if (beforeExpandEvent != null)
            {
                // Handlers run in subscription order on the calling thread. If one throws, the
                // rest of the list does not run, and the exception propagates to the caller.
                // Whatever Cancel value the handlers leave in e is read, if at all, by that
                // caller.
                beforeExpandEvent(this, e);
            }
        }

        /// <summary>
        /// Same snapshot-then-invoke steps for AfterExpand; e is passed through untouched.
        /// </summary>
        internal virtual void OnAfterExpand(TreeViewEventArgs e)
        {
            AfterExpandEventHandler afterExpandEvent = this.AfterExpandEvent;
            if (afterExpandEvent != null)
            {
                afterExpandEvent(this, e);
            }
        }

        /// <summary>
        /// Raises BeforeCollapse. A handler that sets e.Cancel changes only the args object, since
        /// this method returns nothing and does not check it.
        /// </summary>
        internal virtual void OnBeforeCollapse(TreeViewCancelEventArgs e)
        {
            BeforeCollapseEventHandler beforeCollapseEvent = this.BeforeCollapseEvent;
            if (beforeCollapseEvent != null)
            {
                beforeCollapseEvent(this, e);
            }
        }

        /// <summary>
        /// Snapshot-then-invoke for AfterCollapse; does nothing when no handler is attached.
        /// </summary>
        internal virtual void OnAfterCollapse(TreeViewEventArgs e)
        {
            AfterCollapseEventHandler afterCollapseEvent = this.AfterCollapseEvent;
            if (afterCollapseEvent != null)
            {
                afterCollapseEvent(this, e);
            }
        }

        /// <summary>
        /// All handlers share one e, so the final Cancel value is whatever the last handler to
        /// touch it left. Example: h1 sets Cancel to true, h2 sets it to false, and the caller sees
        /// false.
        /// </summary>
        internal virtual void OnBeforeSelect(TreeViewCancelEventArgs e)
        {
            BeforeSelectEventHandler beforeSelectEvent = this.BeforeSelectEvent;
            if (beforeSelectEvent != null)
            {
                beforeSelectEvent(this, e);
            }
        }

        /// <summary>
        /// Raises AfterSelect from a snapshot of the list, so subscription changes made during the
        /// call apply from the next raise.
        /// </summary>
        internal virtual void OnAfterSelect(TreeViewEventArgs e)
        {
            AfterSelectEventHandler afterSelectEvent = this.AfterSelectEvent;
            if (afterSelectEvent != null)
            {
                afterSelectEvent(this, e);
            }
        }

        /// <summary>
        /// Raises AfterCheck with this node as sender; the checked state is read from the node, not
        /// from e.
        /// </summary>
        internal virtual void OnAfterCheck(TreeViewEventArgs e)
        {
            AfterCheckEventHandler afterCheckEvent = this.AfterCheckEvent;
            if (afterCheckEvent != null)
            {
                afterCheckEvent(this, e);
            }
        }

        /// <summary>
        /// Raises BeforeCheck. As with the other Before methods, any Cancel a handler sets stays in
        /// e for the caller.
        /// </summary>
        internal virtual void OnBeforeCheck(TreeViewCancelEventArgs e)
        {
            BeforeCheckEventHandler beforeCheckEvent = this.BeforeCheckEvent;
            if (beforeCheckEvent != null)
            {
                beforeCheckEvent(this, e);
            }
        }

        /// <summary>
        /// Raises AfterLabelEdit with the caller's NodeLabelEditEventArgs; handlers share it, so a
        /// CancelEdit set by one is seen by the next.
        /// </summary>
        internal virtual void OnAfterLabelEdit(NodeLabelEditEventArgs e)
        {
            AfterLabelEditEventHandler afterLabelEditEvent = this.AfterLabelEditEvent;
            if (afterLabelEditEvent != null)
            {
                afterLabelEditEvent(this, e);
            }
        }

        /// <summary>
        /// Raises BeforeLabelEdit. This method does not inspect CancelEdit, so the caller decides
        /// what a vetoed edit means.
        /// </summary>
        internal virtual void OnBeforeLabelEdit(NodeLabelEditEventArgs e)
        {
            BeforeLabelEditEventHandler beforeLabelEditEvent = this.BeforeLabelEditEvent;
            if (beforeLabelEditEvent != null)
            {
                beforeLabelEditEvent(this, e);
            }
        }

        /// <summary>
        /// Raises ItemDrag. It calls neither AllowDrop nor Drop, so drag notification and drop
        /// handling stay separate.
        /// </summary>
        internal virtual void OnItemDrag(ItemDragEventArgs e)
        {
            ItemDragEventHandler itemDragEvent = this.ItemDragEvent;
            if (itemDragEvent != null)
            {
                itemDragEvent(this, e);
            }
        }

        /// <summary>
        /// The sender passed is this node, whatever produced the original click, so a handler
        /// shared between nodes can cast sender to find which node fired.
        /// </summary>
        internal virtual void OnClick(EventArgs e)
        {
            ClickEventHandler clickEvent = this.ClickEvent;
            if (clickEvent != null)
            {
                clickEvent(this, e);
            }
        }

        /// <summary>
        /// Raises DoubleClick on its own; it does not also raise Click.
        /// </summary>
        internal virtual void OnDoubleClick(EventArgs e)
        {
            DoubleClickEventHandler doubleClickEvent = this.DoubleClickEvent;
            if (doubleClickEvent != null)
            {
                doubleClickEvent(this, e);
            }
        }

        /// <summary>
        /// Raises MouseClick with the caller's MouseEventArgs, unchanged.
        /// </summary>
        internal virtual void OnMouseClick(MouseEventArgs e)
        {
            MouseClickEventHandler mouseClickEvent = this.MouseClickEvent;
            if (mouseClickEvent != null)
            {
                mouseClickEvent(this, e);
            }
        }

        /// <summary>
        /// Raises MouseDoubleClick; like DoubleClick, it does not call the single-click method
        /// first.
        /// </summary>
        internal virtual void OnMouseDoubleClick(MouseEventArgs e)
        {
            MouseDoubleClickEventHandler mouseDoubleClickEvent = this.MouseDoubleClickEvent;
            if (mouseDoubleClickEvent != null)
            {
                mouseDoubleClickEvent(this, e);
            }
        }

        /// <summary>
        /// Raises MouseDown. Handlers that start a drag here would typically pair it with the
        /// MouseUp handler below.
        /// </summary>
        internal virtual void OnMouseDown(MouseEventArgs e)
        {
            MouseDownEventHandler mouseDownEvent = this.MouseDownEvent;
            if (mouseDownEvent != null)
            {
                mouseDownEvent(this, e);
            }
        }

        /// <summary>
        /// Raises MouseUp with the same snapshot-and-null-check steps.
        /// </summary>
        internal virtual void OnMouseUp(MouseEventArgs e)
        {
            MouseUpEventHandler mouseUpEvent = this.MouseUpEvent;
            if (mouseUpEvent != null)
            {
                mouseUpEvent(this, e);
            }
        }

        /// <summary>
        /// Raises MouseHover; handlers receive no position in e.
        /// </summary>
        internal virtual void OnMouseHover(EventArgs e)
        {
            MouseHoverEventHandler mouseHoverEvent = this.MouseHoverEvent;
            if (mouseHoverEvent != null)
            {
                mouseHoverEvent(this, e);
            }
        }

        /// <summary>
        /// Raises MouseEnter. The node stores no flag for it, so two calls in a row run the
        /// handlers twice.
        /// </summary>
        internal virtual void OnMouseEnter(EventArgs e)
        {
            MouseEnterEventHandler mouseEnterEvent = this.MouseEnterEvent;
            if (mouseEnterEvent != null)
            {
                mouseEnterEvent(this, e);
            }
        }

        /// <summary>
        /// Raises MouseLeave. Its handlers run independently of whether MouseEnter was raised
        /// before.
        /// </summary>
        internal virtual void OnMouseLeave(EventArgs e)
        {
            MouseLeaveEventHandler mouseLeaveEvent = this.MouseLeaveEvent;
            if (mouseLeaveEvent != null)
            {
                mouseLeaveEvent(this, e);
            }
        }

        /// <summary>
        /// Raises MouseMove. The whole list runs on each call, so slow handlers slow every movement
        /// the caller forwards.
        /// </summary>
        internal virtual void OnMouseMove(MouseEventArgs e)
        {
            MouseMoveEventHandler mouseMoveEvent = this.MouseMoveEvent;
            if (mouseMoveEvent != null)
            {
                mouseMoveEvent(this, e);
            }
        }

        /// <summary>
        /// Raises DrawNode. Painting happens only in the handlers, through the Graphics in e; this
        /// method draws nothing itself.
        /// </summary>
        internal virtual void OnDrawNode(DrawTreeNodeEventArgs e)
        {
            DrawNodeEventHandler drawNodeEvent = this.DrawNodeEvent;
            if (drawNodeEvent != null)
            {
                drawNodeEvent(this, e);
            }
        }

        /// <summary>
        /// Raises KeyDown; Handled or SuppressKeyPress set by handlers stay in e for the caller.
        /// </summary>
        internal virtual void OnKeyDown(KeyEventArgs e)
        {
            KeyDownEventHandler keyDownEvent = this.KeyDownEvent;
            if (keyDownEvent != null)
            {
                keyDownEvent(this, e);
            }
        }

        /// <summary>
        /// Raises KeyPress with the caller's KeyPressEventArgs.
        /// </summary>
        internal virtual void OnKeyPress(KeyPressEventArgs e)
        {
            KeyPressEventHandler keyPressEvent = this.KeyPressEvent;
            if (keyPressEvent != null)
            {
                keyPressEvent(this, e);
            }
        }

        /// <summary>
        /// Raises KeyUp, the last of the On methods, using the same copy, null check and invoke
        /// steps as the others.
        /// </summary>
        internal virtual void OnKeyUp(KeyEventArgs e)
        {
            KeyUpEventHandler keyUpEvent = this.KeyUpEvent;
            if (keyUpEvent != null)
            {
                keyUpEvent(this, e);
            }
        }

        /// <summary>
        /// Each event has its own nested delegate type, declared here in alphabetical order. Types
        /// with identical signatures, such as ClickEventHandler and DoubleClickEventHandler, are
        /// still distinct. A delegate instance of one cannot be added to another event without
        /// wrapping, though a method group converts to either.
        /// </summary>
        public delegate void AfterCheckEventHandler(object sender, TreeViewEventArgs e);

        public delegate void AfterCollapseEventHandler(object sender, TreeViewEventArgs e);

        public delegate void AfterExpandEventHandler(object sender, TreeViewEventArgs e);

        public delegate void AfterLabelEditEventHandler(object sender, NodeLabelEditEventArgs e);

        public delegate void AfterSelectEventHandler(object sender, TreeViewEventArgs e);

        /// <summary>
        /// The Before delegates take TreeViewCancelEventArgs, except BeforeLabelEditEventHandler,
        /// which takes NodeLabelEditEventArgs like its After counterpart.
        /// </summary>
        public delegate void BeforeCheckEventHandler(object sender, TreeViewCancelEventArgs e);

        public delegate void BeforeCollapseEventHandler(object sender, TreeViewCancelEventArgs e);

        public delegate void BeforeExpandEventHandler(object sender, TreeViewCancelEventArgs e);

        public delegate void BeforeLabelEditEventHandler(object sender, NodeLabelEditEventArgs e);

        public delegate void BeforeSelectEventHandler(object sender, TreeViewCancelEventArgs e);

        /// <summary>
        /// Click, DoubleClick, MouseEnter, MouseHover and MouseLeave handlers share the
        /// object-and-EventArgs shape of the standard EventHandler, yet an EventHandler instance is
        /// not assignable to them.
        /// </summary>
        public delegate void ClickEventHandler(object sender, EventArgs e);

        public delegate void DoubleClickEventHandler(object sender, EventArgs e);

        /// <summary>
        /// Signature used only by the DrawNode event and OnDrawNode.
        /// </summary>
        public delegate void DrawNodeEventHandler(object sender, DrawTreeNodeEventArgs e);

        public delegate void ItemDragEventHandler(object sender, ItemDragEventArgs e);

        public delegate void KeyDownEventHandler(object sender, KeyEventArgs e);

        public delegate void KeyPressEventHandler(object sender, KeyPressEventArgs e);

        public delegate void KeyUpEventHandler(object sender, KeyEventArgs e);

        /// <summary>
        /// The five Mouse delegates that carry position take MouseEventArgs; MouseClick is the
        /// first of them.
        /// </summary>
        public delegate void MouseClickEventHandler(object sender, MouseEventArgs e);

        public delegate void MouseDoubleClickEventHandler(object sender, MouseEventArgs e);

        public delegate void MouseDownEventHandler(object sender, MouseEventArgs e);

        public delegate void MouseEnterEventHandler(object sender, EventArgs e);

        public delegate void MouseHoverEventHandler(object sender, EventArgs e);

        public delegate void MouseLeaveEventHandler(object sender, EventArgs e);

        public delegate void MouseMoveEventHandler(object sender, MouseEventArgs e);

        /// <summary>
        /// Last of the nested delegate types, matching MouseUp and OnMouseUp.
        /// </summary>
        public delegate void MouseUpEventHandler(object sender, MouseEventArgs e);
    }
}
