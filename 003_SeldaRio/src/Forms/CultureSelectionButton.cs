/*
 * A user control whose button shows an image from ImageListCultures for the current UI culture and
 * opens a menu of available cultures. On load it subscribes to UICultureChanger.UICultureChanged,
 * so every culture change redraws the button through RefreshImage, and it unsubscribes when
 * disposed. Clicking the button opens the lazily built menu at an anchor chosen by MenuAlignment.
 * Choosing an item passes that item's CultureInfo to UICultureChanger.ChangeCulture by a
 * late-bound call.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using SeldaRio.Localization;
using System.Globalization;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace SeldaRio.Forms
{
    public partial class CultureSelectionButton : UserControl
    {
        /// <summary>
        /// Built on first access to LanguageContextmenu and then reused, so the list of available
        /// cultures is read only once.
        /// </summary>
        private ContextMenuStrip _LanguageContextmenu;
        /// <summary>
        /// Unset, it holds the enum's zero value, AboveLeft, which the click handler handles.
        /// </summary>
        private ToolStripDropDownDirection _MenuAlignment;

        public CultureSelectionButton()
        {
            this.Load += this.CultureSelectionButton_Load;
            this.InitializeComponent();
        }

        private ContextMenuStrip LanguageContextmenu
        {
            get
            {
                if (_LanguageContextmenu == null)
                {
                    _LanguageContextmenu = new ContextMenuStrip();
                    // Each item shows the culture's native name and image and carries the
                    // CultureInfo in Tag, which OnLanguageContextMenuItemClicked checks before
                    // acting.
                    foreach (CultureInfo culture in CultureDetector.GetAvailableCultures())
                    {
                        _LanguageContextmenu.Items.Add(culture.NativeName, this.GetCultureImage(culture)).Tag = culture;
                    }

                    _LanguageContextmenu.ItemClicked += this.OnLanguageContextMenuItemClicked;
                }

                return _LanguageContextmenu;
            }
        }

        /// <summary>
        /// Gets or sets the alignment of the Menu
        /// </summary>
        public ToolStripDropDownDirection MenuAlignment
        {
            get
            {
                return _MenuAlignment;
            }

            set
            {
                _MenuAlignment = value;
            }
        }

        /// <summary>
        /// The point is the menu's anchor in control coordinates: x is 0 for the left edge or Width
        /// for the right, y is 0 for the top or Height for the bottom. For a 44 by 41 button set to
        /// BelowLeft, the anchor is (0, 41). Any MenuAlignment value not listed, such as Default,
        /// opens no menu.
        /// </summary>
        private void ButtonChangeCulture_Click(object sender, EventArgs e)
        {
            switch (_MenuAlignment)
            {
                case var @case when @case == ToolStripDropDownDirection.AboveLeft:
                    {
                        this.LanguageContextmenu.Show(this, new Point(0, 0), ToolStripDropDownDirection.AboveRight);
                        break;
                    }

                case var case1 when case1 == ToolStripDropDownDirection.AboveRight:
                    {
                        this.LanguageContextmenu.Show(this, new Point(this.Width, 0), ToolStripDropDownDirection.AboveRight);
                        break;
                    }

                case var case2 when case2 == ToolStripDropDownDirection.BelowLeft:
                    {
                        this.LanguageContextmenu.Show(this, new Point(0, this.Height), ToolStripDropDownDirection.BelowLeft);
                        break;
                    }

                case var case3 when case3 == ToolStripDropDownDirection.BelowRight:
                    {
                        // No direction is passed here, so the menu opens in its own default
                        // direction.
                        this.LanguageContextmenu.Show(this, new Point(this.Width, this.Height));
                        break;
                    }

                case var case4 when case4 == ToolStripDropDownDirection.Left:
                    {
                        this.LanguageContextmenu.Show(this, new Point(0, 0), ToolStripDropDownDirection.Left);
                        break;
                    }

                case var case5 when case5 == ToolStripDropDownDirection.Right:
                    {
                        this.LanguageContextmenu.Show(this, new Point(this.Width, 0), ToolStripDropDownDirection.Right);
                        break;
                    }
            }
        }

        private void CultureSelectionButton_Load(object sender, EventArgs e)
        {
            UICultureChanger.UICultureChanged += this.OnUICultureChanged;
            // The event is reached through the type, so it is static; without this removal it
            // would keep a reference to the control and call RefreshImage after disposal.
            this.Disposed += (disposedSender, disposedArgs) => UICultureChanger.UICultureChanged -= this.OnUICultureChanged;
            this.RefreshImage();
        }

        private void OnUICultureChanged(object sender, UICultureChangedEventArgs e)
        {
            this.RefreshImage();
        }

        private void RefreshImage()
        {
            try
            {
                // FindForm returns null when the control is on no form, and GetType then throws;
                // that failure and any from the resource manager fall back to
                // Application.CurrentCulture in the catch below.
                var resourceManager = new InternalComponentResourceManager(this.FindForm().GetType());
                this.ButtonChangeCulture.Image = this.GetCultureImage(resourceManager.GetAplicableCulture());
            }
            catch (Exception)
            {
                this.ButtonChangeCulture.Image = this.GetCultureImage(System.Windows.Forms.Application.CurrentCulture);
            }
        }

        private Image GetCultureImage(CultureInfo culture)
        {
            // Images are keyed by two-letter ISO language name, so a regional culture such as
            // de-AT maps to the de image; a language with no image falls back to the one keyed iv.
            if (ImageListCultures.Images.ContainsKey(culture.TwoLetterISOLanguageName))
            {
                return ImageListCultures.Images[culture.TwoLetterISOLanguageName];
            }
            else
            {
                return ImageListCultures.Images["iv"];
            }
        }

        private void OnLanguageContextMenuItemClicked(object sender, ToolStripItemClickedEventArgs e)
        {
            try
            {
                if (e.ClickedItem.Tag is CultureInfo)
                {
                    var clickedItem = e.ClickedItem;
                    var args = new object[] { clickedItem.Tag };
                    var copyBack = new bool[] { true };
                    // The method is called by name through the Visual Basic runtime; copyBack
                    // marks the argument as by-reference, so a value ChangeCulture writes back can
                    // be copied into Tag.
                    NewLateBinding.LateCall(null, typeof(UICultureChanger), "ChangeCulture", args, null, null, copyBack, true);
                    if (copyBack[0])
                    {
                        clickedItem.Tag = args[0];
                    }
                }
            }
            catch (Exception ex)
            {
                // Any failure of the change is shown to the user instead of propagating out of the
                // menu's event.
                Interaction.MsgBox(ex.Message);
            }
        }
    }
}
