/*
 * Hands each property-grid editing call to the editor named by an EditorAttribute on the runtime
 * type of the property's current value, so a property typed loosely gets whatever editor its
 * actual value declares. Each method looks that editor up again, stores it in _Editor and
 * delegates to it. It falls back to the base UITypeEditor when the value's type carries no such
 * attribute or when anything in the lookup or delegated call throws. IsDropDownResizable reads
 * whatever editor the latest of those calls stored, so its answer depends on which call ran before
 * it.
 */
using System;
using System.Drawing.Design;
using System.ComponentModel;

namespace SeldaRio.Design
{
    public class ObjectUIEditor : UITypeEditor
    {
        /// <summary>
        /// Holds the editor resolved by the latest overridden call. It is null before any call
        /// runs, or when the latest value's type had no EditorAttribute.
        /// </summary>
        private UITypeEditor _Editor;

        public override bool IsDropDownResizable
        {
            get
            {
                if (_Editor != null)
                    return _Editor.IsDropDownResizable;
                else
                    return base.IsDropDownResizable;
            }
        }

        public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
        {
            try
            {
                // Unlike the other methods, this resolves from the value argument rather than from
                // context. A null value makes GetType throw inside GetEditorAttribute, and the
                // catch then answers with base behavior.
                _Editor = GetUITypeEditor(value);
                if (_Editor != null)
                {
                    return _Editor.EditValue(context, provider, value);
                }
                else
                {
                    return base.EditValue(context, provider, value);
                }
            }
            catch (Exception)
            {
                return base.EditValue(context, provider, value);
            }
        }

        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            try
            {
                // A null context or PropertyDescriptor throws here and ends in the catch, so the
                // grid sees the base edit style.
                object val = context.PropertyDescriptor.GetValue(context.Instance);
                _Editor = GetUITypeEditor(val);

                if (_Editor != null)
                {
                    return _Editor.GetEditStyle(context);
                }
                else
                {
                    return base.GetEditStyle(context);
                }
            }
            catch (Exception)
            {
                return base.GetEditStyle(context);
            }
        }

        public override bool GetPaintValueSupported(ITypeDescriptorContext context)
        {
            try
            {
                object val = context.PropertyDescriptor.GetValue(context.Instance);
                _Editor = GetUITypeEditor(val);
                if (_Editor != null)
                {
                    return _Editor.GetPaintValueSupported(context);
                }
                else
                {
                    return base.GetPaintValueSupported(context);
                }
            }
            catch (Exception)
            {
                return base.GetPaintValueSupported(context);
            }
        }

        public override void PaintValue(PaintValueEventArgs e)
        {
            try
            {
                // The value is read from the described property, not from e.Value, so painting
                // follows the same lookup as GetEditStyle.
                object val = e.Context.PropertyDescriptor.GetValue(e.Context.Instance);
                _Editor = GetUITypeEditor(val);

                if (_Editor != null)
                {
                    _Editor.PaintValue(e);
                }
                else
                {
                    base.PaintValue(e);
                }
            }
            catch (Exception)
            {
                base.PaintValue(e);
            }
        }

        private EditorAttribute GetEditorAttribute(object value)
        {
            Type t = value.GetType();
            // Passing true also finds the attribute when it is declared on a base class. If
            // several match, only the first returned is used.
            if (t.IsDefined(typeof(EditorAttribute), true))
            {
                return (EditorAttribute)t.GetCustomAttributes(typeof(EditorAttribute), true)[0];
            }
            else
            {
                return null;
            }
        }
        private UITypeEditor GetUITypeEditor(object value)
        {
            return GetUITypeEditor(GetEditorAttribute(value));
        }
        private UITypeEditor GetUITypeEditor(EditorAttribute EditorAttribute)
        {
            if (EditorAttribute != null)
            {
                // Type.GetType returns null for a name it cannot resolve, and CreateInstance then
                // throws; the public methods catch that and fall back. A new editor instance is
                // created on each lookup.
                Type t = Type.GetType(EditorAttribute.EditorTypeName);
                UITypeEditor Editor = (UITypeEditor)Activator.CreateInstance(t);
                return Editor;
            }
            else
            {
                return null;
            }
        }
    }
}
