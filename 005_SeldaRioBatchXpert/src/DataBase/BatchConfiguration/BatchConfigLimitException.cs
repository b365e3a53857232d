using System;
using System.Linq;
using System.Text;
using System.Resources;
using SeldaRio.BatchXpert;
using System.Runtime.InteropServices;

namespace SeldaRio.BatchXpert.DataBase.BatchConfiguration
{
    /// <summary>
    /// Raised when a configuration limit is exceeded. The parameterless form takes its text from
    /// the localized resources.
    /// </summary>
    [ComVisible(true)]
    public class BatchConfigLimitException : ApplicationException
    {
        /// <summary>
        /// Develops a new BatchConfigLimitException with a message defined in the resource file
        /// </summary>
        public BatchConfigLimitException()
            : base(GetLocalizedText("LimitViolation")) { }

        /// <summary>
        /// Develops a new BatchConfigLimitException with custom message
        /// </summary>
        public BatchConfigLimitException(string message)
            : base(message) { }

        /// <summary>
        /// Develops a new BatchConfigLimitException with custom message and original exception
        /// </summary>
        public BatchConfigLimitException(string message, Exception inner)
            : base(message, inner) { }

        /// <summary>
        /// Return a localized string from the Resource File
        /// </summary>
        /// <param name="ID">the id of the resource to get</param>
        /// <returns>localized string</returns>
        private static string GetLocalizedText(string ID)
        {
            // A new ResourceManager is built on each call. Resources are looked up in the assembly
            // that defines BatchConfigInconsistencyException.
            ResourceManager _ResManager = new ResourceManager(
                "SeldaRio.BatchXpert.BatchConfigErrors",
                typeof(BatchConfigInconsistencyException).Assembly);
            string localizedString = _ResManager.GetString(ID);
            // GetString returns null for an unknown key, and the ID itself is then used. This
            // keeps the message from being empty, for example "LimitViolation".
            return string.IsNullOrWhiteSpace(localizedString) ? ID : localizedString;

        }
    }
}
