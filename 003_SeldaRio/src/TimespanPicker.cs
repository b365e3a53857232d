/*
 * Shows five up-down boxes as one TimeSpan. An assigned value is split into days, hours, minutes,
 * seconds and milliseconds, and rebuilt when read. A ValueChanged from any box is raised again as
 * the picker's own event. Each visibility property shows or hides a box together with its unit
 * label.
 */
using System;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.VisualBasic;
using System.Windows.Forms;

namespace SeldaRio
{
	public partial class TimespanPicker
	{

		public event EventHandler ValueChanged;

		/// <summary>
		/// Control.Visible reads false while the picker or a parent is hidden. So these getters can
		/// return false even after being set to true.
		/// </summary>
		public bool DaysVisible
		{
			get
			{
				return NumericUpDownDays.Visible;
			}
			set
			{
				this.NumericUpDownDays.Visible = value;
				this.LabelDays.Visible = value;
			}
		}

		public bool HoursVisible
		{
			get
			{
				return NumericUpDownHours.Visible;
			}
			set
			{
				this.NumericUpDownHours.Visible = value;
				this.LabelHours.Visible = value;
			}
		}

		public bool MinutesVisible
		{
			get
			{
				return NumericUpDownMinutes.Visible;
			}
			set
			{
				this.NumericUpDownMinutes.Visible = value;
				this.LabelMinutes.Visible = value;
			}
		}

		public bool SecondsVisible
		{
			get
			{
				return NumericUpDownSeconds.Visible;
			}
			set
			{
				this.NumericUpDownSeconds.Visible = value;
				this.LabelSeconds.Visible = value;
			}
		}

		public bool MilisecondsVisible
		{
			get
			{
				return NumericUpDownMiliseconds.Visible;
			}
			set
			{
				this.NumericUpDownMiliseconds.Visible = value;
				this.LabelMiliseconds.Visible = value;
			}
		}
		public TimeSpan Value
		{
			get
			{
				// The TimeSpan constructor carries overflow between units, so 90 minutes reads
				// back as 1:30:00. Hidden boxes still count toward the value.
				return new TimeSpan(Convert.ToInt32(NumericUpDownDays.Value), Convert.ToInt32(NumericUpDownHours.Value), Convert.ToInt32(NumericUpDownMinutes.Value), Convert.ToInt32(NumericUpDownSeconds.Value), Convert.ToInt32(NumericUpDownMiliseconds.Value));
			}
			set
			{
				// Each assigned value must lie within that box's Minimum and Maximum, or
				// NumericUpDown throws. Each box that changes raises ValueChanged separately, so
				// listeners can see partly updated values.
				NumericUpDownDays.Value = new decimal(value.Days);
				NumericUpDownHours.Value = new decimal(value.Hours);
				NumericUpDownMinutes.Value = new decimal(value.Minutes);
				NumericUpDownSeconds.Value = new decimal(value.Seconds);
				NumericUpDownMiliseconds.Value = new decimal(value.Milliseconds);
			}
		}

		public TimespanPicker()
		{
			InitializeComponent();
			MilisecondsVisible = false;
		}

		private void NumericUpDownDays_ValueChanged(object sender, EventArgs e)
		{
			if (ValueChanged != null)
				ValueChanged(this, e);
		}

		private void NumericUpDownHours_ValueChanged(object sender, EventArgs e)
		{
			if (ValueChanged != null)
				ValueChanged(this, e);
		}

		private void NumericUpDownMiliseconds_ValueChanged(object sender, EventArgs e)
		{
			if (ValueChanged != null)
				ValueChanged(this, e);
		}

		private void NumericUpDownMinutes_ValueChanged(object sender, EventArgs e)
		{
			if (ValueChanged != null)
				ValueChanged(this, e);
		}

		private void NumericUpDownSeconds_ValueChanged(object sender, EventArgs e)
		{
			if (ValueChanged != null)
				ValueChanged(this, e);
		}
	}
}
