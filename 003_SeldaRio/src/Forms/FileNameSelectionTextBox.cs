/*
 * A path entry control that pairs a text box with a browse button and keeps the text box's text as
 * its only state. FileName, FileNameString, Text and DirectoryName all read or write that text, so
 * each setter goes through TextBoxFileName_TextChanged, which recolours the box and raises
 * FileNameChanged and FileNameStringChanged. The browse button opens a folder, save or open dialog
 * chosen by SelectionType and writes the choice back to the text. ApplyColor judges the text
 * against the file system according to the same type.
 */
using System;
using System.IO;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;

namespace SeldaRio.Forms
{
    public partial class FileNameSelectionTextBox
    {
        /// <summary>
        /// Both events fire together on every text change, including changes made through code.
        /// </summary>
        public event EventHandler<EventArgs> FileNameChanged;

        public event EventHandler<EventArgs> FileNameStringChanged;

        public enum EnumSelectionType
        {
            FolderSelection,
            SaveFile,
            OpenFile
        }

        private EnumSelectionType _SelectionType = EnumSelectionType.OpenFile;
        private Color _InvalidFileNameColor = Color.Salmon;
        private Color _ValidFileNameColor = Color.LightGreen;
        /// <summary>
        /// Passed unchanged to the save and open dialogs' Filter; folder selection does not use it.
        /// </summary>
        private string _FileFilter;

        public EnumSelectionType SelectionType
        {
            get
            {
                return _SelectionType;
            }

            set
            {
                // The colour is re-evaluated at once for the new type.
                _SelectionType = value;
                this.ApplyColor();
            }
        }

        public Color InvalidFileNameColor
        {
            get
            {
                return _InvalidFileNameColor;
            }

            set
            {
                _InvalidFileNameColor = value;
                this.ApplyColor();
            }
        }

        public Color ValidFileNameColor
        {
            get
            {
                return _ValidFileNameColor;
            }

            set
            {
                _ValidFileNameColor = value;
                this.ApplyColor();
            }
        }

        public string FileFilter
        {
            get
            {
                return _FileFilter;
            }

            set
            {
                _FileFilter = value;
            }
        }

        /// <summary>
        /// Hidden keeps the designer from writing this computed value into generated initialisation
        /// code.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public FileInfo FileName
        {
            get
            {
                // A new FileInfo is made on each read; empty text makes its constructor throw
                // ArgumentException.
                return new FileInfo(this.TextBoxFileName.Text);
            }

            set
            {
                if (value is null)
                {
                    this.TextBoxFileName.Text = "";
                }
                else
                {
                    this.TextBoxFileName.Text = value.FullName;
                }
            }
        }

        public string FileNameString
        {
            get
            {
                return this.TextBoxFileName.Text;
            }

            set
            {
                this.TextBoxFileName.Text = value;
            }
        }

        // The control's text is its inner box's text, as FileNameString is.
        public override string Text { get => this.TextBoxFileName.Text; set => this.TextBoxFileName.Text = value; }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public DirectoryInfo DirectoryName
        {
            get
            {
                return new DirectoryInfo(this.TextBoxFileName.Text);
            }

            set
            {
                // value is dereferenced without a null check, so unlike FileName this setter needs
                // a non-null value.
                this.TextBoxFileName.Text = value.FullName;
            }
        }

        /// <summary>
        /// Colour is applied before the events are raised, so handlers see the box already
        /// recoloured.
        /// </summary>
        private void TextBoxFileName_TextChanged(object sender, EventArgs e)
        {
            this.ApplyColor();
            FileNameChanged?.Invoke(this, EventArgs.Empty);
            FileNameStringChanged?.Invoke(this, EventArgs.Empty);
        }

        private void ButtonBrowseFilename_Click(object sender, EventArgs e)
        {
            switch (this.SelectionType)
            {
                // Each dialog starts at the current text, and only an OK result writes the chosen
                // path back, which runs TextChanged and so recolours the box and raises both
                // events.
                case var @case when @case == EnumSelectionType.FolderSelection:
                    {
                        var ofd = new FolderBrowserDialog();
                        ofd.SelectedPath = this.TextBoxFileName.Text;
                        if (ofd.ShowDialog() == DialogResult.OK)
                        {
                            this.TextBoxFileName.Text = ofd.SelectedPath;
                        }

                        break;
                    }

                case var case1 when case1 == EnumSelectionType.SaveFile:
                    {
                        var ofd = new SaveFileDialog();
                        // The current text serves both as start directory and as proposed file
                        // name.
                        ofd.InitialDirectory = this.TextBoxFileName.Text;
                        ofd.FileName = this.TextBoxFileName.Text;
                        ofd.Filter = this.FileFilter;
                        if (ofd.ShowDialog() == DialogResult.OK)
                        {
                            this.TextBoxFileName.Text = ofd.FileName;
                        }

                        break;
                    }

                case var case2 when case2 == EnumSelectionType.OpenFile:
                    {
                        var ofd = new OpenFileDialog();
                        ofd.InitialDirectory = this.TextBoxFileName.Text;
                        ofd.FileName = this.TextBoxFileName.Text;
                        ofd.Filter = this.FileFilter;
                        if (ofd.ShowDialog() == DialogResult.OK)
                        {
                            this.TextBoxFileName.Text = ofd.FileName;
                        }

                        break;
                    }
            }
        }

        /// <summary>
        /// Only the two configured colours are used, except that any exception, for example from
        /// empty text, leaves the box white.
        /// </summary>
        private void ApplyColor()
        {
            try
            {
                switch (_SelectionType)
                {
                    case var @case when @case == EnumSelectionType.FolderSelection:
                        {
                            // The text is treated as a file path and its parent is checked: for
                            // C:\data\logs the box is valid when C:\data exists, whether or not
                            // logs does.
                            if (new FileInfo(this.TextBoxFileName.Text).Directory.Exists)
                            {
                                this.TextBoxFileName.BackColor = _ValidFileNameColor;
                            }
                            else
                            {
                                this.TextBoxFileName.BackColor = _InvalidFileNameColor;
                            }

                            break;
                        }

                    case var case1 when case1 == EnumSelectionType.SaveFile:
                        {
                            // An existing directory cannot be a save target, so it is invalid even
                            // though its parent exists; otherwise the parent folder must exist, so
                            // C:\data\new.txt is valid when C:\data exists.
                            if (new DirectoryInfo(this.TextBoxFileName.Text).Exists)
                            {
                                this.TextBoxFileName.BackColor = _InvalidFileNameColor;
                            }
                            else if (new FileInfo(this.TextBoxFileName.Text).Directory.Exists)
                            {
                                this.TextBoxFileName.BackColor = _ValidFileNameColor;
                            }
                            else
                            {
                                this.TextBoxFileName.BackColor = _InvalidFileNameColor;
                            }

                            break;
                        }

                    case var case2 when case2 == EnumSelectionType.OpenFile:
                        {
                            // Only an existing file counts; for an existing directory Exists is
                            // false, so the box is invalid.
                            if (new FileInfo(this.TextBoxFileName.Text).Exists)
                            {
                                this.TextBoxFileName.BackColor = _ValidFileNameColor;
                            }
                            else
                            {
                                this.TextBoxFileName.BackColor = _InvalidFileNameColor;
                            }

                            break;
                        }
                }
            }
            catch
            {
                this.TextBoxFileName.BackColor = Color.White;
            }
        }

        public FileNameSelectionTextBox()
        {
            this.InitializeComponent();
            // Setting the text after InitializeComponent raises TextChanged, so the base directory
            // is coloured at once; with the default OpenFile type it is a directory, not a file,
            // and shows as invalid.
            this.TextBoxFileName.Text = System.AppDomain.CurrentDomain.BaseDirectory;
        }
    }
}
