// Stand-in for the EWS managed API (namespace Microsoft.Exchange.WebServices.Data), which NuGet does not
// serve. It holds only the members that 006 lorveTix calls (frmMain.RunExchangeInterface and
// TransferExchange2viewMAX). There is no Exchange server here: ExchangeService.Url points at a local
// calendar store, a folder given as a file:// URL, that holds one iCalendar file per room mailbox, named
// "<smtp address>.ics". FindAppointments reads the VEVENTs of that file that overlap the CalendarView.
// Times with a trailing Z are UTC; other times (also with TZID) are taken as this machine's local time.
// Recurrence rules are not expanded: each VEVENT is one appointment. Autodiscover has nothing to find.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Globalization;
using System.Net;
using System.Xml;

namespace Microsoft.Exchange.WebServices.Data
{
    public delegate bool AutodiscoverRedirectionUrlValidationCallback(string redirectionUrl);

    public class ServiceLocalException : Exception
    {
        public ServiceLocalException(string message) : base(message) { }
    }

    public class ServiceResponseException : Exception
    {
        public ServiceResponseException(string message) : base(message) { }
    }

    public class ExchangeCredentials
    {
        public NetworkCredential Credential { get; private set; }

        public static implicit operator ExchangeCredentials(NetworkCredential credential)
        {
            return new ExchangeCredentials { Credential = credential };
        }
    }

    public class ExchangeService
    {
        /// <summary>
        /// UseDefaultCredentials, Credentials and TraceEnabled are only stored here, and no member
        /// reads them. EWS uses the credentials to authenticate its requests and writes trace
        /// output when tracing is on.
        /// </summary>
        public bool UseDefaultCredentials { get; set; }
        public ExchangeCredentials Credentials { get; set; }
        public Uri Url { get; set; }
        public bool TraceEnabled { get; set; }

        /// <summary>
        /// In this stub AutodiscoverUrl always throws, never looks anything up and never calls the
        /// redirection callback. EWS queries the Autodiscover service for the address and sets Url
        /// from the answer, so callers of this stub must set Url themselves.
        /// </summary>
        public void AutodiscoverUrl(string emailAddress, AutodiscoverRedirectionUrlValidationCallback validateRedirectionUrlCallback)
        {
            throw new ServiceLocalException("The Autodiscover service couldn't be located for " + emailAddress + ": set the store URL.");
        }

        public FindItemsResults<Appointment> FindAppointments(FolderId parentFolderId, CalendarView calendarView)
        {
            if (Url == null)
                throw new ServiceLocalException("The Url property on the ExchangeService object must be set.");
            // Any URL that is not a file URL is refused here, whereas EWS sends its request to an
            // http or https Url.
            if (!Url.IsFile)
                throw new ServiceLocalException("Only a local calendar store (file URL) can be read: " + Url);
            string file = Path.Combine(Url.LocalPath, parentFolderId.Mailbox.Address + ".ics");
            if (!File.Exists(file))
                throw new ServiceResponseException("The SMTP address has no mailbox associated with it: " + parentFolderId.Mailbox.Address);

            var found = ICalendarFile.ReadEvents(file)
                .Select(ev => new Appointment(ev, calendarView.PropertySet))
                .Where(a => a.StartValue < calendarView.EndDate && a.EndValue > calendarView.StartDate)
                .OrderBy(a => a.StartValue).ToList();
            return new FindItemsResults<Appointment>(found);
        }
    }

    public enum WellKnownFolderName { Calendar }

    public enum Sensitivity { Normal, Personal, Private, Confidential }

    public class Mailbox
    {
        public Mailbox(string address) { Address = address; }
        public string Address { get; private set; }
    }

    public class FolderId
    {
        public FolderId(WellKnownFolderName folderName, Mailbox mailbox) { FolderName = folderName; Mailbox = mailbox; }
        public WellKnownFolderName FolderName { get; private set; }
        public Mailbox Mailbox { get; private set; }
    }

    public class CalendarView
    {
        public CalendarView(DateTime startDate, DateTime endDate) { StartDate = startDate; EndDate = endDate; }
        public DateTime StartDate { get; private set; }
        public DateTime EndDate { get; private set; }
        public PropertySet PropertySet { get; set; }
    }

    public class PropertyDefinition
    {
        internal PropertyDefinition(string name) { Name = name; }
        public string Name { get; private set; }
    }

    public class PropertySet
    {
        private readonly List<PropertyDefinition> properties = new List<PropertyDefinition>();
        public void Add(PropertyDefinition property) { if (!properties.Contains(property)) properties.Add(property); }
        internal bool Contains(PropertyDefinition property) { return properties.Contains(property); }
    }

    public class ItemSchema
    {
        public static readonly PropertyDefinition Id = new PropertyDefinition("Id");
        public static readonly PropertyDefinition Subject = new PropertyDefinition("Subject");
        public static readonly PropertyDefinition LastModifiedName = new PropertyDefinition("LastModifiedName");
        public static readonly PropertyDefinition Sensitivity = new PropertyDefinition("Sensitivity");
    }

    public class AppointmentSchema : ItemSchema
    {
        public static readonly PropertyDefinition ICalUid = new PropertyDefinition("ICalUid");
        public static readonly PropertyDefinition ICalDateTimeStamp = new PropertyDefinition("ICalDateTimeStamp");
        public static readonly PropertyDefinition Start = new PropertyDefinition("Start");
        public static readonly PropertyDefinition End = new PropertyDefinition("End");
        public static readonly PropertyDefinition Organizer = new PropertyDefinition("Organizer");
        public static readonly PropertyDefinition Duration = new PropertyDefinition("Duration");
        public static readonly PropertyDefinition IsRecurring = new PropertyDefinition("IsRecurring");
        public static readonly PropertyDefinition IsCancelled = new PropertyDefinition("IsCancelled");
        public static readonly PropertyDefinition IsAllDayEvent = new PropertyDefinition("IsAllDayEvent");
        public static readonly PropertyDefinition AppointmentState = new PropertyDefinition("AppointmentState");
    }

    /// <summary>
    /// This type offers enumeration only, while the EWS result type also exposes Items, TotalCount
    /// and MoreAvailable.
    /// </summary>
    public class FindItemsResults<TItem> : IEnumerable<TItem>
    {
        private readonly List<TItem> items;
        internal FindItemsResults(List<TItem> items) { this.items = items; }
        public IEnumerator<TItem> GetEnumerator() { return items.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return items.GetEnumerator(); }
    }

    /// <summary>One VEVENT as an appointment; only the properties of the view's PropertySet are loaded.</summary>
    public class Appointment
    {
        private readonly Dictionary<PropertyDefinition, object> values = new Dictionary<PropertyDefinition, object>();
        internal DateTime StartValue, EndValue;

        internal Appointment(Dictionary<string, ICalendarFile.Property> ev, PropertySet propertySet)
        {
            ICalendarFile.Property p;
            bool allDay = false, ignored;
            if (ev.TryGetValue("DTSTART", out p)) StartValue = ICalendarFile.ToDate(p.Value, out allDay);
            if (ev.TryGetValue("DTEND", out p)) EndValue = ICalendarFile.ToDate(p.Value, out ignored);
            else if (ev.TryGetValue("DURATION", out p)) EndValue = StartValue + XmlConvert.ToTimeSpan(p.Value);
            else EndValue = allDay ? StartValue.AddDays(1) : StartValue;
            string status = Text(ev, "STATUS").ToUpperInvariant(), cls = Text(ev, "CLASS").ToUpperInvariant();
            string organizer = Text(ev, "ORGANIZER");
            string organizerName = ev.TryGetValue("ORGANIZER", out p) && p.Parameters.ContainsKey("CN") ? p.Parameters["CN"] : organizer;

            Load(propertySet, ItemSchema.Id, Text(ev, "UID"));
            Load(propertySet, ItemSchema.Subject, Text(ev, "SUMMARY"));
            Load(propertySet, ItemSchema.LastModifiedName, organizerName);
            Load(propertySet, ItemSchema.Sensitivity, cls == "PRIVATE" ? Data.Sensitivity.Private : cls == "CONFIDENTIAL" ? Data.Sensitivity.Confidential : Data.Sensitivity.Normal);
            Load(propertySet, AppointmentSchema.ICalUid, Text(ev, "UID"));
            Load(propertySet, AppointmentSchema.ICalDateTimeStamp, ev.TryGetValue("DTSTAMP", out p) ? ICalendarFile.ToDate(p.Value, out ignored) : (DateTime?)null);
            Load(propertySet, AppointmentSchema.Start, StartValue);
            Load(propertySet, AppointmentSchema.End, EndValue);
            Load(propertySet, AppointmentSchema.Organizer, organizer);
            Load(propertySet, AppointmentSchema.Duration, EndValue - StartValue);
            Load(propertySet, AppointmentSchema.IsRecurring, ev.ContainsKey("RRULE"));
            Load(propertySet, AppointmentSchema.IsCancelled, status == "CANCELLED");
            Load(propertySet, AppointmentSchema.IsAllDayEvent, allDay);
            Load(propertySet, AppointmentSchema.AppointmentState, (organizer != "" ? 1 : 0) | (status == "CANCELLED" ? 4 : 0));
        }

        private static string Text(Dictionary<string, ICalendarFile.Property> ev, string name)
        {
            ICalendarFile.Property p;
            return ev.TryGetValue(name, out p) ? p.Value : "";
        }

        private void Load(PropertySet propertySet, PropertyDefinition property, object value)
        {
            if (propertySet == null || propertySet.Contains(property)) values[property] = value;
        }

        /// <summary>
        /// Reading a property that is not in the view's PropertySet throws ServiceLocalException
        /// itself. EWS throws ServiceObjectPropertyException, which derives from it, so catching
        /// ServiceLocalException handles both.
        /// </summary>
        private T Get<T>(PropertyDefinition property)
        {
            object value;
            if (!values.TryGetValue(property, out value))
                throw new ServiceLocalException("You must load or assign the property " + property.Name + " before you can read its value.");
            return (T)value;
        }

        public string Subject { get { return Get<string>(ItemSchema.Subject); } }
        public string LastModifiedName { get { return Get<string>(ItemSchema.LastModifiedName); } }
        public Sensitivity Sensitivity { get { return Get<Sensitivity>(ItemSchema.Sensitivity); } }
        public string ICalUid { get { return Get<string>(AppointmentSchema.ICalUid); } }
        public DateTime? ICalDateTimeStamp { get { return Get<DateTime?>(AppointmentSchema.ICalDateTimeStamp); } }
        public DateTime Start { get { return Get<DateTime>(AppointmentSchema.Start); } }
        public DateTime End { get { return Get<DateTime>(AppointmentSchema.End); } }
        public bool IsCancelled { get { return Get<bool>(AppointmentSchema.IsCancelled); } }
        public bool IsAllDayEvent { get { return Get<bool>(AppointmentSchema.IsAllDayEvent); } }
    }

    /// <summary>Reads the VEVENTs of an iCalendar (RFC 5545) file: unfolds lines, splits parameters, unescapes text.</summary>
    internal static class ICalendarFile
    {
        internal class Property
        {
            public Dictionary<string, string> Parameters = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            public string Value;
        }

        internal static IEnumerable<Dictionary<string, Property>> ReadEvents(string file)
        {
            string text = File.ReadAllText(file).Replace("\r\n", "\n").Replace("\n ", "").Replace("\n\t", "");
            Dictionary<string, Property> ev = null;
            foreach (string line in text.Split('\n'))
            {
                int colon = ValueStart(line);
                if (colon < 0) continue;
                string[] head = line.Substring(0, colon).Split(';');
                string name = head[0].ToUpperInvariant(), value = line.Substring(colon + 1);
                if (name == "BEGIN" && value.Trim().ToUpperInvariant() == "VEVENT") ev = new Dictionary<string, Property>();
                else if (name == "END" && value.Trim().ToUpperInvariant() == "VEVENT" && ev != null) { yield return ev; ev = null; }
                else if (ev != null && !ev.ContainsKey(name))
                {
                    var p = new Property { Value = Unescape(value) };
                    foreach (string param in head.Skip(1))
                    {
                        int eq = param.IndexOf('=');
                        if (eq > 0) p.Parameters[param.Substring(0, eq)] = param.Substring(eq + 1).Trim('"');
                    }
                    ev[name] = p;
                }
            }
        }

        // The first colon outside a quoted parameter value separates name and parameters from the value.
        private static int ValueStart(string line)
        {
            bool quoted = false;
            for (int i = 0; i < line.Length; i++)
            {
                if (line[i] == '"') quoted = !quoted;
                else if (line[i] == ':' && !quoted) return i;
            }
            return -1;
        }

        private static string Unescape(string value)
        {
            return value.Replace("\\n", "\n").Replace("\\N", "\n").Replace("\\,", ",").Replace("\\;", ";").Replace("\\\\", "\\");
        }

        internal static DateTime ToDate(string value, out bool dateOnly)
        {
            value = value.Trim();
            dateOnly = value.Length == 8;
            if (dateOnly) return DateTime.ParseExact(value, "yyyyMMdd", CultureInfo.InvariantCulture);
            if (value.EndsWith("Z"))
                return DateTime.ParseExact(value, "yyyyMMdd'T'HHmmss'Z'", CultureInfo.InvariantCulture, DateTimeStyles.AssumeUniversal | DateTimeStyles.AdjustToUniversal).ToLocalTime();
            return DateTime.ParseExact(value, "yyyyMMdd'T'HHmmss", CultureInfo.InvariantCulture);
        }
    }
}
