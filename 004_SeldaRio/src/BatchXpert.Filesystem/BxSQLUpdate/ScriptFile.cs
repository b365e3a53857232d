using System.Diagnostics;
using System.IO;
using System.Text;

namespace SeldaRio.BatchXpert.Filesystem.BxSQLUpdate
{
    /// <summary>
    /// One T-SQL script of an update package, held in memory.
    /// </summary>
    public class ScriptFile
    {
        /// <summary>the script's name inside its package</summary>
        public string FileName { get; private set; }

        public string ScriptContent { get; set; }

        /// <summary>True: the script runs on a connection of its own, outside the update's transaction.</summary>
        public bool ExcludeFromTransaction { get; private set; }

        /// <summary>the package the script belongs to</summary>
        public SQLUpdateFile UpdateFile { get; private set; }

        internal ScriptFile(SQLUpdateFile updateFile, string fileName, string scriptContent, bool excludeFromTransaction)
        {
            UpdateFile = updateFile;
            FileName = fileName;
            ScriptContent = scriptContent;
            ExcludeFromTransaction = excludeFromTransaction;
        }

        /// <summary>
        /// Opens the script in the program the system associates with .sql files and, once that program ends, takes the
        /// edited text as the script's content (the package file itself is left as it is).
        /// </summary>
        public void Edit()
        {
            string folder = Path.Combine(Path.GetTempPath(), Path.GetFileNameWithoutExtension(UpdateFile.FileName));
            Directory.CreateDirectory(folder);
            string file = Path.Combine(folder, Path.GetFileName(FileName));
            File.WriteAllText(file, ScriptContent, Encoding.UTF8);
            using (Process editor = Process.Start(file))
            {
                if (editor != null)
                    editor.WaitForExit();
            }
            // An editor that is already running takes the file in its own instance and no process comes back, and a
            // launcher may end at once: while the file is still unchanged, a message waits until the user has edited
            // and saved it.
            if (File.ReadAllText(file) == ScriptContent)
                System.Windows.Forms.MessageBox.Show("Close this message once the script is edited and saved.");
            ScriptContent = File.ReadAllText(file);
        }
    }
}
