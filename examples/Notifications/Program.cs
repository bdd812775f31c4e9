/*
 * Example: calls the notification web application through the three NotificationServices proxies,
 * which find it through the WebServer setting of App.config.
 */
using System;
using System.Data;
using NotificationServices;

/// <summary>
/// Runs one session against the notification web application through its three proxies. It adds two
/// subscribers, repeating one add to show the failure path, then lists the subscribers and checks
/// one. It reads alice's subscription set, adds a Device table with an Importance column and sends
/// the set back, reading her importance before and after. Last, it submits an event for alice,
/// reads her notification history for a window around now, and calls Exists through the proxy's
/// Begin/End pair. Most calls report through an out DataSet of errors, which Errors turns into
/// text.
/// </summary>
class Program
{
    /// <summary>
    /// Reads only the first column of the first row of the first table. A null set, a set with no
    /// tables, or a first table with no rows all give "no errors".
    /// </summary>
    static string Errors(DataSet errorSet)
    {
        return errorSet == null || errorSet.Tables.Count == 0 || errorSet.Tables[0].Rows.Count == 0
            ? "no errors" : "error: " + errorSet.Tables[0].Rows[0][0];
    }

    static void Main()
    {
        var subscribers = new SubscriberManagementService();
        DataSet errors;
        string alice = "alice", bob = "bob";
        Console.WriteLine("AddNewUser {0}: {1} ({2})", alice, subscribers.AddNewUser(alice, out errors), Errors(errors));
        Console.WriteLine("AddNewUser {0}: {1} ({2})", bob, subscribers.AddNewUser(bob, out errors), Errors(errors));
        Console.WriteLine("AddNewUser {0} again: {1} ({2})", bob, subscribers.AddNewUser(bob, out errors), Errors(errors));

        string[] list;
        subscribers.GetSubscribersList(out list, out errors);
        Console.WriteLine("GetSubscribersList: {0}", string.Join(", ", list));
        Console.WriteLine("Exists {0}: {1}", alice, subscribers.Exists(alice, out errors));

        DataSet subscriptions;
        subscribers.GetSubscriptions(alice, out subscriptions, out errors);
        Console.WriteLine("GetSubscriptions {0}: {1} tables", alice, subscriptions.Tables.Count);
        bool important;
        subscribers.GetSubscribersImportance(alice, out important, out errors);
        Console.WriteLine("GetSubscribersImportance {0}: {1}", alice, important);

        // The Device table is added to the set the service returned, so whatever tables that set
        // already had are sent back with it.
        var devices = subscriptions.Tables.Add("Device");
        devices.Columns.Add("DeviceName");
        devices.Columns.Add("Importance", typeof(bool));
        devices.Rows.Add("phone", true);
        Console.WriteLine("UpdateDevicesCollection {0}: {1} ({2})", alice, subscribers.UpdateDevicesCollection(alice, subscriptions, out errors), Errors(errors));
        subscribers.GetSubscribersImportance(alice, out important, out errors);
        Console.WriteLine("GetSubscribersImportance {0}: {1}", alice, important);

        var events = new NHEventProvider();
        string eventXml = "<Event><SubscriberId>" + alice + "</SubscriberId><Text>Build finished</Text></Event>";
        Console.WriteLine("SubmitToEventProvider: {0} ({1})", events.SubmitToEventProvider(eventXml, out errors), Errors(errors));

        var history = new GetNotificationsHistory();
        DataSet historySet;
        // Both bounds are UTC now shifted by an hour either way, written in the sortable "s"
        // pattern yyyy-MM-ddTHH:mm:ss, which carries no zone marker.
        string from = DateTime.UtcNow.AddHours(-1).ToString("s"), to = DateTime.UtcNow.AddHours(1).ToString("s");
        history.GetNotificationHistory(alice, from, to, 0, out historySet, out errors);
        foreach (DataRow row in historySet.Tables[0].Rows)
        {
            Console.WriteLine("GetNotificationHistory {0}: {1} at {2:s}", alice, row["Text"], row["Time"]);
        }

        // No callback and no state are given, so the result is only collected by the EndExists
        // call that follows, with its errors.
        IAsyncResult pending = subscribers.BeginExists(bob, null, null);
        Console.WriteLine("BeginExists/EndExists {0}: {1}", bob, subscribers.EndExists(pending, out errors));
    }
}
