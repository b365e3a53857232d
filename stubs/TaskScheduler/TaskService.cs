// Windows Task Scheduler stand-in: TaskService, the connection to the scheduler. Each registered task is one XML
// file; the task "\A\B\Name" is the file A/B/Name under the store folder: the folder the environment variable
// TASK_SCHEDULER_STORE names, else TaskScheduler/ in the user's local application data. Nothing runs the tasks.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace Microsoft.Win32.TaskScheduler
{
    public enum TaskLogonType
    {
        None = 0,
        Password = 1,
        S4U = 2,
        InteractiveToken = 3,
        Group = 4,
        ServiceAccount = 5,
        InteractiveTokenOrPassword = 6
    }

    public class TaskService : IDisposable
    {
        internal static string StorePath
        {
            get
            {
                string store = Environment.GetEnvironmentVariable("TASK_SCHEDULER_STORE");
                if (string.IsNullOrEmpty(store))
                {
                    store = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "TaskScheduler");
                }
                return store;
            }
        }

        /// <summary>Every registered task, in every folder.</summary>
        public IEnumerable<Task> AllTasks
        {
            get
            {
                string store = StorePath;
                if (!Directory.Exists(store))
                {
                    return new Task[0];
                }
                return Directory.GetFiles(store, "*", SearchOption.AllDirectories).OrderBy(f => f, StringComparer.Ordinal)
                    .Select(f => Task.Load("\\" + f.Substring(store.Length).TrimStart(Path.DirectorySeparatorChar).Replace(Path.DirectorySeparatorChar, '\\'))).ToList();
            }
        }

        /// <summary>Registers (or replaces) the task at path with one trigger and one action.</summary>
        public Task AddTask(string path, Trigger trigger, Action action, string userId = null, string password = null,
            TaskLogonType logonType = TaskLogonType.InteractiveToken, string description = null)
        {
            TaskDefinition definition = new TaskDefinition();
            definition.Triggers.Add(trigger);
            definition.Actions.Add(action);
            definition.LogonType = logonType;
            Task task = new Task(path.StartsWith("\\") ? path : "\\" + path, definition);
            task.RegisterChanges();
            return task;
        }

        public void Dispose()
        {
        }
    }
}
