using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using SeldaRio.BatchXpert.Configuration;
using SeldaRio.BatchXpert.Environment;
using SeldaRio.CommandLine;
using SeldaRio.Forms;
using SeldaRio.Logging;
using SeldaRio.Settings;
using SeldaRio.Strings;
using Xunit;

namespace SeldaRio.Tests
{
    /// <summary>Settings class stored through ApplicationXMLSettingsBase (XML by the serializer).</summary>
    public class SampleSettings : ApplicationXMLSettingsBase
    {
        public SampleSettings() { }
        public SampleSettings(string name, string filename) : base(name, filename) { }
        public string Server { get; set; }
        public int Port { get; set; }
        public LogManager.LoggingLevel Level { get; set; }
        public List<string> Hosts { get; set; } = new List<string>();
    }

    public class LibraryTests : IDisposable
    {
        private readonly string _Dir = Path.Combine(Path.GetTempPath(), "SeldaRioTests-" + Guid.NewGuid().ToString("N"));

        public LibraryTests()
        {
            Directory.CreateDirectory(_Dir);
        }

        public void Dispose()
        {
            Environment.SetEnvironmentVariable("BX_INSTALLATION_PATH", null);
            Environment.SetEnvironmentVariable("BX_DATA_PATH", null);
            try { Directory.Delete(_Dir, true); } catch (IOException) { }
        }

        [Fact]
        public void LogManager_writes_entries_at_or_above_threshold_to_the_log_file()
        {
            LogManager.LoggingLevel before = LogManager.LoggingThreshold;
            try
            {
                LogManager.SetUpDefaultListeners(_Dir);
                LogManager.LoggingThreshold = LogManager.LoggingLevel.Warning;
                var log = new Logger("Test");
                log.Info("below threshold");
                log.Error("above threshold");
                LogManager.DefLogger.Warning("default logger at threshold");

                string file = Directory.GetFiles(_Dir, "*.log").Single();
                string text;
                using (var stream = new FileStream(file, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                    text = new StreamReader(stream).ReadToEnd();
                Assert.Contains("\tError\t", text);
                Assert.Contains("above threshold", text);
                Assert.Contains("default logger at threshold", text);
                Assert.DoesNotContain("below threshold", text);
            }
            finally
            {
                LogManager.LoggingThreshold = before;
            }
        }

        [Fact]
        public void BxInstallation_paths_follow_the_settings_and_default_to_the_program_folder()
        {
            string sep = Path.DirectorySeparatorChar.ToString();
            Assert.Equal(AppDomain.CurrentDomain.BaseDirectory.TrimEnd('/', '\\') + sep, BxInstallation.GetBatchXpertPath());

            Environment.SetEnvironmentVariable("BX_INSTALLATION_PATH", _Dir);
            Environment.SetEnvironmentVariable("BX_DATA_PATH", Path.Combine(_Dir, "data"));
            Assert.Equal(_Dir + sep, BxInstallation.GetBatchXpertPath());
            Assert.Equal(_Dir, BxInstallation.GetVelvibexBinPath());
            Assert.Equal(Path.Combine(_Dir, "data", "Log") + sep, BxInstallation.GetLogfilePath());
            // Without its "Tools/Commandline Tools" folder the tools lie in the installation folder itself.
            Assert.Equal(_Dir + sep, BxInstallation.GetBatchXpertCommandLineToolsPath());
            Directory.CreateDirectory(Path.Combine(_Dir, "Tools", "Commandline Tools"));
            Assert.Equal(Path.Combine(_Dir, "Tools", "Commandline Tools") + sep, BxInstallation.GetBatchXpertCommandLineToolsPath());
        }

        [Fact]
        public void ApplicationXMLSettingsBase_saves_and_loads_properties_through_the_serializer()
        {
            string file = Path.Combine(_Dir, "app.settings");
            var first = new SampleSettings("First", file) { Server = "127.0.0.1", Port = 1433, Level = LogManager.LoggingLevel.Error };
            first.Hosts.AddRange(new[] { "a", "b" });
            first.Save();
            new SampleSettings("Second", file) { Server = "other" }.Save();

            var loaded = (SampleSettings)new SampleSettings("First", file).Load();
            Assert.Equal("127.0.0.1", loaded.Server);
            Assert.Equal(1433, loaded.Port);
            Assert.Equal(LogManager.LoggingLevel.Error, loaded.Level);
            Assert.Equal(new[] { "a", "b" }, loaded.Hosts);
            Assert.Equal("other", ((SampleSettings)new SampleSettings("Second", file).Load()).Server);
        }

        [Fact]
        public void GeneralBatchXpertSettings_round_trip_through_the_installation_config()
        {
            Environment.SetEnvironmentVariable("BX_INSTALLATION_PATH", _Dir);
            var settings = new GeneralBatchXpertSettings();
            settings.BdeConnection = "Data Source=127.0.0.1;Initial Catalog=BDE";
            settings.LogLevel = LogManager.LoggingLevel.Debug;
            settings.Save();

            Assert.True(File.Exists(Path.Combine(_Dir, "BatchXpert.config")));
            var loaded = new GeneralBatchXpertSettings();
            loaded.Load();
            Assert.Equal("Data Source=127.0.0.1;Initial Catalog=BDE", loaded.BdeConnection);
            Assert.Equal(LogManager.LoggingLevel.Debug, loaded.LogLevel);
        }

        [Fact]
        public void VisuSettings_round_trip_through_the_ini_file()
        {
            var file = new FileInfo(Path.Combine(_Dir, "BX.ini"));
            var settings = new VisuSettings(file) { StationNo = 3, BDEConnectionString = "Integrated Security=SSPI;Initial Catalog=BDE;Data Source=127.0.0.1" };
            settings.Save();

            var loaded = new VisuSettings(new FileInfo(file.FullName)).Load();
            Assert.Equal(3, loaded.StationNo);
            Assert.Equal(settings.BDEConnectionString, loaded.BDEConnectionString);
            Assert.Contains("[Database]", File.ReadAllText(file.FullName));
        }

        [Fact]
        public void CommandLineParser_reads_values_and_rejects_a_missing_required_argument()
        {
            var age = new IntegerCmdArguement("age") { isOptional = false };
            var conn = new StringCmdArgument("c", "") { isOptional = true };
            var parser = new SeldaRio.CommandLine.CommandLineParser();
            parser.Arguments.Add(age);
            parser.Arguments.Add(conn);

            parser.Parse("prog.exe -age=30 -c='Data Source=127.0.0.1'");
            Assert.Equal(30, age.Value);
            Assert.Contains("Data Source=127.0.0.1", conn.Value);

            Assert.Throws<ArgumentNullException>(() => { parser.Parse("prog.exe -c=x"); });
        }

        [Fact]
        public void FileTools_names_a_dated_copy_on_the_24_hour_clock()
        {
            Assert.Equal("GpUsers 2026.12.15 13_05_09.XML", SeldaRio.FileSystem.FileTools.ApendFileNameDate("GpUsers.XML", new DateTime(2026, 12, 15, 13, 5, 9)));
        }

        [Fact]
        public void CSV_written_from_a_table_reads_back_and_reports_surplus_fields()
        {
            var table = new DataTable();
            table.Columns.Add("Name");
            table.Columns.Add("Value");
            table.Rows.Add("a", "1");
            table.Rows.Add("b", "2");
            string csv = new CSVStringWriter().toString(table);

            var reader = new CSVStringReader();
            DataTable read = reader.fromString(csv);
            Assert.Equal(new[] { "Name", "Value" }, read.Columns.Cast<DataColumn>().Select(c => c.ColumnName));
            Assert.Equal("2", read.Rows[1]["Value"]);

            reader.BlockMoreColoumsThanHeaders = true;
            reader.fromString(csv + "c;3;extra\r\n");
            Assert.Single(reader.Exceptions);
        }

        [Fact]
        public void CSV_metadata_and_header_written_together_read_back_apart()
        {
            var table = new DataTable();
            table.Columns.Add("Name");
            table.Columns.Add("Value");
            table.Rows.Add("a", "1");
            var writer = new CSVStringWriter();
            writer.Metadata.Add("Plant", "North");
            string csv = writer.toString(table);

            var reader = new CSVStringReader();
            DataTable read = reader.fromString(csv);
            Assert.Equal("North", reader.Metadata.Values.Single());
            Assert.Equal(new[] { "Name", "Value" }, read.Columns.Cast<DataColumn>().Select(c => c.ColumnName));
            Assert.Equal("1", read.Rows.Cast<DataRow>().Single()["Value"]);
        }

        [Fact]
        public void TokenReplacer_takes_begin_and_end_as_plain_text()
        {
            Assert.Equal("Batch 4711 done", TokenReplacer.ReplaceToken("Batch (No) done", token => token == "No" ? "4711" : "?", "(", ")"));
        }

        [Fact]
        public void ParameterStringBuilder_value_with_an_apostrophe_round_trips()
        {
            var written = new ParameterStringBuilder();
            written.Parameters.Add("Name", "O'Brien");
            written.Parameters.Add("Plant", "North");
            var read = new ParameterStringBuilder { ParameterString = written.ToString() };
            Assert.Equal(written.Parameters, read.Parameters);
        }

        private class FailingTask : SeldaRio.Threading.NotifyingBackgroundWorkerTask
        {
            public override void OnDoWork(System.ComponentModel.DoWorkEventArgs e)
            {
                BeginCancel();
                throw new InvalidOperationException("work failed");
            }
        }

        [Fact]
        public void NotifyingBackgroundWorkerTask_EndCancel_returns_with_no_run_and_after_a_failed_run()
        {
            var task = new FailingTask();
            Assert.True(System.Threading.Tasks.Task.Run(() => task.Cancel()).Wait(TimeSpan.FromSeconds(30)), "Cancel with no work running still waits");
            Assert.Throws<InvalidOperationException>(() => task.DoWork(new System.ComponentModel.DoWorkEventArgs(null)));
            Assert.True(System.Threading.Tasks.Task.Run(() => task.EndCancel()).Wait(TimeSpan.FromSeconds(30)), "EndCancel still waits");
            Assert.False(task.Canceling);
        }

        [Fact]
        public void SQLConnectionChecker_counts_other_sessions_but_not_its_own()
        {
            using (var sql = new TestSupport.SqlStandIn())
            {
                sql.Execute("master", "CREATE DATABASE Plant");
                string checker = sql.ConnectionString("Plant") + ";Application Name=Checker";
                Assert.False(SeldaRio.SQL.SQLConnectionChecker.isDatabaseInUseBy(checker, "Plant", "Checker"));
                using (var other = new System.Data.SqlClient.SqlConnection(sql.ConnectionString("Plant")))
                {
                    other.Open();
                    Assert.True(SeldaRio.SQL.SQLConnectionChecker.isDatabaseInUse(sql.ConnectionString("master"), "Plant"));
                }
            }
        }

        [Fact]
        public void ReadOnlyPropertyGridDialog_shows_the_objects_properties_as_read_only()
        {
            var shown = new SampleSettings { Server = "127.0.0.1" };
            var labels = new List<string>();
            Exception failure = null;
            var thread = new Thread(() =>
            {
                try
                {
                        using (var dialog = new ReadOnlyPropertyGridDialog(shown))
                    {
                        dialog.Show();
                        Application.DoEvents();
                        GridItem root = dialog.Controls.OfType<PropertyGrid>().Single().SelectedGridItem;
                        while (root.Parent != null) root = root.Parent;
                        labels.AddRange(root.GridItems.Cast<GridItem>().SelectMany(c => c.GridItems.Cast<GridItem>()).Select(g => g.Label));
                    }
                }
                catch (Exception ex)
                {
                    failure = ex;
                }
            }) { IsBackground = true };
            thread.SetApartmentState(ApartmentState.STA);
            thread.Start();

            Assert.True(thread.Join(TimeSpan.FromSeconds(30)), "the dialog did not open");
            Assert.Null(failure);
            Assert.Contains("Server", labels);
            Assert.Contains("Port", labels);
            Assert.True(System.ComponentModel.TypeDescriptor.GetAttributes(shown).Contains(System.ComponentModel.ReadOnlyAttribute.Yes));
        }

        [Fact]
        public void FileNameSelectionTextBox_Text_is_the_file_name()
        {
            using (var box = new FileNameSelectionTextBox { SelectionType = FileNameSelectionTextBox.EnumSelectionType.FolderSelection })
            {
                box.Text = _Dir;
                Assert.Equal(_Dir, box.FileNameString);
                Assert.Equal(_Dir, box.Text);
            }
        }
    }
}
