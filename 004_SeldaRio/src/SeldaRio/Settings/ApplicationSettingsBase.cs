/*
 * Provides an abstract settings component whose subclasses do the storage work through
 * SaveToStorage, LoadFromStorage and SettingsExistInStorage, while this base wraps each operation
 * in events. Save and Load first raise a cancelable Before event, and they skip the storage call
 * and its After event when a handler leaves Cancel set. Load returns the loaded object rather than
 * changing this one, so Reload, FailSaveReload and ResetToDefault copy properties from a source
 * instance into this one through ObjectTools. FailSaveLoad adds recovery: it writes the current
 * values when storage is empty or unreadable, and it reports failures through events instead of
 * throwing. Turning AutoLoad on triggers that recovering reload, and AutoSave makes Dispose write
 * the settings.
 */
namespace SeldaRio.Settings
{
    using Microsoft.VisualBasic.CompilerServices;
    using SeldaRio.Tools;
    using System;
    using System.ComponentModel;
    using System.Runtime.CompilerServices;
    using System.Threading;

    public abstract class ApplicationSettingsBase : Component, INotifyPropertyChanged
    {
        private string _Name;
        /// <summary>
        /// Backing delegates for the events below. Each holds a multicast chain that is changed
        /// only through the compare-and-swap accessors, and each raiser reads it into a local
        /// before invoking it.
        /// </summary>
        private EventHandler<CancelEventArgs> BeforeSettingsLoadedEvent;
        private EventHandler AfterSettingsLoadedEvent;
        private EventHandler<CancelEventArgs> BeforeSettingsSavedEvent;
        private EventHandler AfterSettingsSavedEvent;
        private PropertyChangedEventHandler PropertyChangedEvent;
        private EventHandler<CancelEventArgs> BeforeNewFileCreatedEvent;
        private EventHandler AfterNewFileCreatedEvent;
        private EventHandler<ApplicationSettingsBaseExceptionEventArgs> AfterNewFileCreationFailedEvent;
        private EventHandler<CancelEventArgs> BeforeRepairFileEvent;
        private EventHandler AfterRepairFileEvent;
        private EventHandler<ApplicationSettingsBaseExceptionEventArgs> AfterRepairFileFailedEvent;
        /// <summary>
        /// Both flags start false; the AutoLoad setter acts on its own flag, and Dispose reads
        /// AutoSave.
        /// </summary>
        private bool _AutoLoad;
        private bool _AutoSave;

        /// <summary>
        /// Storage hooks for subclasses: SaveToStorage writes the current values, LoadFromStorage
        /// returns the instance that Load hands back, and SettingsExistInStorage lets FailSaveLoad
        /// choose between creating storage and loading from it.
        /// </summary>
        protected abstract void SaveToStorage();
        protected abstract ApplicationSettingsBase LoadFromStorage();
        protected abstract bool SettingsExistInStorage();

        [Category("Settings Handling")]
        public virtual string Name
        {
            get
            {
                return this._Name;
            }
            set
            {
                // CompareString with textCompare false is a binary, case-sensitive comparison in
                // which null and an empty string count as equal, so changing Name between those
                // two raises no notification.
                if (Operators.CompareString(this._Name, value, false) != 0)
                {
                    this._Name = value;
                    this.OnPropertyChanged("Name");
                }
            }
        }

        /// <summary>
        /// ResetToDefault needs the runtime subclass to have a public parameterless constructor;
        /// this one gives the name "Settings" with both auto flags off.
        /// </summary>
        public ApplicationSettingsBase()
        {
            this._Name = "Settings";
            this._AutoLoad = false;
            this._AutoSave = false;
        }

        public ApplicationSettingsBase(string name)
        {
            this._Name = "Settings";
            this._AutoLoad = false;
            this._AutoSave = false;
            // The default name is assigned first and then overwritten, so passing null leaves Name
            // null rather than "Settings".
            this._Name = name;
        }

        /// <summary>
        /// Does nothing at all when a BeforeSettingsSaved handler cancels. Exceptions from
        /// SaveToStorage propagate, and AfterSettingsSaved is then not raised.
        /// </summary>
        public void Save()
        {
            if (!this.OnBeforeSettingsSaved())
            {
                this.SaveToStorage();
                this.OnAfterSettingsSaved();
            }
        }

        /// <summary>
        /// Returns this unchanged when a BeforeSettingsLoaded handler cancels; otherwise it returns
        /// whatever LoadFromStorage produced, and this object's own properties are not touched
        /// here.
        /// </summary>
        public ApplicationSettingsBase Load()
        {
            ApplicationSettingsBase base2;
            if (this.OnBeforeSettingsLoaded())
            {
                base2 = this;
            }
            else
            {
                ApplicationSettingsBase base3 = this.LoadFromStorage();
                this.OnAfterSettingsLoaded();
                base2 = base3;
            }
            return base2;
        }

        public void Reload()
        {
            // Copies from the instance Load returns into this one; when loading is cancelled, Load
            // returns this, so the copy reads from and writes to the same object.
            ObjectTools.CopyPropertiesTo<ApplicationSettingsBase, ApplicationSettingsBase>(this.Load(), this);
        }

        public void ResetToDefault()
        {
            // Creates a fresh instance of the runtime subclass through its public parameterless
            // constructor, which supplies the defaults, and copies its properties onto this
            // object; a subclass without such a constructor makes Activator throw. GetObjectValue
            // passes a reference-type instance through as it is.
            ObjectTools.CopyPropertiesTo<object, ApplicationSettingsBase>(RuntimeHelpers.GetObjectValue(RuntimeHelpers.GetObjectValue(RuntimeHelpers.GetObjectValue(Activator.CreateInstance(base.GetType())))), this);
        }
        /// <summary>
        /// Add and remove run a lock-free loop: read the current chain, build a new one with
        /// Delegate.Combine or Remove, and publish it with CompareExchange only if the field still
        /// holds the snapshot. If another thread changed the field in between, the loop retries
        /// with the new value, so concurrent subscriptions are not lost. Every event in this class
        /// uses the same pattern.
        /// </summary>
        public event EventHandler<CancelEventArgs> BeforeSettingsLoaded
        {
            add
            {
                EventHandler<CancelEventArgs> handler2;
                EventHandler<CancelEventArgs> beforeSettingsLoadedEvent = this.BeforeSettingsLoadedEvent;
                do
                {
                    handler2 = beforeSettingsLoadedEvent;
                    EventHandler<CancelEventArgs> handler3 = (EventHandler<CancelEventArgs>)Delegate.Combine(handler2, value);
                    beforeSettingsLoadedEvent = Interlocked.CompareExchange<EventHandler<CancelEventArgs>>(ref this.BeforeSettingsLoadedEvent, handler3, handler2);
                }
                while (beforeSettingsLoadedEvent != handler2);
            }
            remove
            {
                EventHandler<CancelEventArgs> handler2;
                EventHandler<CancelEventArgs> beforeSettingsLoadedEvent = this.BeforeSettingsLoadedEvent;
                do
                {
                    handler2 = beforeSettingsLoadedEvent;
                    // Removing a handler that is not subscribed leaves the chain as it was;
                    // removing the last one sets the field back to null.
                    EventHandler<CancelEventArgs> handler3 = (EventHandler<CancelEventArgs>)Delegate.Remove(handler2, value);
                    beforeSettingsLoadedEvent = Interlocked.CompareExchange<EventHandler<CancelEventArgs>>(ref this.BeforeSettingsLoadedEvent, handler3, handler2);
                }
                while (beforeSettingsLoadedEvent != handler2);
            }
        }

        /// <summary>
        /// Raised after LoadFromStorage returns normally; not raised when loading is cancelled or
        /// throws.
        /// </summary>
        public event EventHandler AfterSettingsLoaded
        {
            add
            {
                EventHandler handler2;
                EventHandler afterSettingsLoadedEvent = this.AfterSettingsLoadedEvent;
                do
                {
                    handler2 = afterSettingsLoadedEvent;
                    EventHandler handler3 = (EventHandler)Delegate.Combine(handler2, value);
                    afterSettingsLoadedEvent = Interlocked.CompareExchange<EventHandler>(ref this.AfterSettingsLoadedEvent, handler3, handler2);
                }
                while (afterSettingsLoadedEvent != handler2);
            }
            remove
            {
                EventHandler handler2;
                EventHandler afterSettingsLoadedEvent = this.AfterSettingsLoadedEvent;
                do
                {
                    handler2 = afterSettingsLoadedEvent;
                    EventHandler handler3 = (EventHandler)Delegate.Remove(handler2, value);
                    afterSettingsLoadedEvent = Interlocked.CompareExchange<EventHandler>(ref this.AfterSettingsLoadedEvent, handler3, handler2);
                }
                while (afterSettingsLoadedEvent != handler2);
            }
        }

        /// <summary>
        /// Also fires when FailSaveLoad writes a new or repaired file, because those paths call
        /// Save. Cancelling here skips that write too, yet the AfterNewFileCreated or
        /// AfterRepairFile event is still raised.
        /// </summary>
        public event EventHandler<CancelEventArgs> BeforeSettingsSaved
        {
            add
            {
                EventHandler<CancelEventArgs> handler2;
                EventHandler<CancelEventArgs> beforeSettingsSavedEvent = this.BeforeSettingsSavedEvent;
                do
                {
                    handler2 = beforeSettingsSavedEvent;
                    EventHandler<CancelEventArgs> handler3 = (EventHandler<CancelEventArgs>)Delegate.Combine(handler2, value);
                    beforeSettingsSavedEvent = Interlocked.CompareExchange<EventHandler<CancelEventArgs>>(ref this.BeforeSettingsSavedEvent, handler3, handler2);
                }
                while (beforeSettingsSavedEvent != handler2);
            }
            remove
            {
                EventHandler<CancelEventArgs> handler2;
                EventHandler<CancelEventArgs> beforeSettingsSavedEvent = this.BeforeSettingsSavedEvent;
                do
                {
                    handler2 = beforeSettingsSavedEvent;
                    EventHandler<CancelEventArgs> handler3 = (EventHandler<CancelEventArgs>)Delegate.Remove(handler2, value);
                    beforeSettingsSavedEvent = Interlocked.CompareExchange<EventHandler<CancelEventArgs>>(ref this.BeforeSettingsSavedEvent, handler3, handler2);
                }
                while (beforeSettingsSavedEvent != handler2);
            }
        }

        /// <summary>
        /// Raised only after SaveToStorage returns normally.
        /// </summary>
        public event EventHandler AfterSettingsSaved
        {
            add
            {
                EventHandler handler2;
                EventHandler afterSettingsSavedEvent = this.AfterSettingsSavedEvent;
                do
                {
                    handler2 = afterSettingsSavedEvent;
                    EventHandler handler3 = (EventHandler)Delegate.Combine(handler2, value);
                    afterSettingsSavedEvent = Interlocked.CompareExchange<EventHandler>(ref this.AfterSettingsSavedEvent, handler3, handler2);
                }
                while (afterSettingsSavedEvent != handler2);
            }
            remove
            {
                EventHandler handler2;
                EventHandler afterSettingsSavedEvent = this.AfterSettingsSavedEvent;
                do
                {
                    handler2 = afterSettingsSavedEvent;
                    EventHandler handler3 = (EventHandler)Delegate.Remove(handler2, value);
                    afterSettingsSavedEvent = Interlocked.CompareExchange<EventHandler>(ref this.AfterSettingsSavedEvent, handler3, handler2);
                }
                while (afterSettingsSavedEvent != handler2);
            }
        }

        /// <summary>
        /// Raised by the Name, AutoLoad and AutoSave setters only when the value actually changes;
        /// subclasses can also raise it through OnPropertyChanged.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged
        {
            add
            {
                PropertyChangedEventHandler handler2;
                PropertyChangedEventHandler propertyChangedEvent = this.PropertyChangedEvent;
                do
                {
                    handler2 = propertyChangedEvent;
                    PropertyChangedEventHandler handler3 = (PropertyChangedEventHandler)Delegate.Combine(handler2, value);
                    propertyChangedEvent = Interlocked.CompareExchange<PropertyChangedEventHandler>(ref this.PropertyChangedEvent, handler3, handler2);
                }
                while (propertyChangedEvent != handler2);
            }
            remove
            {
                PropertyChangedEventHandler handler2;
                PropertyChangedEventHandler propertyChangedEvent = this.PropertyChangedEvent;
                do
                {
                    handler2 = propertyChangedEvent;
                    PropertyChangedEventHandler handler3 = (PropertyChangedEventHandler)Delegate.Remove(handler2, value);
                    propertyChangedEvent = Interlocked.CompareExchange<PropertyChangedEventHandler>(ref this.PropertyChangedEvent, handler3, handler2);
                }
                while (propertyChangedEvent != handler2);
            }
        }

        /// <summary>
        /// All subscribed handlers share one CancelEventArgs that starts with Cancel false, so a
        /// later handler can clear what an earlier one set, and the value left after the last
        /// handler decides. Reading the field into a local first means a handler removed by another
        /// thread between the check and the call cannot lead to invoking null. The other raisers
        /// follow the same shape.
        /// </summary>
        protected virtual bool OnBeforeSettingsLoaded()
        {
            CancelEventArgs e = new CancelEventArgs(false);
            EventHandler<CancelEventArgs> beforeSettingsLoadedEvent = this.BeforeSettingsLoadedEvent;
            if (beforeSettingsLoadedEvent != null)
            {
                beforeSettingsLoadedEvent(this, e);
            }
            return e.Cancel;
        }

        protected virtual void OnAfterSettingsLoaded()
        {
            EventHandler afterSettingsLoadedEvent = this.AfterSettingsLoadedEvent;
            if (afterSettingsLoadedEvent != null)
            {
                afterSettingsLoadedEvent(this, EventArgs.Empty);
            }
        }

        protected virtual bool OnBeforeSettingsSaved()
        {
            CancelEventArgs e = new CancelEventArgs(false);
            EventHandler<CancelEventArgs> beforeSettingsSavedEvent = this.BeforeSettingsSavedEvent;
            if (beforeSettingsSavedEvent != null)
            {
                beforeSettingsSavedEvent(this, e);
            }
            return e.Cancel;
        }

        /// <summary>
        /// Not virtual, unlike the other raisers; it is open to subclasses for notifying changes to
        /// their own properties.
        /// </summary>
        protected void OnPropertyChanged(string name)
        {
            PropertyChangedEventHandler propertyChangedEvent = this.PropertyChangedEvent;
            if (propertyChangedEvent != null)
            {
                propertyChangedEvent(this, new PropertyChangedEventArgs(name));
            }
        }

        protected virtual void OnAfterSettingsSaved()
        {
            EventHandler afterSettingsSavedEvent = this.AfterSettingsSavedEvent;
            if (afterSettingsSavedEvent != null)
            {
                afterSettingsSavedEvent(this, EventArgs.Empty);
            }
        }
        /// <summary>
        /// Raised by FailSaveLoad when SettingsExistInStorage reports nothing stored; cancelling
        /// leaves storage untouched and returns the object as it is.
        /// </summary>
        public event EventHandler<CancelEventArgs> BeforeNewFileCreated
        {
            add
            {
                EventHandler<CancelEventArgs> handler2;
                EventHandler<CancelEventArgs> beforeNewFileCreatedEvent = this.BeforeNewFileCreatedEvent;
                do
                {
                    handler2 = beforeNewFileCreatedEvent;
                    EventHandler<CancelEventArgs> handler3 = (EventHandler<CancelEventArgs>)Delegate.Combine(handler2, value);
                    beforeNewFileCreatedEvent = Interlocked.CompareExchange<EventHandler<CancelEventArgs>>(ref this.BeforeNewFileCreatedEvent, handler3, handler2);
                }
                while (beforeNewFileCreatedEvent != handler2);
            }
            remove
            {
                EventHandler<CancelEventArgs> handler2;
                EventHandler<CancelEventArgs> beforeNewFileCreatedEvent = this.BeforeNewFileCreatedEvent;
                do
                {
                    handler2 = beforeNewFileCreatedEvent;
                    EventHandler<CancelEventArgs> handler3 = (EventHandler<CancelEventArgs>)Delegate.Remove(handler2, value);
                    beforeNewFileCreatedEvent = Interlocked.CompareExchange<EventHandler<CancelEventArgs>>(ref this.BeforeNewFileCreatedEvent, handler3, handler2);
                }
                while (beforeNewFileCreatedEvent != handler2);
            }
        }

        /// <summary>
        /// Raised after the creation path's Save call returns without throwing.
        /// </summary>
        public event EventHandler AfterNewFileCreated
        {
            add
            {
                EventHandler handler2;
                EventHandler afterNewFileCreatedEvent = this.AfterNewFileCreatedEvent;
                do
                {
                    handler2 = afterNewFileCreatedEvent;
                    EventHandler handler3 = (EventHandler)Delegate.Combine(handler2, value);
                    afterNewFileCreatedEvent = Interlocked.CompareExchange<EventHandler>(ref this.AfterNewFileCreatedEvent, handler3, handler2);
                }
                while (afterNewFileCreatedEvent != handler2);
            }
            remove
            {
                EventHandler handler2;
                EventHandler afterNewFileCreatedEvent = this.AfterNewFileCreatedEvent;
                do
                {
                    handler2 = afterNewFileCreatedEvent;
                    EventHandler handler3 = (EventHandler)Delegate.Remove(handler2, value);
                    afterNewFileCreatedEvent = Interlocked.CompareExchange<EventHandler>(ref this.AfterNewFileCreatedEvent, handler3, handler2);
                }
                while (afterNewFileCreatedEvent != handler2);
            }
        }

        /// <summary>
        /// Carries the exception thrown by Save or by a creation-path event handler. The exception
        /// is not rethrown, so this event is the only sign of the failure.
        /// </summary>
        public event EventHandler<ApplicationSettingsBaseExceptionEventArgs> AfterNewFileCreationFailed
        {
            add
            {
                EventHandler<ApplicationSettingsBaseExceptionEventArgs> handler2;
                EventHandler<ApplicationSettingsBaseExceptionEventArgs> afterNewFileCreationFailedEvent = this.AfterNewFileCreationFailedEvent;
                do
                {
                    handler2 = afterNewFileCreationFailedEvent;
                    EventHandler<ApplicationSettingsBaseExceptionEventArgs> handler3 = (EventHandler<ApplicationSettingsBaseExceptionEventArgs>)Delegate.Combine(handler2, value);
                    afterNewFileCreationFailedEvent = Interlocked.CompareExchange<EventHandler<ApplicationSettingsBaseExceptionEventArgs>>(ref this.AfterNewFileCreationFailedEvent, handler3, handler2);
                }
                while (afterNewFileCreationFailedEvent != handler2);
            }
            remove
            {
                EventHandler<ApplicationSettingsBaseExceptionEventArgs> handler2;
                EventHandler<ApplicationSettingsBaseExceptionEventArgs> afterNewFileCreationFailedEvent = this.AfterNewFileCreationFailedEvent;
                do
                {
                    handler2 = afterNewFileCreationFailedEvent;
                    EventHandler<ApplicationSettingsBaseExceptionEventArgs> handler3 = (EventHandler<ApplicationSettingsBaseExceptionEventArgs>)Delegate.Remove(handler2, value);
                    afterNewFileCreationFailedEvent = Interlocked.CompareExchange<EventHandler<ApplicationSettingsBaseExceptionEventArgs>>(ref this.AfterNewFileCreationFailedEvent, handler3, handler2);
                }
                while (afterNewFileCreationFailedEvent != handler2);
            }
        }

        /// <summary>
        /// Raised when Load throws while settings exist in storage; cancelling returns the object
        /// without overwriting the stored data.
        /// </summary>
        public event EventHandler<CancelEventArgs> BeforeRepairFile
        {
            add
            {
                EventHandler<CancelEventArgs> handler2;
                EventHandler<CancelEventArgs> beforeRepairFileEvent = this.BeforeRepairFileEvent;
                do
                {
                    handler2 = beforeRepairFileEvent;
                    EventHandler<CancelEventArgs> handler3 = (EventHandler<CancelEventArgs>)Delegate.Combine(handler2, value);
                    beforeRepairFileEvent = Interlocked.CompareExchange<EventHandler<CancelEventArgs>>(ref this.BeforeRepairFileEvent, handler3, handler2);
                }
                while (beforeRepairFileEvent != handler2);
            }
            remove
            {
                EventHandler<CancelEventArgs> handler2;
                EventHandler<CancelEventArgs> beforeRepairFileEvent = this.BeforeRepairFileEvent;
                do
                {
                    handler2 = beforeRepairFileEvent;
                    EventHandler<CancelEventArgs> handler3 = (EventHandler<CancelEventArgs>)Delegate.Remove(handler2, value);
                    beforeRepairFileEvent = Interlocked.CompareExchange<EventHandler<CancelEventArgs>>(ref this.BeforeRepairFileEvent, handler3, handler2);
                }
                while (beforeRepairFileEvent != handler2);
            }
        }

        /// <summary>
        /// Raised after the current in-memory values have been saved over the storage that failed
        /// to load.
        /// </summary>
        public event EventHandler AfterRepairFile
        {
            add
            {
                EventHandler handler2;
                EventHandler afterRepairFileEvent = this.AfterRepairFileEvent;
                do
                {
                    handler2 = afterRepairFileEvent;
                    EventHandler handler3 = (EventHandler)Delegate.Combine(handler2, value);
                    afterRepairFileEvent = Interlocked.CompareExchange<EventHandler>(ref this.AfterRepairFileEvent, handler3, handler2);
                }
                while (afterRepairFileEvent != handler2);
            }
            remove
            {
                EventHandler handler2;
                EventHandler afterRepairFileEvent = this.AfterRepairFileEvent;
                do
                {
                    handler2 = afterRepairFileEvent;
                    EventHandler handler3 = (EventHandler)Delegate.Remove(handler2, value);
                    afterRepairFileEvent = Interlocked.CompareExchange<EventHandler>(ref this.AfterRepairFileEvent, handler3, handler2);
                }
                while (afterRepairFileEvent != handler2);
            }
        }

        /// <summary>
        /// Reports an exception from the repair attempt, including one thrown by a BeforeRepairFile
        /// or AfterRepairFile handler; the load exception that started the repair is not passed on.
        /// </summary>
        public event EventHandler<ApplicationSettingsBaseExceptionEventArgs> AfterRepairFileFailed
        {
            add
            {
                EventHandler<ApplicationSettingsBaseExceptionEventArgs> handler2;
                EventHandler<ApplicationSettingsBaseExceptionEventArgs> afterRepairFileFailedEvent = this.AfterRepairFileFailedEvent;
                do
                {
                    handler2 = afterRepairFileFailedEvent;
                    EventHandler<ApplicationSettingsBaseExceptionEventArgs> handler3 = (EventHandler<ApplicationSettingsBaseExceptionEventArgs>)Delegate.Combine(handler2, value);
                    afterRepairFileFailedEvent = Interlocked.CompareExchange<EventHandler<ApplicationSettingsBaseExceptionEventArgs>>(ref this.AfterRepairFileFailedEvent, handler3, handler2);
                }
                while (afterRepairFileFailedEvent != handler2);
            }
            remove
            {
                EventHandler<ApplicationSettingsBaseExceptionEventArgs> handler2;
                EventHandler<ApplicationSettingsBaseExceptionEventArgs> afterRepairFileFailedEvent = this.AfterRepairFileFailedEvent;
                do
                {
                    handler2 = afterRepairFileFailedEvent;
                    EventHandler<ApplicationSettingsBaseExceptionEventArgs> handler3 = (EventHandler<ApplicationSettingsBaseExceptionEventArgs>)Delegate.Remove(handler2, value);
                    afterRepairFileFailedEvent = Interlocked.CompareExchange<EventHandler<ApplicationSettingsBaseExceptionEventArgs>>(ref this.AfterRepairFileFailedEvent, handler3, handler2);
                }
                while (afterRepairFileFailedEvent != handler2);
            }
        }

        /// <summary>
        /// Follows the same shared-args rule as OnBeforeSettingsLoaded; true means a handler asked
        /// to skip creating storage.
        /// </summary>
        protected virtual bool OnBeforeNewFileCreated()
        {
            CancelEventArgs e = new CancelEventArgs(false);
            EventHandler<CancelEventArgs> beforeNewFileCreatedEvent = this.BeforeNewFileCreatedEvent;
            if (beforeNewFileCreatedEvent != null)
            {
                beforeNewFileCreatedEvent(this, e);
            }
            return e.Cancel;
        }

        protected virtual void OnAfterNewFileCreated()
        {
            EventHandler afterNewFileCreatedEvent = this.AfterNewFileCreatedEvent;
            if (afterNewFileCreatedEvent != null)
            {
                afterNewFileCreatedEvent(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Creates one event args object per raise, and every handler receives that same instance.
        /// </summary>
        protected virtual void OnAfterNewFileCreationFailed(Exception ex)
        {
            EventHandler<ApplicationSettingsBaseExceptionEventArgs> afterNewFileCreationFailedEvent = this.AfterNewFileCreationFailedEvent;
            if (afterNewFileCreationFailedEvent != null)
            {
                afterNewFileCreationFailedEvent(this, new ApplicationSettingsBaseExceptionEventArgs(ex));
            }
        }

        /// <summary>
        /// True tells FailSaveLoad to leave the storage that failed to load as it is.
        /// </summary>
        protected virtual bool OnBeforeRepairFile()
        {
            CancelEventArgs e = new CancelEventArgs(false);
            EventHandler<CancelEventArgs> beforeRepairFileEvent = this.BeforeRepairFileEvent;
            if (beforeRepairFileEvent != null)
            {
                beforeRepairFileEvent(this, e);
            }
            return e.Cancel;
        }

        protected virtual void OnAfterRepairFile()
        {
            EventHandler afterRepairFileEvent = this.AfterRepairFileEvent;
            if (afterRepairFileEvent != null)
            {
                afterRepairFileEvent(this, EventArgs.Empty);
            }
        }

        protected virtual void OnAfterRepairFileFailed(Exception ex)
        {
            EventHandler<ApplicationSettingsBaseExceptionEventArgs> afterRepairFileFailedEvent = this.AfterRepairFileFailedEvent;
            if (afterRepairFileFailedEvent != null)
            {
                afterRepairFileFailedEvent(this, new ApplicationSettingsBaseExceptionEventArgs(ex));
            }
        }

        /// <summary>
        /// Works on the in-memory values as they are when called, and these act as the content for
        /// new or repaired storage. Exceptions from SettingsExistInStorage itself are outside every
        /// try block and propagate to the caller.
        /// </summary>
        public ApplicationSettingsBase FailSaveLoad()
        {
            // First case, nothing stored: try to write the current values as new storage.
            if (!this.SettingsExistInStorage())
            {
                try
                {
                    if (this.OnBeforeNewFileCreated())
                    {
                        return this;
                    }
                    // Save raises its own Before and After save events inside this creation step.
                    this.Save();
                    this.OnAfterNewFileCreated();
                }
                catch (Exception exception1)
                {
                    ProjectData.SetProjectError(exception1);
                    Exception ex = exception1;
                    // The failure is reported rather than rethrown, and the method still returns
                    // this.
                    this.OnAfterNewFileCreationFailed(ex);
                    ProjectData.ClearProjectError();
                }
                return this;
            }
            // Second case, something stored: return whatever Load gives, which is this when
            // BeforeSettingsLoaded cancels.
            try
            {
                return this.Load();
            }
            catch (Exception exception2)
            {
                // Load threw, either from LoadFromStorage or from a load event handler; the repair
                // overwrites storage with the current values.
                ProjectData.SetProjectError(exception2);
                try
                {
                    if (this.OnBeforeRepairFile())
                    {
                        // The error state is cleared before this early return because the clear
                        // further down is skipped on this path.
                        ProjectData.ClearProjectError();
                        return this;
                    }
                    this.Save();
                    this.OnAfterRepairFile();
                }
                catch (Exception exception3)
                {
                    ProjectData.SetProjectError(exception3);
                    Exception ex = exception3;
                    // Only the repair's own exception reaches handlers here.
                    this.OnAfterRepairFileFailed(ex);
                    ProjectData.ClearProjectError();
                }
                ProjectData.ClearProjectError();
            }
            // Reached only after a failed load whose repair was not cancelled, whether or not the
            // repair succeeded, so the caller gets the unchanged in-memory object.
            return this;
        }

        public void FailSaveReload()
        {
            // Copies the recovered values into this object; when FailSaveLoad returned this, the
            // copy reads from and writes to the same object.
            ObjectTools.CopyPropertiesTo<ApplicationSettingsBase, ApplicationSettingsBase>(this.FailSaveLoad(), this);
        }
        [Category("Settings Handling")]
        public virtual bool AutoLoad
        {
            get
            {
                return this._AutoLoad;
            }
            set
            {
                if (this._AutoLoad != value)
                {
                    // Only switching on triggers a reload, and it runs before the flag is stored,
                    // so AutoLoad still reads false during the reload. If the reload throws, the
                    // flag stays unchanged and no notification is raised. Switching off just
                    // records the value.
                    if (value)
                    {
                        this.FailSaveReload();
                    }
                    this._AutoLoad = value;
                    this.OnPropertyChanged("AutoLoad");
                }
            }
        }

        [Category("Settings Handling")]
        public virtual bool AutoSave
        {
            get
            {
                return this._AutoSave;
            }
            set
            {
                // Changing AutoSave has no immediate effect; only Dispose reads it.
                if (this._AutoSave != value)
                {
                    this._AutoSave = value;
                    this.OnPropertyChanged("AutoSave");
                }
            }
        }

        /// <summary>
        /// The save runs for either value of disposing, and only after the base component's own
        /// cleanup.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            base.Dispose(disposing);
            if (this.AutoSave)
            {
                try
                {
                    // Every exception from saving, including those from save event handlers, is
                    // swallowed, so disposal does not throw from this step.
                    this.Save();
                }
                catch (Exception exception1)
                {
                    ProjectData.SetProjectError(exception1);
                    Exception ex = exception1;
                    ProjectData.ClearProjectError();
                }
            }
        }

        /// <summary>
        /// Event data for the two failure events. The Exception property is settable, so one
        /// handler can replace what later handlers see.
        /// </summary>
        public class ApplicationSettingsBaseExceptionEventArgs : EventArgs
        {
            private Exception _ex;

            public Exception Exception
            {
                get
                {
                    return this._ex;
                }
                set
                {
                    this._ex = value;
                }
            }
            public ApplicationSettingsBaseExceptionEventArgs(Exception ex)
            {
                this._ex = ex;
            }
        }
    }
}
