/*
 * Creates on first request, and then keeps, one ResourceManager for this assembly's Resource
 * texts.
 */
namespace Velvibex.GaldaTia.Mds.Gui
{
	/// <summary>The dialog's message texts (Resource.resx).</summary>
	internal class Resource
	{
		static global::System.Resources.ResourceManager resourceMan;

		internal static global::System.Resources.ResourceManager ResourceManager
		{
			get
			{
				// There is no lock, so concurrent first calls may each create a manager, and the
				// last assignment stays.
				if (resourceMan == null)
					resourceMan = new global::System.Resources.ResourceManager("Velvibex.GaldaTia.Mds.Gui.Resource", typeof(Resource).Assembly);
				return resourceMan;
			}
		}
	}
}
