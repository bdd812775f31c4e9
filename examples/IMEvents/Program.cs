/*
 * Example: subscribes to the instant-messaging client's events through MSIMCliSDKLib's event
 * providers, found as the runtime finds them (the ComEventInterface attribute of each _Event
 * interface), over the client stand-in of stubs/IMClient.
 */
using System;
using System.Runtime.InteropServices;
using IMClientStub;
using MSIMCliSDKLib;

class Program
{
    // The runtime's part: the attribute names the provider, which is made over the client object.
    static T Events<T>(object client)
    {
        var attribute = (ComEventInterfaceAttribute)Attribute.GetCustomAttribute(typeof(T), typeof(ComEventInterfaceAttribute));
        // Prints, for each _Event interface, the sink interface and the provider type that its
        // attribute names.
        Console.WriteLine("{0}: sink {1}, provider {2}", typeof(T).Name, attribute.SourceInterface.Name, attribute.EventProvider.Name);
        return (T)Activator.CreateInstance(attribute.EventProvider, client);
    }

    static void Main()
    {
        // The stub serves all three sink interfaces. In EventProviderTests, adding a handler for
        // an interface the client does not serve throws COMException.
        var client = new IMClient(typeof(DIMServiceEvents), typeof(DMSIMHostEvents), typeof(DMSIMWindowEvents));
        var service = Events<DIMServiceEvents_Event>(client);
        var host = Events<DMSIMHostEvents_Event>(client);
        var window = Events<DMSIMWindowEvents_Event>(client);

        DIMServiceEvents_OnTextReceivedEventHandler onText = (object ins, object contact, string subject, string message, ref object reply) =>
        {
            Console.WriteLine("text from {0}: [{1}] {2}", contact, subject, message);
            reply = "got it: " + message;
        };
        DIMServiceEvents_OnLogonResultEventHandler onLogon = code => Console.WriteLine("logon result: {0}", code);
        DMSIMHostEvents_OnClickUserNotifyEventHandler onClick = a => Console.WriteLine("host click: {0}", a);
        DMSIMWindowEvents_OnMoveEventHandler onMove = (x, y, z) => Console.WriteLine("window moved: {0},{1},{2}", x, y, z);
        service.add_OnTextReceived(onText);
        service.add_OnLogonResult(onLogon);
        host.add_OnClickUserNotify(onClick);
        window.add_OnMove(onMove);

        object answer = null;
        // answer starts as null, and onText sets it to "got it: are you there?", which the next
        // line prints.
        client.Raise<DIMServiceEvents>(sink => sink.OnTextReceived(null, "alice@example.com", "hello", "are you there?", ref answer));
        Console.WriteLine("answer through the ref argument: {0}", answer);
        client.Raise<DIMServiceEvents>(sink => sink.OnLogonResult(0));
        client.Raise<DMSIMHostEvents>(sink => sink.OnClickUserNotify(7));
        client.Raise<DMSIMWindowEvents>(sink => sink.OnMove(1, 2, 3));

        // Every handler is removed, so none of the providers has a handler left.
        service.remove_OnTextReceived(onText);
        service.remove_OnLogonResult(onLogon);
        host.remove_OnClickUserNotify(onClick);
        window.remove_OnMove(onMove);
        answer = null;
        // No handler is left to set the ref argument, so answer stays null.
        client.Raise<DIMServiceEvents>(sink => sink.OnTextReceived(null, "alice@example.com", "hello", "still there?", ref answer));
        // The "(none)" fallback prints because answer is still null. The sink count is expected to
        // be 0, as EventProviderTests shows after the last removal.
        Console.WriteLine("after removal: {0} sinks advised, answer {1}", client.AdvisedSinks<DIMServiceEvents>(), answer ?? "(none)");
    }
}
