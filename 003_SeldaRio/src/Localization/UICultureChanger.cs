/*
 * Switches the thread's cultures and then reapplies designer resources to open forms and chosen
 * controls, so a running WinForms UI changes language without being recreated. ChangeCulture sets
 * the cultures, walks Application.OpenForms and IncludeControls, and raises the static
 * UICultureChanged event. Localization descends from each form through its controls, its tool
 * strip items and the non-control components found by reflecting over fields, and each user
 * control's subtree uses that user control's own resources. IgnoreTypes, IncludeControls and
 * SpecialHandling are shared static lists that callers configure before changing the culture.
 */
using System;
using Microsoft.VisualBasic;
using System.Collections.Generic;
using System.Reflection;
using System.ComponentModel;
using System.Diagnostics;
using System.Threading;
using System.Windows.Forms;
using System.Globalization;

namespace SeldaRio.Localization
{
    /// <summary>
    /// Carries the culture before and after a change to UICultureChanged subscribers.
    /// </summary>
    public class UICultureChangedEventArgs : EventArgs
    {
        private CultureInfo _OldCulture;
        public CultureInfo OldCulture
        {
            get
            {
                return _OldCulture;
            }
        }

        private CultureInfo _NewCulture;
        public CultureInfo NewCulture
        {
            get
            {
                return _NewCulture;
            }
        }

        public UICultureChangedEventArgs(CultureInfo OldCulture, CultureInfo NewCulture)
        {
            _OldCulture = OldCulture;
            _NewCulture = NewCulture;
        }
    }

    /// <summary>
    ///  This Class Helps chaning the UI Culture.
    /// </summary>
    /// <remarks></remarks>
    public class UICultureChanger
    {
        public delegate void UICultureChangedEventHandler(object sender, UICultureChangedEventArgs e);


        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private static UICultureChangedEventHandler UICultureChangedEvent;
        /// <summary>
        /// A list of all the types that are excluded.
        /// </summary>
        /// <returns></returns>
        /// <remarks></remarks>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private static List<Type> _IgnoreTypes;

        /// <summary>
        /// A list of all controls that will get a new culture when ChangeCulture is called
        /// </summary>
        /// <returns></returns>
        /// <remarks></remarks>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private static List<Control> _IncludeControls;

        /// <summary>
        ///  A list of all the special handling rules.
        /// </summary>
        /// <returns></returns>
        /// <remarks></remarks>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private static List<ControlSpecialHandlingRule> _SpecialHandling;

        static UICultureChanger()
        {
            // All three lists start empty so the loops in ChangeCulture and ApplyCultureToControl
            // run without null checks; any list assigned later through the setters must also be
            // non-null.
            IgnoreTypes = new List<Type>();
            IncludeControls = new List<Control>();
            SpecialHandling = new List<ControlSpecialHandlingRule>();
        }

        public static event UICultureChangedEventHandler UICultureChanged
        {
            add
            {
                // Same compare-and-swap retry loop as the LocalizedText events, applied to the
                // static field.
                UICultureChangedEventHandler UICultureChangedEvent = UICultureChanger.UICultureChangedEvent;
                UICultureChangedEventHandler UICultureChangedEvent2;
                do
                {
                    UICultureChangedEvent2 = UICultureChangedEvent;
                    UICultureChangedEventHandler value2 = (UICultureChangedEventHandler)Delegate.Combine(UICultureChangedEvent2, value);
                    UICultureChangedEvent = Interlocked.CompareExchange(ref UICultureChanger.UICultureChangedEvent, value2, UICultureChangedEvent2);
                }
                while (UICultureChangedEvent != UICultureChangedEvent2);
            }
            remove
            {
                UICultureChangedEventHandler UICultureChangedEvent = UICultureChanger.UICultureChangedEvent;
                UICultureChangedEventHandler UICultureChangedEvent2;
                do
                {
                    UICultureChangedEvent2 = UICultureChangedEvent;
                    UICultureChangedEventHandler value2 = (UICultureChangedEventHandler)Delegate.Remove(UICultureChangedEvent2, value);
                    UICultureChangedEvent = Interlocked.CompareExchange(ref UICultureChanger.UICultureChangedEvent, value2, UICultureChangedEvent2);
                }
                while (UICultureChangedEvent != UICultureChangedEvent2);
            }
        }

        public static List<Type> IgnoreTypes
        {
            get
            {
                return _IgnoreTypes;
            }
            set
            {
                _IgnoreTypes = value;
            }
        }

        public static List<Control> IncludeControls
        {
            get
            {
                return _IncludeControls;
            }
            set
            {
                _IncludeControls = value;
            }
        }

        public static List<ControlSpecialHandlingRule> SpecialHandling
        {
            get
            {
                return _SpecialHandling;
            }
            set
            {
                _SpecialHandling = value;
            }
        }

        private UICultureChanger()
        {
        }

        public static void ChangeCulture(CultureInfo Culture)
        {
            // Captured before any change so the event reports the real previous UI culture even
            // when the switch fails partway.
            var oldCulture = CultureInfo.CurrentUICulture;
            try
            {
               // The UI culture, which drives resource lookup, takes the name as given, while the
               // formatting culture needs a specific culture. Passing neutral de sets the UI
               // culture to de and formatting to the machine's installed German variant if there
               // is one, otherwise to what CreateSpecificCulture returns (de-DE).
               SeldaRio.My.MyProject.Application.ChangeUICulture(Culture.Name);
               SeldaRio.My.MyProject.Application.ChangeCulture(
                    UICultureChanger.GetSpecificCultureFromNeutralCulture(Culture).Name);

                foreach (Form openForm in Application.OpenForms)
                {
                    // A foreach iteration variable can't be passed by ref, so the form is copied
                    // to a local first.
                    Form frm = openForm;
                    ApplyCultureToForm(ref frm);
                }

                // Controls registered in IncludeControls are localized one by one after every open
                // form, each resolved through ApplyCultureToControl(Control).
                foreach (Control Control in IncludeControls)
                    ApplyCultureToControl(Control);
            }
            catch (Exception ex)
            {
                throw;
            }
            finally
            {
                // Raised from finally, so subscribers hear of the attempt even when localizing
                // threw; the sender is null, and NewCulture is whatever UI culture is current at
                // that moment.
                UICultureChangedEventHandler UICultureChangedEvent = UICultureChanger.UICultureChangedEvent;
                UICultureChangedEvent?.Invoke(null, new UICultureChangedEventArgs(oldCulture, CultureInfo.CurrentUICulture));
            }

        }

        public static void ChangeCulture(string CultureName)
        {
            UICultureChanger.ChangeCulture(new CultureInfo(CultureName));
        }

        public static void ApplyCultureToForm(ref Form Form)
        {
            try
            {
                // Layout is suspended for the whole pass so the many size and location changes
                // lead to one relayout at ResumeLayout(true), which sits in finally and runs even
                // if a control throws.
                Form.SuspendLayout();

                var ResourceManager = new InternalComponentResourceManager(Form.GetType());
                ResourceManager.ApplyResources(Form, Form.Name);

                // The caption is read under $this.Text, the key the designer uses for the form
                // itself, and applied unless the lookup returns an empty string.
                string apptitle = ResourceManager.GetString("$this.Text");
                if (string.Compare(apptitle, "", false) != 0)
                    Form.Text = apptitle;

                // Only top-level controls are passed here; each call recurses into its own
                // children and shares the form's resource manager.
                foreach (Control Control in Form.Controls)
                    ApplyCultureToControl(Control, Control.GetType(), ResourceManager);

                // Non-control components held in the form's fields, such as tooltips or grid
                // columns, are localized by field name; an exception from one is discarded and the
                // loop moves on.
                foreach (var fndComponent in GetComponents(Form, Form.GetType()))
                {
                    try
                    {
                        ApplyCultureToComponent(fndComponent);
                    }
                    catch (Exception ex)
                    {
                    }
                }
            }
            finally
            {
                Form.ResumeLayout(true);
            }
        }

        public static void ApplyCultureToControl(Control Control)
        {
            // FindForm returns null for a control not sited on a form; such a control is read
            // from its own type's resources.
            Form Form = Control.FindForm();
            if (Form == null)
            {
                ApplyCultureToControl(Control, Control.GetType(), new InternalComponentResourceManager(Control.GetType()));
                return;
            }

            // For a control on a form, the form's own resources are reapplied first. The control
            // is then localized against the form type's resources, where the designer stores the
            // keys of the controls on that form.
            var Resources = new InternalComponentResourceManager(Form.GetType());
            Resources.ApplyResources(Form, Form.Name);

            ApplyCultureToControl(Control, Control.GetType(), Resources);
        }

        public static void ApplyCultureToControl(Control Control, Type type, ComponentResourceManager Resources)
        {
            // A MissingManifestResourceException anywhere in this pass, for example from a type
            // that has no resources, ends it quietly and skips the remaining children and items;
            // layout still resumes in finally.
            try
            {
                // The check compares the exact runtime type, so subclasses of an ignored type are
                // still processed; a skipped control's children are skipped as well.
                if (IgnoreTypes.Contains(Control.GetType()))
                    return;
                Control.SuspendLayout();
                // A user control keeps its children's texts in its own resources, so from here on
                // Resources refers to the user control type's manager. The reassignment also
                // applies to the child loop below.
                if (type.IsSubclassOf(typeof(UserControl)))
                {
                    Resources = new InternalComponentResourceManager(type);

                    foreach (FoundLocalizedObject fndComponent in GetComponents(Control, type))
                    {
                        try
                        {
                            ApplyCultureToComponent(fndComponent);
                        }
                        catch (Exception ex)
                        {
                        }
                    }

                    // For an inherited user control, for example MyPanel deriving from BasePanel
                    // deriving from UserControl, the same control is processed again against
                    // BasePanel's resources, so controls and fields declared in the base class get
                    // localized too. The walk stops once the base is Control or UserControl.
                    if (!(object.ReferenceEquals(type.BaseType, typeof(Control)) | object.ReferenceEquals(type.BaseType, typeof(UserControl))))
                    {
                        try
                        {
                            ApplyCultureToControl(Control, type.BaseType,
                                (ComponentResourceManager)new InternalComponentResourceManager(type.BaseType));
                        }
                        catch (Exception ex)
                        {
                        }
                    }
                }

                // ApplyResources looks up the control's properties with its Name as prefix, e.g.
                // okButton.Text for a control named okButton.
                Resources.ApplyResources(Control, Control.Name);

                // Rules run after the control's own properties are set but before its children are
                // localized.
                foreach (ControlSpecialHandlingRule rule in SpecialHandling)
                    rule.Handle(Control);

                // Children receive the current Resources, so controls inside a user control
                // resolve against that user control's resources.
                foreach (Control Con in Control.Controls)
                    ApplyCultureToControl(Con, Con.GetType(), Resources);

                // ToolStrip items aren't Controls, so they never appear in Controls and need their
                // own walk. MenuStrip derives from ToolStrip, so both branches do the same work.
                if (Control is MenuStrip)
                {
                    MenuStrip MenuStrip = (MenuStrip)Control;

                    foreach (ToolStripItem item in MenuStrip.Items)
                        ApplyCultureToToolStripItem(item, Resources);
                }
                else if (Control is ToolStrip)
                {
                    ToolStrip ToolStrip = (ToolStrip)Control;

                    foreach (ToolStripItem item in ToolStrip.Items)
                        ApplyCultureToToolStripItem(item, Resources);
                }
            }
            catch (System.Resources.MissingManifestResourceException mex)
            {
            }
            catch (Exception ex)
            {
                throw;
            }
            finally
            {
                Control.ResumeLayout();
            }
        }

        private static void ApplyCultureToToolStripItem(ToolStripItem Item, ComponentResourceManager Resources)
        {
            // Items use the same Name.Property keys, and nested menu items reuse the manager of
            // the strip that owns them. For File > Recent > item1, each item is applied in turn,
            // parent first.
            Resources.ApplyResources(Item, Item.Name);

            if (Item is ToolStripMenuItem)
            {
                ToolStripMenuItem MenuItem = (ToolStripMenuItem)Item;
                foreach (ToolStripItem subItem in MenuItem.DropDown.Items)
                    ApplyCultureToToolStripItem(subItem, Resources);
            }
        }

        private static List<FoundLocalizedObject> GetComponents(object Obj, Type type)
        {
            var Components = new List<FoundLocalizedObject>();
            var Fields = new List<FieldInfo>();

            // DeclaredOnly limits the scan to fields declared on this exact type, which is why
            // inherited user controls are walked again for each base type.
            Fields.AddRange(type.GetFields(BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.DeclaredOnly));

            foreach (var Field in Fields)
            {
                // Control fields are skipped because those controls are reached through the
                // Controls tree; ImageList fields are skipped as well.
                if (Field.FieldType.IsSubclassOf(typeof(Control)))
                {
                    continue;
                }
                if (object.ReferenceEquals(Field.FieldType, typeof(ImageList)))
                {
                    continue;
                }
                // Fields whose value is null are ignored. DataGridViewColumn does not derive from
                // Component, so columns need the separate branch below, which matches only fields
                // whose type's direct base is DataGridViewColumn, such as
                // DataGridViewTextBoxColumn.
                if (Field.FieldType.IsSubclassOf(typeof(Component)))
                {
                    Component Component = Field.GetValue(Obj) as Component;
                    if (Component != null)
                        Components.Add(new FoundLocalizedObject(Component, Field));
                }
                else if (object.ReferenceEquals(Field.FieldType.BaseType, typeof(DataGridViewColumn)))
                {
                    var GridViewColumn = Field.GetValue(Obj) as DataGridViewColumn;
                    if (GridViewColumn != null)
                        Components.Add(new FoundLocalizedObject(GridViewColumn, Field));
                }
            }
            return Components;
        }

        private static void ApplyCultureToComponent(FoundLocalizedObject fndComponent)
        {
            // The field name is the resource key prefix, with one leading underscore dropped: a
            // field _toolTip1 looks up toolTip1.* entries.
            var Name = fndComponent.FieldInfo.Name;
            if (Name.StartsWith("_"))
                Name = Name.Remove(0, 1);

            // Resources come from the type that declares the field, so a component declared in a
            // base form is read from the base form's resources.
            var Resources = new InternalComponentResourceManager(fndComponent.FieldInfo.DeclaringType);
            Resources.ApplyResources(fndComponent.Object, Name);

            foreach (var subFndComponent in GetComponents(fndComponent, fndComponent.GetType()))
            {
                try
                {
                    ApplyCultureToComponent(subFndComponent);
                }
                catch (Exception ex)
                {
                }
            }
        }

        private class FoundLocalizedObject
        {
            public object _obj;
            public object Object
            {
                get
                {
                    return _obj;
                }
                set
                {
                    _obj = value;
                }
            }
            public System.Reflection.FieldInfo _FieldInfo;
            public System.Reflection.FieldInfo FieldInfo
            {
                get
                {
                    return _FieldInfo;
                }
                set
                {
                    _FieldInfo = value;
                }
            }

            public FoundLocalizedObject(object obj, System.Reflection.FieldInfo FieldInfo)
            {
                _obj = obj;
                _FieldInfo = FieldInfo;
            }
        }

        /// <summary>
        ///  Returns the installed UI culture of the machine if it is a variant of the given neutral culture, otherwise
        ///  the specific culture created for it, or the invariant culture if none can be created. If the Culture parameter
        ///  is not a neutral culture it will be returned back.
        /// </summary>
        /// <param name="culture">The culture from which we need the specific Culture.</param>
        /// <returns></returns>
        /// <remarks></remarks>
        public static CultureInfo GetSpecificCultureFromNeutralCulture(CultureInfo culture)
        {
            if (culture.IsNeutralCulture)
            {
                if (!CultureInfo.InstalledUICulture.IsNeutralCulture)
                {
                    // If the machine's installed UI culture is en-GB and en is requested, en-GB is
                    // returned, keeping the local regional variant; otherwise
                    // CreateSpecificCulture picks one, e.g. en-US.
                    if (string.Compare(CultureInfo.InstalledUICulture.Parent.Name, culture.Name) == 0)
                        return CultureInfo.InstalledUICulture;
                }
                try
                {
                    return CultureInfo.CreateSpecificCulture(culture.Name);
                }
                catch (Exception e)
                {
                    // If no specific culture can be created for the name, formatting falls back to
                    // the invariant culture.
                    return CultureInfo.InvariantCulture;
                }
            }
            return culture;
        }


        /// <summary>
        ///  Returns the Neutral CultureInfo of a specific culture, if that culture is already
        ///  neutral, that culture will be returned back.
        /// </summary>
        /// <param name="culture">The culture object for which we need the neutral culture.</param>
        /// <returns></returns>
        /// <remarks></remarks>
        public static CultureInfo GetNeutralCultureFromSpecificCulture(CultureInfo culture)
        {
            // For example, de-CH yields de, and a neutral culture such as de is returned
            // unchanged.
            return culture.IsNeutralCulture ? culture : culture.Parent;
        }
    }
}
