// Stand-in for the SCADA runtime's client API: a variable of the runtime as a module sees it (value, state, mode
// and their events), the group that holds it, and the two collections that attach them to an ApplicationIntf.
using System;
using System.Collections.ObjectModel;
using Velvibex.GaldaTia.Types;

namespace Velvibex.GaldaTia.GpClientIntf
{
    public class ValueItem
    {
        private object value;
        private ItemMode mode;
        internal bool Pending;

        public string ItemName { get; set; }
        public ItemGroup Group { get; internal set; }
        public ItemState State { get; internal set; }
        public DateTime LastChange { get; internal set; }

        /// <summary>Setting it registers the item with the runtime (SubOnChange bit: also its changes).</summary>
        public ItemMode Mode
        {
            get { return mode; }
            set { mode = value; if (App != null) App.Register(this); }
        }

        /// <summary>Writing sends the value to the runtime once the item's group is attached to a connected interface.</summary>
        public object Value
        {
            get { return value; }
            set { this.value = value; if (App != null) App.Write(this, value); }
        }

        public event EventHandler OnValue;
        public event EventHandler OnStateChange;
        public event EventHandler OnError;

        internal ApplicationIntf App { get { return Group == null ? null : Group._AppIntf; } }
        internal string Key { get { return Group.GroupName + ":" + ItemName; } }

        /// <summary>Called on the interface's event thread with what the runtime sent.</summary>
        internal void Update(object newValue, DateTime changed, ItemState newState, bool raiseValue)
        {
            if ((newState & ItemState.ContainsValue) != 0) { value = newValue; LastChange = changed; }
            SetState(newState);
            if (raiseValue && OnValue != null) OnValue(this, EventArgs.Empty);
        }

        internal void SetState(ItemState newState)
        {
            if (State == newState) return;
            State = newState;
            if (OnStateChange != null) OnStateChange(this, EventArgs.Empty);
        }

        internal void RaiseError()
        {
            if (OnError != null) OnError(this, EventArgs.Empty);
        }
    }

    public class ItemGroup
    {
        public ItemGroup() { Items = new ValueItemCollection(this); }

        public string GroupName { get; set; }
        public ItemGroupMode Mode { get; set; }
        public ValueItemCollection Items { get; private set; }
        public ApplicationIntf _AppIntf { get; internal set; }
        public event EventHandler OnError;

        internal void RaiseError()
        {
            if (OnError != null) OnError(this, EventArgs.Empty);
        }
    }

    public class ValueItemCollection : Collection<ValueItem>
    {
        private readonly ItemGroup group;
        internal ValueItemCollection(ItemGroup group) { this.group = group; }

        protected override void InsertItem(int index, ValueItem item)
        {
            lock (ApplicationIntf.Sync) base.InsertItem(index, item);
            item.Group = group;
            if (group._AppIntf != null) group._AppIntf.Register(item);
        }

        protected override void RemoveItem(int index)
        {
            ValueItem item = this[index];
            lock (ApplicationIntf.Sync) base.RemoveItem(index);
            if (group._AppIntf != null) group._AppIntf.Unregister(item);
            item.Group = null;
        }
    }

    public class ItemGroupCollection : Collection<ItemGroup>
    {
        private readonly ApplicationIntf app;
        internal ItemGroupCollection(ApplicationIntf app) { this.app = app; }

        protected override void InsertItem(int index, ItemGroup group)
        {
            lock (ApplicationIntf.Sync) base.InsertItem(index, group);
            group._AppIntf = app;
            foreach (ValueItem item in group.Items) app.Register(item);
        }

        protected override void RemoveItem(int index)
        {
            ItemGroup group = this[index];
            lock (ApplicationIntf.Sync) base.RemoveItem(index);
            foreach (ValueItem item in group.Items) app.Unregister(item);
            group._AppIntf = null;
        }
    }
}
