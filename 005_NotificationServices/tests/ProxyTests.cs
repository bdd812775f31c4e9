/*
 * Runs every proxy operation in its own Mono process through Caller.exe and compares the single
 * line it prints. All calls reach one running service whose subscribers persist between calls and
 * between tests. Each test therefore works only on fresh random ids, created through Added (which
 * also checks the add) or NewId (for ids that must stay unknown or be added by the test itself).
 * An id has to be added before any other call that uses it can succeed.
 */
using System;
using System.Diagnostics;
using System.IO;
using Xunit;

namespace NotificationServices.Tests
{
    /// <summary>
    /// Through the proxies against the running stand-in, each call made by Caller.exe, whose
    /// App.config names the stand-in in WebServer. A call answers "result|outputs|error".
    /// </summary>
    public class ProxyTests
    {
        static string Call(params string[] args)
        {
            // Each argument is wrapped in quotes with inner quotes escaped, so an empty id and XML
            // text reach Caller as single arguments. For example, "" becomes the empty argument
            // that AddNewUser refuses.
            var info = new ProcessStartInfo("mono", "\"" + Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Caller.exe") + "\" " +
                string.Join(" ", Array.ConvertAll(args, arg => "\"" + arg.Replace("\"", "\\\"") + "\"")))
            {
                UseShellExecute = false,
                RedirectStandardOutput = true,
            };
            using (var caller = Process.Start(info))
            {
                // Output is read to the end before WaitForExit, so a full output pipe cannot stall
                // the child. Trim drops the newline that WriteLine adds.
                string answer = caller.StandardOutput.ReadToEnd().Trim();
                caller.WaitForExit();
                return answer;
            }
        }

        /// <summary>
        /// Produces "s" followed by the first 10 hex digits of a new GUID, 11 characters in all.
        /// </summary>
        static string NewId() => "s" + Guid.NewGuid().ToString("N").Substring(0, 10);

        static string Added()
        {
            string id = NewId();
            // Setup fails here, at the add, rather than later in the test that uses the id.
            Assert.Equal("True||", Call("AddNewUser", id));
            return id;
        }

        static string Event(string subscriberId, string text) =>
            "<Event><SubscriberId>" + subscriberId + "</SubscriberId><Text>" + text + "</Text></Event>";

        /// <summary>
        /// Formats the time with the sortable "s" pattern (date, 'T', time to the second, no zone),
        /// shifted from now by the given minutes.
        /// </summary>
        static string Utc(int minutes) => DateTime.UtcNow.AddMinutes(minutes).ToString("s");

        [Fact]
        public void AddNewUserAddsOnceAndRefusesAnEmptyOrExistingId()
        {
            string id = Added();
            Assert.Equal("False||Subscriber " + id + " already exists.", Call("AddNewUser", id));
            Assert.Equal("False||The subscriber ID is empty.", Call("AddNewUser", ""));
        }

        [Fact]
        public void GetSubscribersListListsTheAddedSubscribers()
        {
            string first = Added(), second = Added();
            string[] answer = Call("GetSubscribersList").Split('|');
            Assert.Equal("True", answer[0]);
            Assert.Contains(first, answer[1].Split(','));
            Assert.Contains(second, answer[1].Split(','));
        }

        [Fact]
        public void ExistsTellsWhetherASubscriberIsKnown()
        {
            Assert.Equal("True||", Call("Exists", Added()));
            Assert.Equal("False||", Call("Exists", NewId()));
        }

        [Fact]
        public void GetSubscriptionsOfANewSubscriberIsEmptyAndOfAnUnknownOneFails()
        {
            Assert.Equal("True||", Call("GetSubscriptions", Added()));
            string unknown = NewId();
            Assert.Equal("False||Subscriber " + unknown + " does not exist.", Call("GetSubscriptions", unknown));
        }

        [Fact]
        public void UpdateDevicesCollectionReplacesTheSubscriptions()
        {
            string id = Added(), unknown = NewId();
            Assert.Equal("True||", Call("UpdateDevicesCollection", id, "false"));
            // This is the single row that Caller's Devices(false) builds, so the update replaced
            // the empty subscription set with it.
            Assert.Equal("True|Device:phone,False|", Call("GetSubscriptions", id));
            Assert.Equal("False||Subscriber " + unknown + " does not exist.", Call("UpdateDevicesCollection", unknown, "false"));
        }

        [Fact]
        public void GetSubscribersImportanceFollowsTheStoredSubscriptions()
        {
            string id = Added();
            // A subscriber with no stored devices reports False until a device marked important is
            // stored.
            Assert.Equal("True|False|", Call("GetSubscribersImportance", id));
            Call("UpdateDevicesCollection", id, "true");
            Assert.Equal("True|True|", Call("GetSubscribersImportance", id));
        }

        [Fact]
        public void SubmitToEventProviderKeepsAnEventForAKnownSubscriberOnly()
        {
            string id = Added(), unknown = NewId();
            Assert.Equal("True||", Call("SubmitToEventProvider", Event(id, "disk full")));
            Assert.Equal("False||Subscriber " + unknown + " does not exist.", Call("SubmitToEventProvider", Event(unknown, "disk full")));
            // The XML is cut off, so parsing fails. Only the start of the message is fixed.
            Assert.StartsWith("False||The event is not well-formed XML", Call("SubmitToEventProvider", "<Event><SubscriberId>"));
        }

        [Fact]
        public void GetNotificationHistoryShiftsEachTimeByTheOffsetInMinutes()
        {
            string id = Added();
            Call("SubmitToEventProvider", Event(id, "disk full"));
            // The event is stamped about now. With an offset of 120 it falls inside the window of
            // 115 to 125 minutes ahead, and with 0 it falls outside and no rows come back.
            // StartsWith is used because the row ends with a time that is not known exactly.
            Assert.StartsWith("True|Notification:" + id + ",disk full,", Call("GetNotificationHistory", id, Utc(115), Utc(125), "120"));
            Assert.Equal("True||", Call("GetNotificationHistory", id, Utc(115), Utc(125), "0"));
            Assert.Equal("False||Cannot read the date 'yesterday'.", Call("GetNotificationHistory", id, "yesterday", Utc(125), "0"));
        }

        [Fact]
        public void BeginEndPairsReturnWhatTheBlockingCallsReturn()
        {
            string id = NewId();
            // NewId is used instead of Added because the add itself goes through the Begin/End
            // pair.
            Assert.Equal("True||", Call("async", "AddNewUser", id));
            Assert.Contains(id, Call("async", "GetSubscribersList").Split('|')[1].Split(','));
            Assert.Equal("True||", Call("async", "Exists", id));
            Assert.Equal("True||", Call("async", "UpdateDevicesCollection", id, "true"));
            Assert.Equal("True|Device:phone,True|", Call("async", "GetSubscriptions", id));
            Assert.Equal("True|True|", Call("async", "GetSubscribersImportance", id));
            Assert.StartsWith("False||The event is not well-formed XML", Call("async", "SubmitToEventProvider", "not xml"));
            Assert.Equal("True||", Call("async", "SubmitToEventProvider", Event(id, "up")));
            // With no offset, a window of five minutes either side of now holds the event just
            // submitted.
            Assert.StartsWith("True|Notification:" + id + ",up,", Call("async", "GetNotificationHistory", id, Utc(-5), Utc(5), "0"));
        }
    }
}
