// Windows Task Scheduler stand-in: a registered task, its definition (triggers, actions, logon type) and its folder.
// The definition is written as XML in the element names of the Task Scheduler's task files.
using System;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Xml;
using System.Xml.Linq;

namespace Microsoft.Win32.TaskScheduler
{
    public class TriggerCollection : Collection<Trigger>
    {
    }

    public class ActionCollection : Collection<Action>
    {
    }

    public class TaskDefinition
    {
        public TriggerCollection Triggers { get; } = new TriggerCollection();
        public ActionCollection Actions { get; } = new ActionCollection();
        public TaskLogonType LogonType { get; set; }
    }

    public class Task
    {
        internal Task(string path, TaskDefinition definition)
        {
            Path = path;
            Definition = definition;
        }

        /// <summary>Full path, e.g. \Folder\Name.</summary>
        public string Path { get; private set; }

        public string Name
        {
            get { return Path.Substring(Path.LastIndexOf('\\') + 1); }
        }

        public TaskDefinition Definition { get; private set; }

        public TaskFolder Folder
        {
            get { return new TaskFolder(Path.Substring(0, Path.LastIndexOf('\\'))); }
        }

        internal static string FileOf(string path)
        {
            return System.IO.Path.Combine(TaskService.StorePath, path.TrimStart('\\').Replace('\\', System.IO.Path.DirectorySeparatorChar));
        }

        /// <summary>Writes the changed definition back to the scheduler.</summary>
        public void RegisterChanges()
        {
            XElement triggers = new XElement("Triggers", Definition.Triggers.Select(t => t.ToXml()));
            XElement actions = new XElement("Actions", Definition.Actions.Select(a => a.ToXml()));
            XElement principal = new XElement("Principals", new XElement("Principal", new XElement("LogonType", Definition.LogonType.ToString())));
            string file = FileOf(Path);
            Directory.CreateDirectory(System.IO.Path.GetDirectoryName(file));
            // The task is only saved as an XML file with its triggers, actions and logon type,
            // whereas the library registers it with the Task Scheduler service, which also keeps
            // its settings and runs it.
            new XDocument(new XElement("Task", triggers, actions, principal)).Save(file);
        }

        internal static Task Load(string path)
        {
            XElement root = XDocument.Load(FileOf(path)).Root;
            TaskDefinition definition = new TaskDefinition();
            foreach (XElement trigger in root.Element("Triggers").Elements())
            {
                definition.Triggers.Add(Trigger.FromXml(trigger));
            }
            foreach (XElement action in root.Element("Actions").Elements())
            {
                definition.Actions.Add(Action.FromXml(action));
            }
            definition.LogonType = (TaskLogonType)Enum.Parse(typeof(TaskLogonType), (string)root.Element("Principals").Element("Principal").Element("LogonType"));
            return new Task(path, definition);
        }
    }

    public class TaskFolder
    {
        internal TaskFolder(string path)
        {
            Path = path == "" ? "\\" : path;
        }

        public string Path { get; private set; }

        public void DeleteTask(string name, bool exceptionOnNotExists = true)
        {
            string file = Task.FileOf(Path.TrimEnd('\\') + "\\" + name);
            if (File.Exists(file))
            {
                File.Delete(file);
            }
            else if (exceptionOnNotExists)
            {
                throw new FileNotFoundException("The task does not exist.", name);
            }
        }
    }
}
