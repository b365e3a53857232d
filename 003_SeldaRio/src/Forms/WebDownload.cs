/*
 * Downloads one URL into a local file inside a small dialog, using WebClient to write a ".temp"
 * sibling that is copied over the target only when the transfer succeeds. The constructor just
 * stores the URL and path; OnShown calls init, which resets the labels, starts the stopwatch and
 * the one-second timer, and begins the async download. Progress events drive the bar and the byte,
 * speed and ETA labels, while timer ticks refresh the elapsed time. The completion event stops
 * timing, chooses Done or Aborted, copies the file, deletes the temp file, and then either closes
 * the form or shows its control box. The abort button cancels a running download or closes the
 * form once idle.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace SeldaRio.Forms
{
    public partial class WebDownload
    {
        /// <summary>
        /// Completion maps both download errors and cancellations to Aborted, and SetState shows
        /// the same failure picture for Failure and Aborted.
        /// </summary>
        public enum EnumStatus
        {
            Failure,
            Downloading,
            Done,
            Aborted
        }

        private string _WebURL;
        private string _LocalFileName;
        private string _TempFileName;

        /// <summary>
        /// The setter moves the completion and progress handlers from the old client to the new
        /// one, so assigning a client is what connects its events to this form.
        /// </summary>
        private WebClient WebClient
        {
            get
            {
                return _WebClient;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                System.ComponentModel.AsyncCompletedEventHandler value1 = WebClient_DownloadFileCompleted;
                DownloadProgressChangedEventHandler value2 = WebClient_DownloadProgressChanged;
                if (_WebClient != null)
                {
                    _WebClient.DownloadFileCompleted -= value1;
                    _WebClient.DownloadProgressChanged -= value2;
                }

                _WebClient = value;
                if (_WebClient != null)
                {
                    _WebClient.DownloadFileCompleted += value1;
                    _WebClient.DownloadProgressChanged += value2;
                }
            }
        }

        private WebClient _WebClient;
        private Stopwatch _StopWatch;
        /// <summary>
        /// Set by the abort button and by the completion handler on an error or cancel; the
        /// completion handler reads it to choose between Done and Aborted.
        /// </summary>
        private bool _Aborted;

        /// <summary>
        /// _Status is assigned directly because SetState needs the picture boxes, which do not
        /// exist until InitializeComponent has run.
        /// </summary>
        public WebDownload(string WebURL, string LocalFileName)
        {
            WebClient = new WebClient();
            _StopWatch = new Stopwatch();
            _Aborted = false;
            _AutoClose = false;
            _Timer = new Timer() { Interval = 1000 };
            _Status = EnumStatus.Downloading;
            InitializeComponent();
            _WebURL = WebURL;
            _LocalFileName = LocalFileName;
        }

        protected override void OnShown(EventArgs e)
        {
            // Starting here rather than in the constructor means every control exists and the
            // window is visible before progress events arrive.
            init(_WebURL, _LocalFileName);
            base.OnShown(e);
        }

        private void init(string WebURL, string LocalFileName)
        {
            try
            {
                _WebURL = WebURL;
                _LocalFileName = LocalFileName;
                // For "a.zip" the download goes to "a.zip.temp", so an existing target is only
                // overwritten after a successful transfer.
                _TempFileName = LocalFileName + ".temp";
                _Aborted = false;
                SetState(EnumStatus.Downloading);
                // Uri and FileInfo throw on a malformed URL or path, which lands in the catch
                // below before any download starts.
                var U = new Uri(WebURL);
                var F = new FileInfo(LocalFileName);
                Text = F.Name + " from " + U.Host;
                LabelBytes.Text = "0 / ?? Bytes";
                LabelSpeed.Text = "?? Bytes/sec";
                LabelETA.Text = "?? min";
                // The labels stay hidden until the first progress event shows them.
                LabelBytes.Visible = false;
                LabelTime.Visible = false;
                LabelSpeed.Visible = false;
                LabelETA.Visible = false;
                TextBoxError.Visible = false;
                _StopWatch.Start();
                _Timer.Start();
                WebClient.DownloadFileAsync(new Uri(_WebURL), _TempFileName);
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                var _ex = ex;
                try
                {
                    // Removes any partial temp file; a failing delete is ignored so the original
                    // message is still shown.
                    if (new FileInfo(_TempFileName).Exists)
                    {
                        Microsoft.VisualBasic.FileIO.FileSystem.DeleteFile(_TempFileName);
                    }
                }
                catch (Exception )
                {
                    ProjectData.ClearProjectError();
                }

                Interaction.MsgBox(_ex.Message);
                ProjectData.ClearProjectError();
            }
        }

        private void WebClient_DownloadFileCompleted(object sender, System.ComponentModel.AsyncCompletedEventArgs e)
        {
            try
            {
                // The bar is set to 100 on every completion, including cancels and errors.
                ProgressBar.Value = 100;
                _Timer.Stop();
                _StopWatch.Stop();
                // An error and a cancel both mark the download aborted, but only an error writes
                // its text into the red box.
                if (e.Error != null)
                {
                    TextBoxError.Visible = true;
                    TextBoxError.Text = e.Error.Message;
                    _Aborted = true;
                }

                if (e.Cancelled)
                {
                    _Aborted = true;
                }

                if (_Aborted)
                {
                    SetState(EnumStatus.Aborted);
                }
                else
                {
                    SetState(EnumStatus.Done);
                    // The temp file sits in the target's folder, since its name only adds a
                    // suffix, so creating that folder also prepares the copy destination.
                    var F = new FileInfo(_TempFileName);
                    if (!F.Directory.Exists)
                    {
                        F.Directory.Create();
                    }

                    F.CopyTo(_LocalFileName, true);
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                var _ex = ex;
                Interaction.MsgBox(_ex.Message);
                ProjectData.ClearProjectError();
            }
            finally
            {
                try
                {
                    // Runs on every outcome, so the temp file is removed after success, abort or a
                    // failed copy; delete errors are swallowed.
                    Microsoft.VisualBasic.FileIO.FileSystem.DeleteFile(_TempFileName);
                }
                catch (Exception )
                {
                    ProjectData.ClearProjectError();
                }

                if (AutoClose)
                {
                    Close();
                }
                else
                {
                    // The form is built without a control box, so this is how the user gets a way
                    // to close it when AutoClose is off.
                    ControlBox = true;
                }
            }
        }

        private void WebClient_DownloadProgressChanged(object sender, DownloadProgressChangedEventArgs e)
        {
            ProgressBar.Value = e.ProgressPercentage;
            // Bytes over seconds over 1024. For example, 1,024,000 bytes in 2 s gives 500.
            float KBytesPerSecond = Convert.ToSingle(e.BytesReceived / _StopWatch.Elapsed.TotalSeconds / 1024d);
            // Dividing it by the kilobyte rate below yields seconds: 2,000 KB left at 500 KB/s gives
            // 4 s.
            int KBytesToGo = Convert.ToInt32(Math.Round((e.TotalBytesToReceive - e.BytesReceived) / 1024d));
            // With no bytes yet the rate is 0 and the ETA falls back to zero instead of dividing
            // by zero; 2,000 KB at 500 KB/s gives 00:00:04.
            var TimeToGoMin = KBytesPerSecond > 0f ? new TimeSpan(0, 0, 0, Convert.ToInt32(Math.Round(Convert.ToDouble(KBytesToGo / KBytesPerSecond)))) : TimeSpan.Zero;
            LabelBytes.Visible = true;
            LabelTime.Visible = true;
            LabelBytes.Text = FormatBytesToMb(e.BytesReceived) + " / " + FormatBytesToMb(e.TotalBytesToReceive);
            // Speed and ETA show only after 10 s with more than 10% done, or after 30 s
            // regardless; 15 s at 5% hides them, 31 s at 5% shows them.
            if (_StopWatch.Elapsed.TotalSeconds > 10d & e.ProgressPercentage > 10 || _StopWatch.Elapsed.TotalSeconds > 30d)
            {
                LabelSpeed.Visible = true;
                LabelETA.Visible = true;
                LabelSpeed.Text = KBytesPerSecond.ToString("0") + " kb/s";
                LabelETA.Text = TimeToGoMin.ToString() + " min";
            }
            else
            {
                LabelSpeed.Visible = false;
                LabelETA.Visible = false;
            }
        }

        private void _Timer_Tick(object sender, EventArgs e)
        {
            // Rebuilding from hours, minutes and seconds drops the fraction so ToString prints
            // hh:mm:ss; whole days are dropped too.
            var T = new TimeSpan(_StopWatch.Elapsed.Hours, _StopWatch.Elapsed.Minutes, _StopWatch.Elapsed.Seconds);
            LabelTime.Text = T.ToString() + " min";
        }

        private void ButtonAbort_Click(object sender, EventArgs e)
        {
            // While a download runs the button cancels it and the completion handler finishes up;
            // afterwards the same button closes the form.
            if (WebClient.IsBusy)
            {
                _Aborted = true;
                WebClient.CancelAsync();
            }
            else
            {
                Close();
            }
        }

        private string FormatBytesToMb(long bytes)
        {
            // 1,048,576 is 1024 × 1024, so 5,242,880 bytes prints "5.00 MB".
            float mBytes = Convert.ToSingle(bytes / 1048576.0d);
            string str = mBytes.ToString("0.00") + " MB";
            return str;
        }

        /// <summary>
        /// As with WebClient, assigning the timer wires its Tick handler, which is why the
        /// constructor sets this property.
        /// </summary>
        private System.Windows.Forms.Timer _Timer
        {
            get
            {
                return __Timer;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value1 = _Timer_Tick;
                if (__Timer != null)
                {
                    __Timer.Tick -= value1;
                }

                __Timer = value;
                if (__Timer != null)
                {
                    __Timer.Tick += value1;
                }
            }
        }

        private System.Windows.Forms.Timer __Timer;
        private EnumStatus _Status;

        public EnumStatus Status
        {
            get
            {
                return _Status;
            }
        }

        private void SetState(EnumStatus state)
        {
            PictureBoxDone.Visible = state == EnumStatus.Done;
            PictureBoxFailure.Visible = state == EnumStatus.Failure | state == EnumStatus.Aborted;
            PictureBoxLoading.Visible = state == EnumStatus.Downloading;
            // Status reports whatever state was set last.
            _Status = state;
        }

        private bool _AutoClose;

        /// <summary>
        /// Read only when the download completes, so it must be set before then to close the dialog
        /// automatically.
        /// </summary>
        public bool AutoClose
        {
            get
            {
                return _AutoClose;
            }

            set
            {
                _AutoClose = value;
            }
        }
    }
}
