/*
 * Exception raised for an inconsistent batch configuration. The parameterless constructor takes
 * its message from the "SeldaRio.BatchXpert.BatchConfigErrors" resources of this assembly under
 * the key "Inconsistency". The other two constructors pass their arguments straight to
 * ApplicationException.
 */
using System;
using System.Text;
using System.Runtime.InteropServices;
using System.Resources;

namespace SeldaRio.BatchXpert.DataBase.BatchConfiguration
{
    [ComVisible(true)]
    public class BatchConfigInconsistencyException : ApplicationException
    {
        public BatchConfigInconsistencyException()
            : base(GetLocalizedText("Inconsistency"))
        {
        }

        public BatchConfigInconsistencyException(string message)
            : base(message)
        {
        }

        public BatchConfigInconsistencyException(string message, Exception inner)
            : base(message, inner)
        {
        }

        private static string GetLocalizedText(string ID)
        {
            ResourceManager Res = new ResourceManager("SeldaRio.BatchXpert.BatchConfigErrors", typeof(BatchConfigInconsistencyException).Assembly);
            string Text = Res.GetString(ID);
            // When the resource text is null, empty or only whitespace, the key itself is the
            // message, so the default constructor then reports "Inconsistency".
            return string.IsNullOrWhiteSpace(Text) ? ID : Text;
        }
    }
}
