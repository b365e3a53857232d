/*
 * Provides a split button that shows a flag for the current UI culture and opens a menu of
 * available cultures; choosing one calls UICultureChanger.ChangeCulture. The menu is filled on
 * first opening, and the flag is refreshed whenever UICultureChanger reports a change. The static
 * subscription is dropped in Dispose. Images come from a CultureSelectionButton's image list, and
 * the public Image setter ignores assigned values.
 */
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using Microsoft.VisualBasic;
using SeldaRio.Localization;


namespace SeldaRio.Forms
{
    [ToolStripItemDesignerAvailabilityAttribute(ToolStripItemDesignerAvailability.ToolStrip)]
    public class ToolStripCultureSelectionButton : ToolStripSplitButton
    {
        private System.ComponentModel.IContainer components;

        #region Menu Construction
        private void ToolStripCultureSelectionButton_DropDownOpening(object sender, System.EventArgs e)
        {
            // The list is built on first opening; later openings reuse the items.
            if (DropDownItems.Count == 0)
            {
                foreach (CultureInfo culture in CultureDetector.GetAvailableCultures())
                {
                    ToolStripMenuItem item = new ToolStripMenuItem();
                    item.Image = GetCultureImage(culture);

                    //set the info in the menu
                    item.Tag = culture;
                    item.Text = culture.NativeName;
                    DropDownItems.Add(item);
                    // Each item's handler captures its own culture, because a foreach variable is
                    // new on each iteration.
                    item.Click += delegate (object itemSender, System.EventArgs itemArgs)
                    {
                        //switch to the selected language
                        try
                        {
                            UICultureChanger.ChangeCulture(culture);
                        }
                        catch (System.Exception ex)
                        {
                            // A failed switch shows the exception message in a message box instead
                            // of passing the exception on.
                            Interaction.MsgBox(ex.Message);
                        }
                    };
                }
            }
        }
        #endregion //Menu Construction
        public ToolStripCultureSelectionButton()
        {
            DropDownOpening += this.ToolStripCultureSelectionButton_DropDownOpening;
            // Clicking the main part of the button also opens the drop-down.
            Click += ToolStripCultureSelectionButton_Click;
            UICultureChanger.UICultureChanged += OnUICultureChanged;
            base.Image = GetCultureImage(System.Windows.Forms.Application.CurrentCulture);
        }
        private void OnUICultureChanged(object sender, UICultureChangedEventArgs e)
        {
            RefreshImage();
        }
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // Unsubscribes from the static event, which would otherwise keep a reference to
                // this button.
                UICultureChanger.UICultureChanged -= OnUICultureChanged;
            }
            base.Dispose(disposing);
        }
        private void RefreshImage()
        {
            try
            {
                // Asks a resource manager for the parent form's type which culture applies. If
                // there is no parent or form, or the lookup throws, the catch falls back to the
                // application's current culture.
                InternalComponentResourceManager manag = new InternalComponentResourceManager(Parent.FindForm().GetType());
                base.Image = GetCultureImage(manag.GetAplicableCulture());
            }
            catch (System.Exception)
            {
                base.Image = GetCultureImage(System.Windows.Forms.Application.CurrentCulture);
            }
        }
        private Image GetCultureImage(CultureInfo culture)
        {
            // A new CultureSelectionButton is created on each call only to read its culture image
            // list.
            CultureSelectionButton button = new CultureSelectionButton();
            ImageList flags = button.ImageListCultures;
            // Looked up by two-letter language name, so all regional variants of one language
            // share a flag.
            if (flags.Images.ContainsKey(culture.TwoLetterISOLanguageName))
            {
                return flags.Images[culture.TwoLetterISOLanguageName];
            }
            else
            {
                //return generic icon
                return flags.Images["iv"];
            }
        }
        private void ToolStripCultureSelectionButton_Click(object sender, System.EventArgs e)
        {
            ShowDropDown();
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override Image Image
        {
            get { return base.Image; }
            // Assigned values are discarded; the class sets base.Image itself.
            set
            {
                //do nothing
            }
        }
    }
}
