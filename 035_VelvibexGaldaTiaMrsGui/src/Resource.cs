/*
 * Gives the editor's texts by name from this assembly's Resource resources, through one
 * ResourceManager created on first use.
 */
namespace Velvibex.GaldaTia.Mrs.Gui
{
    /// <summary>The editor's message texts (Resource.resx).</summary>
    internal class Resource
    {
        static global::System.Resources.ResourceManager resourceMan;

        internal static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                    resourceMan = new global::System.Resources.ResourceManager("Velvibex.GaldaTia.Mrs.Gui.Resource", typeof(Resource).Assembly);
                return resourceMan;
            }
        }

        /// <summary>
        /// Each property looks its name up anew in the current UI culture; GetString returns null
        /// for a name the resources lack, and a null string adds nothing when concatenated.
        /// </summary>
        internal static string ErrorOccurred { get { return ResourceManager.GetString("ErrorOccurred"); } }
        internal static string ImportDataFailed { get { return ResourceManager.GetString("ImportDataFailed"); } }
        internal static string ImportDataSucceeded { get { return ResourceManager.GetString("ImportDataSucceeded"); } }
        internal static string InvalidChannels { get { return ResourceManager.GetString("InvalidChannels"); } }
        internal static string NoConnectionString { get { return ResourceManager.GetString("NoConnectionString"); } }
        internal static string RemovedImportedData { get { return ResourceManager.GetString("RemovedImportedData"); } }
    }
}
