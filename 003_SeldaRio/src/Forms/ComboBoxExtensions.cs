/*
 * Re-runs the ComboBox's non-public RefreshItems method through reflection, then puts back the
 * SelectedIndex that was read before the call.
 */
using Microsoft.VisualBasic.CompilerServices;

namespace SeldaRio.Forms
{

internal static class ComboBoxExtensions
{
	
	public static void RefreshItems(System.Windows.Forms.ComboBox cb)
	{
		int selectedIndex = cb.SelectedIndex;
		System.Reflection.MethodInfo method = cb.GetType().GetMethod("RefreshItems", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic);
		method.Invoke(cb, null);
		cb.SelectedIndex = selectedIndex;
	}
}
}
