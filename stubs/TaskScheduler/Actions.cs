// Windows Task Scheduler stand-in: the action the callers use, starting a program (Exec element).
using System.Xml.Linq;

namespace Microsoft.Win32.TaskScheduler
{
    public abstract class Action
    {
        internal abstract XElement ToXml();

        internal static Action FromXml(XElement element)
        {
            // Every action element becomes an ExecAction here, whatever its name; the library also
            // reads COM handler, e-mail and message actions.
            return new ExecAction((string)element.Element("Command"), (string)element.Element("Arguments"), (string)element.Element("WorkingDirectory"));
        }
    }

    public class ExecAction : Action
    {
        public ExecAction(string path = null, string arguments = null, string workingDirectory = null)
        {
            Path = path;
            Arguments = arguments;
            WorkingDirectory = workingDirectory;
        }

        public string Path { get; set; }
        public string Arguments { get; set; }
        public string WorkingDirectory { get; set; }

        internal override XElement ToXml()
        {
            return new XElement("Exec", new XElement("Command", Path), new XElement("Arguments", Arguments), new XElement("WorkingDirectory", WorkingDirectory));
        }
    }
}
