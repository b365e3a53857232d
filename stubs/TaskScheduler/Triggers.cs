// Windows Task Scheduler stand-in: the triggers the callers use (at logon, monthly), stored as LogonTrigger and
// CalendarTrigger/ScheduleByMonth elements.
using System;
using System.Linq;
using System.Xml;
using System.Xml.Linq;

namespace Microsoft.Win32.TaskScheduler
{
    [Flags]
    public enum MonthsOfTheYear : short
    {
        January = 0x1, February = 0x2, March = 0x4, April = 0x8, May = 0x10, June = 0x20, July = 0x40, August = 0x80,
        September = 0x100, October = 0x200, November = 0x400, December = 0x800, AllMonths = 0xFFF
    }

    public abstract class Trigger
    {
        public DateTime StartBoundary { get; set; } = DateTime.Now;

        internal abstract XElement ToXml();

        internal static Trigger FromXml(XElement element)
        {
            Trigger trigger;
            if (element.Name == "LogonTrigger")
            {
                trigger = new LogonTrigger { UserId = (string)element.Element("UserId"), Delay = XmlConvert.ToTimeSpan((string)element.Element("Delay")) };
            }
            else
            {
                XElement schedule = element.Element("ScheduleByMonth");
                trigger = new MonthlyTrigger(schedule.Element("DaysOfMonth").Elements("Day").Select(d => (int)d).ToArray(),
                    (MonthsOfTheYear)Enum.Parse(typeof(MonthsOfTheYear), (string)schedule.Element("Months")));
            }
            trigger.StartBoundary = XmlConvert.ToDateTime((string)element.Element("StartBoundary"), XmlDateTimeSerializationMode.Unspecified);
            return trigger;
        }

        protected XElement Boundary()
        {
            return new XElement("StartBoundary", XmlConvert.ToString(StartBoundary, XmlDateTimeSerializationMode.Unspecified));
        }
    }

    public class LogonTrigger : Trigger
    {
        /// <summary>The user whose logon starts the task; null: any user.</summary>
        public string UserId { get; set; }

        public TimeSpan Delay { get; set; } = TimeSpan.Zero;

        internal override XElement ToXml()
        {
            return new XElement("LogonTrigger", Boundary(), new XElement("UserId", UserId), new XElement("Delay", XmlConvert.ToString(Delay)));
        }
    }

    public class MonthlyTrigger : Trigger
    {
        public MonthlyTrigger(int dayOfMonth = 1, MonthsOfTheYear monthsOfYear = MonthsOfTheYear.AllMonths)
            : this(new[] { dayOfMonth }, monthsOfYear)
        {
        }

        internal MonthlyTrigger(int[] daysOfMonth, MonthsOfTheYear monthsOfYear)
        {
            DaysOfMonth = daysOfMonth;
            MonthsOfYear = monthsOfYear;
        }

        public int[] DaysOfMonth { get; set; }

        public MonthsOfTheYear MonthsOfYear { get; set; }

        internal override XElement ToXml()
        {
            return new XElement("CalendarTrigger", Boundary(), new XElement("ScheduleByMonth",
                new XElement("DaysOfMonth", DaysOfMonth.Select(d => new XElement("Day", d))), new XElement("Months", MonthsOfYear.ToString())));
        }
    }
}
