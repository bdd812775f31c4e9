/*
 * Test caller: makes one call through a NotificationServices proxy, as a program of its own (the
 * proxies read WebServer from this program's App.config, which a test host's application domain
 * does not offer them under Mono). Arguments: [async] Operation args...; "async" makes the call
 * through its Begin/End pair. Prints "result|outputs|error": data sets as Table:values;... rows.
 */
using System;
using System.Data;
using System.Linq;
using NotificationServices;

class Caller
{
    /// <summary>
    /// Flattens every table's rows into "Table:v1,v2" entries joined by ';', and a null set prints
    /// "null". For example, the set from Devices(false) prints "Device:phone,False".
    /// </summary>
    static string Rows(DataSet set) => set == null ? "null" : string.Join(";", set.Tables.Cast<DataTable>()
        .SelectMany(table => table.Rows.Cast<DataRow>().Select(row => table.TableName + ":" + string.Join(",", row.ItemArray))));

    /// <summary>
    /// Builds the one-row device set that UpdateDevicesCollection sends: table Device with a text
    /// DeviceName and a bool Importance, holding the row ("phone", important).
    /// </summary>
    static DataSet Devices(bool important)
    {
        var set = new DataSet("SubscriptionSet");
        DataTable devices = set.Tables.Add("Device");
        devices.Columns.Add("DeviceName");
        devices.Columns.Add("Importance", typeof(bool));
        devices.Rows.Add("phone", important);
        return set;
    }

    static void Main(string[] args)
    {
        // args[0] must exist; with no arguments this line throws. When "async" is given it is
        // dropped, so a[0] is always the operation name.
        bool async = args[0] == "async";
        string[] a = args.Skip(async ? 1 : 0).ToArray();
        var subscribers = new SubscriberManagementService();
        DataSet errors = null, set = null;
        string[] list = null;
        bool result = false, flag = false;
        // An operation name that no case matches leaves result false with every output null, so
        // the program prints "False||null".
        switch (a[0])
        {
            case "AddNewUser":
                result = async ? subscribers.EndAddNewUser(subscribers.BeginAddNewUser(a[1], null, null), out errors) : subscribers.AddNewUser(a[1], out errors);
                break;
            case "GetSubscribersList":
                result = async ? subscribers.EndGetSubscribersList(subscribers.BeginGetSubscribersList(null, null), out list, out errors) : subscribers.GetSubscribersList(out list, out errors);
                break;
            case "Exists":
                result = async ? subscribers.EndExists(subscribers.BeginExists(a[1], null, null), out errors) : subscribers.Exists(a[1], out errors);
                break;
            case "GetSubscriptions":
                result = async ? subscribers.EndGetSubscriptions(subscribers.BeginGetSubscriptions(a[1], null, null), out set, out errors) : subscribers.GetSubscriptions(a[1], out set, out errors);
                break;
            case "UpdateDevicesCollection":
                // bool.Parse takes "true" or "false" in any letter case; any other text throws
                // before the call is made.
                result = async ? subscribers.EndUpdateDevicesCollection(subscribers.BeginUpdateDevicesCollection(a[1], Devices(bool.Parse(a[2])), null, null), out errors)
                    : subscribers.UpdateDevicesCollection(a[1], Devices(bool.Parse(a[2])), out errors);
                break;
            case "GetSubscribersImportance":
                result = async ? subscribers.EndGetSubscribersImportance(subscribers.BeginGetSubscribersImportance(a[1], null, null), out flag, out errors) : subscribers.GetSubscribersImportance(a[1], out flag, out errors);
                break;
            case "SubmitToEventProvider":
                var events = new NHEventProvider();
                result = async ? events.EndSubmitToEventProvider(events.BeginSubmitToEventProvider(a[1], null, null), out errors) : events.SubmitToEventProvider(a[1], out errors);
                break;
            case "GetNotificationHistory":
                var history = new GetNotificationsHistory();
                // a[4] is the offset in whole minutes and must parse as an int.
                int offset = int.Parse(a[4]);
                result = async ? history.EndGetNotificationHistory(history.BeginGetNotificationHistory(a[1], a[2], a[3], offset, null, null), out set, out errors)
                    : history.GetNotificationHistory(a[1], a[2], a[3], offset, out set, out errors);
                break;
        }
        // The first output present wins: the list, then the flag (for GetSubscribersImportance
        // only, because flag defaults to false), then the data set rows. A null set gives an empty
        // field rather than "null".
        string outputs = list != null ? string.Join(",", list) : a[0] == "GetSubscribersImportance" ? flag.ToString() : set != null ? Rows(set) : "";
        // Stripping "Error:" leaves only the values of each Error row, so one row reads as its
        // message text. A null error set prints "null".
        Console.WriteLine(result + "|" + outputs + "|" + Rows(errors).Replace("Error:", ""));
    }
}
