/*
 * Tests MSIMCliSDKLib's event providers against the IMClient stub, which serves the three sink
 * interfaces passed to its constructor. Each test builds a provider the way the runtime does, adds
 * or removes delegate handlers, then raises sink calls through the stub and checks what the
 * handlers wrote into the shared calls list. For ref parameters, the test checks the value after
 * Raise returns, so a value a handler sets must reach the raiser. The stub's AdvisedSinks and
 * FindConnectionPointCalls counters show when a provider advises its sink, when it drops it, and
 * when it looks the connection point up again.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using IMClientStub;
using MSIMCliSDKLib;
using Xunit;

namespace MSIMCliSDKLib.Tests
{
    public class EventProviderTests
    {
        /// <summary>
        /// xUnit makes a new instance of the class for each test, so every test starts with a fresh
        /// client and an empty calls list.
        /// </summary>
        readonly IMClient client = new IMClient(typeof(DIMServiceEvents), typeof(DMSIMHostEvents), typeof(DMSIMWindowEvents));
        readonly List<string> calls = new List<string>();

        // As the runtime does: the provider named by the _Event interface's ComEventInterface attribute.
        static T Events<T>(object client)
        {
            // The attribute's EventProvider type is created with the client object as its only
            // constructor argument, and the result is cast to the _Event interface T.
            var attribute = (ComEventInterfaceAttribute)Attribute.GetCustomAttribute(typeof(T), typeof(ComEventInterfaceAttribute));
            return (T)Activator.CreateInstance(attribute.EventProvider, client);
        }

        [Fact]
        public void ServiceEventsReachTheirHandlerWithRefValuesFlowingBack()
        {
            var service = Events<DIMServiceEvents_Event>(client);
            DIMServiceEvents_OnTextReceivedEventHandler onText = (object ins, object contact, string subject, string message, ref object answer) =>
            {
                calls.Add(ins + "|" + contact + "|" + subject + "|" + message + "|" + answer);
                answer = "ack";
            };
            DIMServiceEvents_OnLogoffEventHandler onLogoff = code => calls.Add("logoff " + code);
            service.add_OnTextReceived(onText);
            service.add_OnLogoff(onLogoff);

            object reply = "in";
            // The handler sees "in" and sets "ack". The assertions below show that the provider's
            // sink writes the handler's ref value back to the raiser's variable.
            client.Raise<DIMServiceEvents>(s => s.OnTextReceived("session", "bob", "hi", "text", ref reply));
            // No OnLogonResult handler is added, so this raise must leave calls with its single
            // entry.
            client.Raise<DIMServiceEvents>(s => s.OnLogonResult(5));
            Assert.Equal(new[] { "session|bob|hi|text|in" }, calls);
            Assert.Equal("ack", reply);

            service.remove_OnTextReceived(onText);
            reply = "in";
            // OnTextReceived no longer has a handler, so reply stays "in". OnLogoff still records
            // "logoff 3", which shows that removing one event's handler leaves the other events
            // wired.
            client.Raise<DIMServiceEvents>(s => s.OnTextReceived("session", "bob", "hi", "text", ref reply));
            client.Raise<DIMServiceEvents>(s => s.OnLogoff(3));
            Assert.Equal(new[] { "session|bob|hi|text|in", "logoff 3" }, calls);
            Assert.Equal("in", reply);
        }

        [Fact]
        public void HostEventsReachTheirHandlerWithRefValuesFlowingBack()
        {
            var host = Events<DMSIMHostEvents_Event>(client);
            DMSIMHostEvents_OnDoubleClickEventHandler onDoubleClick = (ref object a) => { calls.Add("double " + a); a = 2; };
            host.add_OnDoubleClick(onDoubleClick);

            object value = 1;
            // OnShutdown has no handler, so only the double-click below is recorded.
            client.Raise<DMSIMHostEvents>(s => s.OnShutdown());
            client.Raise<DMSIMHostEvents>(s => s.OnDoubleClick(ref value));
            Assert.Equal(new[] { "double 1" }, calls);
            // The handler saw 1 and set 2, and the raiser's boxed value now reads 2.
            Assert.Equal(2, value);

            host.remove_OnDoubleClick(onDoubleClick);
            client.Raise<DMSIMHostEvents>(s => s.OnDoubleClick(ref value));
            Assert.Single(calls);
            // The provider's only handler is gone, so no sink stays advised on the host interface.
            Assert.Equal(0, client.AdvisedSinks<DMSIMHostEvents>());
        }

        [Fact]
        public void WindowEventsReachTheirHandlerWithArgumentsUnchanged()
        {
            var window = Events<DMSIMWindowEvents_Event>(client);
            DMSIMWindowEvents_OnResizeEventHandler onResize = (a, b, c, d) => calls.Add(string.Join(",", a, b, c, d));
            DMSIMWindowEvents_OnCloseEventHandler onClose = (int a, ref object b) => { calls.Add("close " + a + " " + b); b = "closed"; };
            window.add_OnResize(onResize);
            window.add_OnClose(onClose);

            object state = "open";
            client.Raise<DMSIMWindowEvents>(s => s.OnResize(1, 2, 3, 4));
            client.Raise<DMSIMWindowEvents>(s => s.OnClose(9, ref state));
            // OnShow has no handler and adds nothing; only the resize and close entries are
            // expected.
            client.Raise<DMSIMWindowEvents>(s => s.OnShow(9, true));
            Assert.Equal(new[] { "1,2,3,4", "close 9 open" }, calls);
            Assert.Equal("closed", state);

            window.remove_OnResize(onResize);
            window.remove_OnClose(onClose);
            client.Raise<DMSIMWindowEvents>(s => s.OnResize(1, 2, 3, 4));
            // The count stays at 2 because both handlers were removed before the resize was raised
            // again.
            Assert.Equal(2, calls.Count);
        }

        [Fact]
        public void HandlerAddedTwiceIsCalledTwiceAndNeedsTwoRemovals()
        {
            var service = Events<DIMServiceEvents_Event>(client);
            DIMServiceEvents_OnLogonResultEventHandler onLogon = code => calls.Add("logon " + code);
            service.add_OnLogonResult(onLogon);
            // The same delegate is added twice, so one raise calls it twice. Each removal below
            // takes away one copy, and only the second removal silences it.
            service.add_OnLogonResult(onLogon);
            client.Raise<DIMServiceEvents>(s => s.OnLogonResult(0));
            Assert.Equal(2, calls.Count);

            service.remove_OnLogonResult(onLogon);
            client.Raise<DIMServiceEvents>(s => s.OnLogonResult(0));
            Assert.Equal(3, calls.Count);

            service.remove_OnLogonResult(onLogon);
            client.Raise<DIMServiceEvents>(s => s.OnLogonResult(0));
            Assert.Equal(3, calls.Count);
        }

        [Fact]
        public void RemovingAHandlerNeverAddedChangesNothing()
        {
            var window = Events<DMSIMWindowEvents_Event>(client);
            DMSIMWindowEvents_OnFocusEventHandler onFocus = (a, b) => calls.Add("focus " + a + " " + b);
            window.add_OnFocus(onFocus);

            // A new lambda is a different delegate from onFocus, so this removal matches nothing.
            window.remove_OnFocus((a, b) => calls.Add("other"));
            // Converting onFocus.Invoke gives a new delegate of the OnShow handler type. OnShow
            // never had a handler, so this removal has nothing to match either.
            window.remove_OnShow(onFocus.Invoke);

            Assert.Equal(1, client.AdvisedSinks<DMSIMWindowEvents>());
            client.Raise<DMSIMWindowEvents>(s => s.OnFocus(4, false));
            Assert.Equal(new[] { "focus 4 False" }, calls);
        }

        [Fact]
        public void RemovingBeforeAnyAddOrAfterTheLastRemovalDoesNothing()
        {
            var service = Events<DIMServiceEvents_Event>(client);
            var host = Events<DMSIMHostEvents_Event>(client);
            var window = Events<DMSIMWindowEvents_Event>(client);
            DIMServiceEvents_OnLogoffEventHandler onLogoff = code => calls.Add("logoff " + code);
            DMSIMHostEvents_OnClickUserNotifyEventHandler onClick = a => calls.Add("click " + a);
            DMSIMWindowEvents_OnCloseEventHandler onClose = (int a, ref object b) => calls.Add("close " + a);

            // Removing before any add, on all three providers, must neither throw nor advise
            // anything.
            service.remove_OnLogoff(onLogoff);
            host.remove_OnClickUserNotify(onClick);
            window.remove_OnClose(onClose);

            service.add_OnLogoff(onLogoff);
            service.remove_OnLogoff(onLogoff);
            // A second removal after the last handler has gone must be a no-op as well.
            service.remove_OnLogoff(onLogoff);
            host.add_OnClickUserNotify(onClick);
            host.remove_OnClickUserNotify(onClick);
            host.remove_OnClickUserNotify(onClick);
            Assert.Equal(0, client.AdvisedSinks<DIMServiceEvents>());
            Assert.Equal(0, client.AdvisedSinks<DMSIMHostEvents>());
            Assert.Empty(calls);
        }

        [Fact]
        public void LastRemovalReleasesThePointAndTheNextAddLooksItUpAgain()
        {
            var host = Events<DMSIMHostEvents_Event>(client);
            DMSIMHostEvents_OnClickUserNotifyEventHandler onClick = a => calls.Add("click " + a);
            DMSIMHostEvents_OnShutdownEventHandler onShutdown = () => calls.Add("shutdown");
            host.add_OnClickUserNotify(onClick);
            host.add_OnShutdown(onShutdown);
            // Two adds on the same provider for different events led to one connection-point
            // lookup, so the provider reuses the point across its events.
            Assert.Equal(1, client.FindConnectionPointCalls);

            host.remove_OnClickUserNotify(onClick);
            // One handler remains, so the sink stays advised.
            Assert.Equal(1, client.AdvisedSinks<DMSIMHostEvents>());
            host.remove_OnShutdown(onShutdown);
            Assert.Equal(0, client.AdvisedSinks<DMSIMHostEvents>());

            host.add_OnClickUserNotify(onClick);
            // The last removal dropped the point, so this add looks it up again and the count
            // reaches 2.
            Assert.Equal(2, client.FindConnectionPointCalls);
            client.Raise<DMSIMHostEvents>(s => s.OnClickUserNotify(8));
            Assert.Equal(new[] { "click 8" }, calls);
        }

        [Fact]
        public void AnInterfaceTheClientDoesNotServeMakesAddFailWithNothingRegistered()
        {
            // This client serves only DIMServiceEvents, so the window provider's lookup fails.
            var serviceOnly = new IMClient(typeof(DIMServiceEvents));
            var window = Events<DMSIMWindowEvents_Event>(serviceOnly);

            var error = Assert.Throws<COMException>(() => window.add_OnMove((a, b, c) => calls.Add("move")));
            // ErrorCode is a signed int, so the hex literal is cast with unchecked to compare it.
            Assert.Equal(unchecked((int)0x80040200), error.ErrorCode);
            Assert.Equal(0, serviceOnly.AdvisedSinks<DIMServiceEvents>());
            // The failed add cached nothing, so a second add repeats the lookup and fails again.
            // That is why FindConnectionPointCalls reads 2.
            Assert.Throws<COMException>(() => window.add_OnMove((a, b, c) => calls.Add("move")));
            Assert.Equal(2, serviceOnly.FindConnectionPointCalls);
        }
    }
}
