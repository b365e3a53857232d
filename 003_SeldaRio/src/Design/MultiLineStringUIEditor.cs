/*
 * Lets a property grid edit a string in a multiline text box that drops down under the property.
 * GetEditStyle asks for the drop-down style, and EditValue shows the box and returns the text it
 * holds once the drop-down closes.
 */
using System;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Drawing.Design;

namespace SeldaRio.Design
{
    public class MultiLineStringUIEditor : UITypeEditor
    {
        private IWindowsFormsEditorService _editorService;

        //////     Style
        public override UITypeEditorEditStyle GetEditStyle(System.ComponentModel.ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.DropDown;
        }

        //////     Edit
        public override object EditValue(System.ComponentModel.ITypeDescriptorContext context, IServiceProvider provider, object value)
        {
            // The grid passes the provider. DropDownControl blocks until the drop-down closes, so
            // the Text read after it is the edited text.
            _editorService = (IWindowsFormsEditorService)provider.GetService(typeof(IWindowsFormsEditorService));

            TextBox oForm = new TextBox();

            oForm.Multiline = true;
            oForm.ScrollBars = ScrollBars.Both;

            oForm.Width = 250;
            oForm.Height = 150;
            oForm.BorderStyle = BorderStyle.None;
            oForm.AcceptsReturn = true;
            // Convert.ToString turns a null value into an empty string, so the box always starts
            // with a string.
            oForm.Text = Convert.ToString(value);

            _editorService.DropDownControl(oForm);

            return oForm.Text;
        }
    }
}
