using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace SeldaRio
{
	[DesignerGenerated()]
	public partial class TimespanPicker : UserControl
	{
		private IContainer components;

		[DebuggerNonUserCode()]
		protected override void Dispose(bool disposing)
		{
			try
			{
				if (disposing && components != null)
				{
					components.Dispose();
				}
			}
			finally
			{
				base.Dispose(disposing);
			}
		}

		[
			DebuggerStepThrough()
		]
		private void InitializeComponent()
		{
			NumericUpDownDays = new NumericUpDown();
			NumericUpDownHours = new NumericUpDown();
			NumericUpDownMinutes = new NumericUpDown();
			NumericUpDownSeconds = new NumericUpDown();
			NumericUpDownMiliseconds = new NumericUpDown();
			LabelDays = new Label();
			LabelHours = new Label();
			LabelMinutes = new Label();
			LabelSeconds = new Label();
			LabelMiliseconds = new Label();
			((ISupportInitialize)NumericUpDownDays).BeginInit();
			((ISupportInitialize)NumericUpDownHours).BeginInit();
			((ISupportInitialize)NumericUpDownMinutes).BeginInit();
			((ISupportInitialize)NumericUpDownSeconds).BeginInit();
			((ISupportInitialize)NumericUpDownMiliseconds).BeginInit();
			SuspendLayout();
			NumericUpDownDays.Dock = DockStyle.Left;
			NumericUpDownDays.Location = new Point(0, 0);
			NumericUpDownDays.Name = "NumericUpDownDays";
			NumericUpDownDays.Size = new Size(73, 20);
			NumericUpDownDays.TabIndex = 2;
			NumericUpDownHours.Dock = DockStyle.Left;
			NumericUpDownHours.Location = new Point(93, 0);
			NumericUpDownHours.Name = "NumericUpDownHours";
			NumericUpDownHours.Size = new Size(73, 20);
			NumericUpDownHours.TabIndex = 3;
			NumericUpDownMinutes.Dock = DockStyle.Left;
			NumericUpDownMinutes.Location = new Point(186, 0);
			NumericUpDownMinutes.Name = "NumericUpDownMinutes";
			NumericUpDownMinutes.Size = new Size(73, 20);
			NumericUpDownMinutes.TabIndex = 4;
			NumericUpDownSeconds.Dock = DockStyle.Left;
			NumericUpDownSeconds.Location = new Point(279, 0);
			NumericUpDownSeconds.Name = "NumericUpDownSeconds";
			NumericUpDownSeconds.Size = new Size(73, 20);
			NumericUpDownSeconds.TabIndex = 5;
			NumericUpDownMiliseconds.Dock = DockStyle.Left;
			NumericUpDownMiliseconds.Location = new Point(372, 0);
			NumericUpDownMiliseconds.Name = "NumericUpDownMiliseconds";
			NumericUpDownMiliseconds.Size = new Size(73, 20);
			NumericUpDownMiliseconds.TabIndex = 6;
			LabelDays.Dock = DockStyle.Left;
			LabelDays.Location = new Point(73, 0);
			LabelDays.Name = "LabelDays";
			LabelDays.Size = new Size(20, 20);
			LabelDays.TabIndex = 9;
			LabelDays.Text = "D";
			LabelDays.TextAlign = ContentAlignment.MiddleLeft;
			LabelHours.Dock = DockStyle.Left;
			LabelHours.Location = new Point(166, 0);
			LabelHours.Name = "LabelHours";
			LabelHours.Size = new Size(20, 20);
			LabelHours.TabIndex = 10;
			LabelHours.Text = "h";
			LabelHours.TextAlign = ContentAlignment.MiddleLeft;
			LabelMinutes.Dock = DockStyle.Left;
			LabelMinutes.Location = new Point(259, 0);
			LabelMinutes.Name = "LabelMinutes";
			LabelMinutes.Size = new Size(20, 20);
			LabelMinutes.TabIndex = 11;
			LabelMinutes.Text = "m";
			LabelMinutes.TextAlign = ContentAlignment.MiddleLeft;
			LabelSeconds.Dock = DockStyle.Left;
			LabelSeconds.Location = new Point(352, 0);
			LabelSeconds.Name = "LabelSeconds";
			LabelSeconds.Size = new Size(20, 20);
			LabelSeconds.TabIndex = 12;
			LabelSeconds.Text = "s";
			LabelSeconds.TextAlign = ContentAlignment.MiddleLeft;
			LabelMiliseconds.Dock = DockStyle.Left;
			LabelMiliseconds.Location = new Point(445, 0);
			LabelMiliseconds.Name = "LabelMiliseconds";
			LabelMiliseconds.Size = new Size(25, 20);
			LabelMiliseconds.TabIndex = 13;
			LabelMiliseconds.Text = "ms";
			LabelMiliseconds.TextAlign = ContentAlignment.MiddleLeft;
			AutoScaleDimensions = new SizeF(6f, 13f);
			AutoScaleMode = AutoScaleMode.Font;
			AutoSize = true;
			AutoSizeMode = AutoSizeMode.GrowAndShrink;
			Controls.Add(LabelMiliseconds);
			Controls.Add(NumericUpDownMiliseconds);
			Controls.Add(LabelSeconds);
			Controls.Add(NumericUpDownSeconds);
			Controls.Add(LabelMinutes);
			Controls.Add(NumericUpDownMinutes);
			Controls.Add(LabelHours);
			Controls.Add(NumericUpDownHours);
			Controls.Add(LabelDays);
			Controls.Add(NumericUpDownDays);
			MinimumSize = new Size(0, 20);
			Name = "TimespanPicker";
			Size = new Size(470, 20);
			((ISupportInitialize)NumericUpDownDays).EndInit();
			((ISupportInitialize)NumericUpDownHours).EndInit();
			((ISupportInitialize)NumericUpDownMinutes).EndInit();
			((ISupportInitialize)NumericUpDownSeconds).EndInit();
			((ISupportInitialize)NumericUpDownMiliseconds).EndInit();
			ResumeLayout(false);
		}

		private NumericUpDown _NumericUpDownDays;
		internal virtual NumericUpDown NumericUpDownDays
		{
			get
			{
				return _NumericUpDownDays;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler ValueChangedEventHandler = NumericUpDownDays_ValueChanged;
				if (_NumericUpDownDays != null)
				{
					_NumericUpDownDays.ValueChanged -= ValueChangedEventHandler;
				}

				_NumericUpDownDays = value;
				if (_NumericUpDownDays != null)
				{
					_NumericUpDownDays.ValueChanged += ValueChangedEventHandler;
				}
			}
		}

		private NumericUpDown _NumericUpDownHours;
		internal virtual NumericUpDown NumericUpDownHours
		{
			get
			{
				return _NumericUpDownHours;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler ValueChangedEventHandler = NumericUpDownHours_ValueChanged;
				if (_NumericUpDownHours != null)
				{
					_NumericUpDownHours.ValueChanged -= ValueChangedEventHandler;
				}

				_NumericUpDownHours = value;
				if (_NumericUpDownHours != null)
				{
					_NumericUpDownHours.ValueChanged += ValueChangedEventHandler;
				}
			}
		}

		private NumericUpDown _NumericUpDownMinutes;
		internal virtual NumericUpDown NumericUpDownMinutes
		{
			get
			{
				return _NumericUpDownMinutes;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler ValueChangedEventHandler = NumericUpDownMinutes_ValueChanged;
				if (_NumericUpDownMinutes != null)
				{
					_NumericUpDownMinutes.ValueChanged -= ValueChangedEventHandler;
				}

				_NumericUpDownMinutes = value;
				if (_NumericUpDownMinutes != null)
				{
					_NumericUpDownMinutes.ValueChanged += ValueChangedEventHandler;
				}
			}
		}

		private NumericUpDown _NumericUpDownSeconds;
		internal virtual NumericUpDown NumericUpDownSeconds
		{
			get
			{
				return _NumericUpDownSeconds;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler ValueChangedEventHandler = NumericUpDownSeconds_ValueChanged;
				if (_NumericUpDownSeconds != null)
				{
					_NumericUpDownSeconds.ValueChanged -= ValueChangedEventHandler;
				}

				_NumericUpDownSeconds = value;
				if (_NumericUpDownSeconds != null)
				{
					_NumericUpDownSeconds.ValueChanged += ValueChangedEventHandler;
				}
			}
		}

		private NumericUpDown _NumericUpDownMiliseconds;
		internal virtual NumericUpDown NumericUpDownMiliseconds
		{
			get
			{
				return _NumericUpDownMiliseconds;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler ValueChangedEventHandler = NumericUpDownMiliseconds_ValueChanged;
				if (_NumericUpDownMiliseconds != null)
				{
					_NumericUpDownMiliseconds.ValueChanged -= ValueChangedEventHandler;
				}

				_NumericUpDownMiliseconds = value;
				if (_NumericUpDownMiliseconds != null)
				{
					_NumericUpDownMiliseconds.ValueChanged += ValueChangedEventHandler;
				}
			}
		}

		private Label _LabelDays;
		internal virtual Label LabelDays
		{
			get
			{
				return _LabelDays;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_LabelDays = value;
			}
		}

		private Label _LabelHours;
		internal virtual Label LabelHours
		{
			get
			{
				return _LabelHours;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_LabelHours = value;
			}
		}

		private Label _LabelMinutes;
		internal virtual Label LabelMinutes
		{
			get
			{
				return _LabelMinutes;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_LabelMinutes = value;
			}
		}

		private Label _LabelSeconds;
		internal virtual Label LabelSeconds
		{
			get
			{
				return _LabelSeconds;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_LabelSeconds = value;
			}
		}

		private Label _LabelMiliseconds;
		internal virtual Label LabelMiliseconds
		{
			get
			{
				return _LabelMiliseconds;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_LabelMiliseconds = value;
			}
		}
	}
}
