/*
 * Lets the user pick a UI culture and apply it. The constructor fills the list with one item per
 * CultureInfo, keeping the culture in Tag. When the form is shown, the item matching the
 * application's current UI culture is selected. The button hands the selected item's two-letter
 * language name to UICultureChanger.ChangeCulture and reports any failure in an ExceptionDialog.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using SeldaRio.Localization;
using SeldaRio.My;

namespace SeldaRio.Forms
{
public partial class CultureSelectionDialog
{

    public CultureSelectionDialog() : this(CultureDetector.GetAvailableCultures())
    {
    }

    public CultureSelectionDialog(List<CultureInfo> Cultures) : base()
    {
        //Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent();

        //Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        FillCultureList(Cultures);
    }

    protected override void OnShown(EventArgs e)
    {
        Init();
        base.OnShown(e);
    }

    private void Init()
    {
        SelectSelectedCulture();
    }
    private void ButtonChangeCulture_Click(object sender, EventArgs e)
    {
        try
        {
            if (ListViewCultures.SelectedItems.Count > 0)
            {
                // Tag is typed object, so the language name is read by late binding; a de-DE
                // culture yields "de". With nothing selected, the click does nothing.
                UICultureChanger.ChangeCulture(Conversions.ToString(NewLateBinding.LateGet(ListViewCultures.SelectedItems[0].Tag, null, "TwoLetterISOLanguageName", new object[0], null, null, null)));
            }
        }
        catch (Exception ex)
        {
            // The exception is kept in the Visual Basic Err state while the dialog is open, and
            // cleared afterwards.
            ProjectData.SetProjectError(ex);
            var err = ex;
            var dlg = new ExceptionDialog(err);

            dlg.ShowDialog();
            ProjectData.ClearProjectError();
        }

    }

    private void SelectSelectedCulture()
    {
        System.Globalization.CultureInfo CurrentCulture = MyProject.Application.UICulture;
        ListViewCultures.SelectedItems.Clear();
        foreach (System.Windows.Forms.ListViewItem lv in ListViewCultures.Items)
        {
            // The comparison is binary and uses only the two-letter name, so en-US and en-GB items
            // would both match an English UI culture.
            if (Operators.ConditionalCompareObjectEqual(NewLateBinding.LateGet(lv.Tag, null, "TwoLetterISOLanguageName", new object[0], null, null, null), CurrentCulture.TwoLetterISOLanguageName, false))
            {
                ListViewCultures.SelectedIndices.Add(lv.Index);
            }
        }
    }

    private void FillCultureList(List<CultureInfo> Cultures)
    {
        ListViewCultures.Items.Clear();

        foreach (var culture in Cultures)
        {
            var lv = ListViewCultures.Items.Add(culture.NativeName);
            lv.Tag = culture;
            // The key must match a name set on ImageListCultures; "de" resolves to the third
            // image.
            lv.ImageKey = culture.TwoLetterISOLanguageName;
        }
    }
}
}
