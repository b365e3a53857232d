using System.Diagnostics;
using System.Globalization;
using System.Net;
using System.Reflection;
using SeldaRio.BatchXpert.Environment;
using SeldaRio.Forms;
using Xunit;

namespace SeldaRio.Tests
{
    public class EnvironmentAndCultureTests
    {
        [Fact]
        public void GaldaTia_language_of_a_Chinese_culture_is_Chinese()
        {
            // zh-CN's parent is zh-Hans (zh-CHS on Mono), whose parent is the listed "zh".
            Assert.Equal(GaldaTiaCultureConverter.GaldaTiaLanguageId.Chinese,
                GaldaTiaCultureConverter.CultureToGaldaTiaLanguageID(new CultureInfo("zh-CN")));
        }

        [Fact]
        public void FixAcls_arguments_hand_a_folder_with_a_trailing_backslash_to_the_tool()
        {
            // The argument string is split as under Windows: \" is a quote inside the value, \\" a backslash and the closing quote.
            var info = new ProcessStartInfo("/bin/echo", BxApplications.FixAcls.ConstructArguments(@"D:\Plant\"))
            {
                UseShellExecute = false,
                RedirectStandardOutput = true,
            };
            using (Process echo = Process.Start(info))
            {
                string output = echo.StandardOutput.ReadToEnd();
                Assert.True(echo.WaitForExit(30000));
                Assert.Equal(@"-dir=D:\Plant\", output.TrimEnd('\n'));
            }
        }

        [Fact]
        public void WebDownload_shows_progress_of_a_large_file_before_the_first_byte()
        {
            using (var download = new WebDownload("http://127.0.0.1/big.bin", "big.bin"))
            {
                // WebClient raises DownloadProgressChanged with these values; its constructor is not public.
                var progress = (DownloadProgressChangedEventArgs)typeof(DownloadProgressChangedEventArgs)
                    .GetConstructor(BindingFlags.Instance | BindingFlags.NonPublic, null, new[] { typeof(int), typeof(object), typeof(long), typeof(long) }, null)
                    .Invoke(new object[] { 0, null, 0L, 3L * 1024 * 1024 * 1024 });
                typeof(WebDownload).GetMethod("WebClient_DownloadProgressChanged", BindingFlags.Instance | BindingFlags.NonPublic)
                    .Invoke(download, new object[] { null, progress });

                Assert.Equal((0f).ToString("0.00") + " MB / " + (3072f).ToString("0.00") + " MB", download.Controls.Find("LabelBytes", true)[0].Text);
            }
        }
    }
}
