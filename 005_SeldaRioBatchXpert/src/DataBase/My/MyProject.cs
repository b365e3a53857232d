/*
 * Holds one Visual Basic Computer, User and ApplicationBase object each, created by static field
 * initializers before the class is first used, and returns that same object from its property on
 * every access.
 */
namespace SeldaRio.BatchXpert.DataBase.My
{
    /// <summary>
    /// The Visual Basic "My" objects this library reads: the computer, the user and the application information.
    /// </summary>
    internal static class MyProject
    {
        /// <summary>
        /// Static readonly fields are set once per application domain, so all callers share these
        /// instances.
        /// </summary>
        private static readonly Microsoft.VisualBasic.Devices.Computer _Computer = new Microsoft.VisualBasic.Devices.Computer();
        private static readonly Microsoft.VisualBasic.ApplicationServices.User _User = new Microsoft.VisualBasic.ApplicationServices.User();
        private static readonly Microsoft.VisualBasic.ApplicationServices.ApplicationBase _Application = new Microsoft.VisualBasic.ApplicationServices.ApplicationBase();

        public static Microsoft.VisualBasic.Devices.Computer Computer { get { return _Computer; } }

        public static Microsoft.VisualBasic.ApplicationServices.User User { get { return _User; } }

        public static Microsoft.VisualBasic.ApplicationServices.ApplicationBase Application { get { return _Application; } }
    }
}
