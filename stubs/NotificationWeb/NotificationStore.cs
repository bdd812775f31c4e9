/*
 * The notification web application's work, on one in-memory store shared by its three endpoints:
 * subscribers with their subscription data sets, and the notifications that submitted events
 * leave. Every failure returns false with a row saying why in the error data set (table Error,
 * column Message); a success returns that set empty.
 */
using System.Data;
using System.Globalization;
using System.Xml;

namespace NotificationWeb
{
    public class NotificationStore : IEventProvider, INotificationHistory, ISubscriberManagement
    {
        readonly object gate = new object();
        readonly Dictionary<string, DataSet> subscriptions = new Dictionary<string, DataSet>();
        readonly List<(string Subscriber, DateTime Time, string Text)> notifications = new List<(string, DateTime, string)>();

        static bool Result(bool ok, out DataSet errorSet, string why = null)
        {
            errorSet = new DataSet("ErrorSet");
            errorSet.Tables.Add("Error").Columns.Add("Message");
            if (why != null)
            {
                errorSet.Tables[0].Rows.Add(why);
            }
            return ok;
        }

        static bool Fail(out DataSet errorSet, string why) => Result(false, out errorSet, why);

        // Fails, saying why, unless the subscriber is known.
        bool Known(string subscriberId, out DataSet errorSet)
        {
            if (string.IsNullOrWhiteSpace(subscriberId))
            {
                return Fail(out errorSet, "The subscriber ID is empty.");
            }
            if (!subscriptions.ContainsKey(subscriberId))
            {
                return Fail(out errorSet, "Subscriber " + subscriberId + " does not exist.");
            }
            return Result(true, out errorSet);
        }

        public bool AddNewUser(string subscriberId, out DataSet errorSet)
        {
            lock (gate)
            {
                if (string.IsNullOrWhiteSpace(subscriberId))
                {
                    return Fail(out errorSet, "The subscriber ID is empty.");
                }
                if (subscriptions.ContainsKey(subscriberId))
                {
                    return Fail(out errorSet, "Subscriber " + subscriberId + " already exists.");
                }
                subscriptions.Add(subscriberId, new DataSet("SubscriptionSet"));
                return Result(true, out errorSet);
            }
        }

        public bool GetSubscribersList(out string[] subscribers, out DataSet errorSet)
        {
            lock (gate)
            {
                subscribers = subscriptions.Keys.ToArray();
                return Result(true, out errorSet);
            }
        }

        public bool Exists(string subscriber, out DataSet errorSet)
        {
            lock (gate)
            {
                return Result(subscriber != null && subscriptions.ContainsKey(subscriber), out errorSet);
            }
        }

        public bool GetSubscriptions(string subscriberId, out DataSet subscriptionSet, out DataSet errorSet)
        {
            lock (gate)
            {
                subscriptionSet = Known(subscriberId, out errorSet) ? subscriptions[subscriberId].Copy() : null;
                return subscriptionSet != null;
            }
        }

        public bool UpdateDevicesCollection(string subscriberId, DataSet subscriptionSet, out DataSet errorSet)
        {
            lock (gate)
            {
                if (!Known(subscriberId, out errorSet))
                {
                    return false;
                }
                if (subscriptionSet == null)
                {
                    return Fail(out errorSet, "No subscription set was sent.");
                }
                subscriptions[subscriberId] = subscriptionSet.Copy();
                return true;
            }
        }

        // A subscriber is important when a row of its subscription set has a true Importance column.
        public bool GetSubscribersImportance(string subscriberId, out bool usersImportance, out DataSet errorSet)
        {
            lock (gate)
            {
                usersImportance = false;
                if (!Known(subscriberId, out errorSet))
                {
                    return false;
                }
                usersImportance = subscriptions[subscriberId].Tables.Cast<DataTable>()
                    .Where(table => table.Columns.Contains("Importance"))
                    .SelectMany(table => table.Rows.Cast<DataRow>())
                    .Any(row => bool.TryParse(Convert.ToString(row["Importance"], CultureInfo.InvariantCulture), out bool important) && important);
                return true;
            }
        }

        // The event XML: <Event><SubscriberId>id</SubscriberId><Text>what happened</Text></Event>.
        public bool SubmitToEventProvider(string eventXml, out DataSet errorSet)
        {
            var notification = new XmlDocument();
            try
            {
                notification.LoadXml(eventXml ?? "");
            }
            catch (XmlException ex)
            {
                return Fail(out errorSet, "The event is not well-formed XML: " + ex.Message);
            }
            string subscriberId = notification.SelectSingleNode("/Event/SubscriberId")?.InnerText;
            lock (gate)
            {
                if (!Known(subscriberId, out errorSet))
                {
                    return false;
                }
                notifications.Add((subscriberId, DateTime.UtcNow, notification.SelectSingleNode("/Event/Text")?.InnerText ?? ""));
                return true;
            }
        }

        // utcOffsetDiff is in minutes: a notification's UTC time plus utcOffsetDiff is compared
        // with the two dates, which are read as that local time (invariant culture).
        public bool GetNotificationHistory(string subscriberId, string fromSearchDate, string toSearchDate, int utcOffsetDiff, out DataSet historySet, out DataSet exceptionSet)
        {
            historySet = null;
            const DateTimeStyles plain = DateTimeStyles.AllowWhiteSpaces;
            if (!DateTime.TryParse(fromSearchDate, CultureInfo.InvariantCulture, plain, out DateTime from))
            {
                return Fail(out exceptionSet, "Cannot read the date '" + fromSearchDate + "'.");
            }
            if (!DateTime.TryParse(toSearchDate, CultureInfo.InvariantCulture, plain, out DateTime to))
            {
                return Fail(out exceptionSet, "Cannot read the date '" + toSearchDate + "'.");
            }
            lock (gate)
            {
                if (!Known(subscriberId, out exceptionSet))
                {
                    return false;
                }
                historySet = new DataSet("HistorySet");
                DataTable table = historySet.Tables.Add("Notification");
                table.Columns.Add("SubscriberId");
                table.Columns.Add("Text");
                table.Columns.Add("Time", typeof(DateTime));
                foreach (var notification in notifications.Where(n => n.Subscriber == subscriberId))
                {
                    DateTime local = notification.Time.AddMinutes(utcOffsetDiff);
                    if (local >= from && local <= to)
                    {
                        table.Rows.Add(notification.Subscriber, notification.Text, DateTime.SpecifyKind(local, DateTimeKind.Unspecified));
                    }
                }
                return true;
            }
        }
    }
}
