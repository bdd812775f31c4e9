/*
 * The outgoing (event) interfaces of the instant-messaging client's COM library, as the sink
 * helpers and event providers use them: for each one the sink interface that the client calls,
 * the _Event interface whose add_ and remove_ methods the provider implements, and one delegate
 * per event with the signature its sink method forwards. ComEventInterface joins each _Event
 * interface to its sink interface and provider, the way the runtime finds a provider.
 */
namespace MSIMCliSDKLib
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// Declares the event side of a COM library: three outgoing interfaces, each with a sink
    /// interface the source calls, an _Event interface of paired add_ and remove_ methods, and one
    /// delegate per event. ComEventInterface on each _Event interface names its sink interface and
    /// its provider class, and the provider implements the add_ and remove_ methods. In the host
    /// and window groups, the provider advises one sink object per added handler, and that sink
    /// forwards each call to its delegate with the arguments unchanged. So every delegate's
    /// parameter list, ref modifiers included, must stay identical to its sink method.
    /// </summary>
    [Guid("4153d194-2a21-4aca-8dcb-c09bea9f7e51")]
    public interface DIMServiceEvents
    {
        /// <summary>
        /// Insx is passed by reference, so a value the handler assigns to it goes back to the COM
        /// caller; the other four arguments only flow inward.
        /// </summary>
        void OnNetMeetingInviteCancelled(object Ins, object pContact, int ErrorCode, int IsMyInvite, ref object Insx);
        void OnNetMeetingInviteAccepted(object Ins, object pContact, int Version, int Prot, string IP, ref object Insx);
        void OnNetMeetingInviteReceived(object Ins, object pContact, int IsMyInvite, ref object Insx);
        /// <summary>
        /// Takes no arguments, so its delegate at 855 has an empty parameter list.
        /// </summary>
        void OnAppShutdown();
        void OnInviteContact(int Arg1, object Arg2, object Arg3);
        void OnNewSessionRequest(object Ins, object pContact, ref object Insx);
        void OnSessionMemberLeave(object Ins, object pContact);
        void OnNewSessionMember(object Ins, object pContact);
        void OnSessionStateChange(object Ins, int State);
        /// <summary>
        /// Ten parameters, four integers then six strings; the delegate at 861 repeats them in the
        /// same order, since forwarding is positional.
        /// </summary>
        void OnFindResult(int Arg1, int ErrCode, int ContactCountInRsp, int ContactCountFound, string AddrBuddy, string FriendlyName, string AddrHostPresenceProtocol, string AddrHostIMProtocol, string AddressProtocol, string AddressCorpProtocol);
        void OnSendResult(int hSendMessage, int nErrCode);
        /// <summary>
        /// pMe is by reference, so a handler can replace the object the caller sees after the call.
        /// </summary>
        void OnLocalStateChangeResult(int ErrCode, int State, string AddrProtocol, ref object pMe);
        void OnLocalFriendlyNameChangeResult(int ErrCode, string NewFriendlyName);
        void OnTextReceived(object Ins, object Contact, string Subject, string Message, ref object Insx);
        void OnContactStateChanged(object Ins, int State, string AddressProtocol, ref object Insx);
        void OnFriendlyNameChangeResult(int ErrCode, object pContact, string NewFriendlyName);
        void OnListRemoveResult(int Arg1, object Arg2, object Arg3);
        void OnListAddResult(int Arg1, object Arg2, object Arg3);
        void OnLogoff(int ErrCode);
        void OnLogonResult(int ErrCode);
    }

    /// <summary>
    /// The first type is the source interface and the second is the class that implements this
    /// interface's add_ and remove_ methods.
    /// </summary>
    [ComEventInterface(typeof(DIMServiceEvents), typeof(DIMServiceEvents_EventProvider))]
    public interface DIMServiceEvents_Event
    {
        /// <summary>
        /// Each add_ is paired with a remove_ of the same delegate type. In the host and window
        /// providers, each add_ advises one new sink, so each remove_ call undoes exactly one
        /// earlier add.
        /// </summary>
        void add_OnNetMeetingInviteCancelled(DIMServiceEvents_OnNetMeetingInviteCancelledEventHandler handler);
        void remove_OnNetMeetingInviteCancelled(DIMServiceEvents_OnNetMeetingInviteCancelledEventHandler handler);
        void add_OnNetMeetingInviteAccepted(DIMServiceEvents_OnNetMeetingInviteAcceptedEventHandler handler);
        void remove_OnNetMeetingInviteAccepted(DIMServiceEvents_OnNetMeetingInviteAcceptedEventHandler handler);
        void add_OnNetMeetingInviteReceived(DIMServiceEvents_OnNetMeetingInviteReceivedEventHandler handler);
        void remove_OnNetMeetingInviteReceived(DIMServiceEvents_OnNetMeetingInviteReceivedEventHandler handler);
        void add_OnAppShutdown(DIMServiceEvents_OnAppShutdownEventHandler handler);
        void remove_OnAppShutdown(DIMServiceEvents_OnAppShutdownEventHandler handler);
        void add_OnInviteContact(DIMServiceEvents_OnInviteContactEventHandler handler);
        void remove_OnInviteContact(DIMServiceEvents_OnInviteContactEventHandler handler);
        void add_OnNewSessionRequest(DIMServiceEvents_OnNewSessionRequestEventHandler handler);
        void remove_OnNewSessionRequest(DIMServiceEvents_OnNewSessionRequestEventHandler handler);
        void add_OnSessionMemberLeave(DIMServiceEvents_OnSessionMemberLeaveEventHandler handler);
        void remove_OnSessionMemberLeave(DIMServiceEvents_OnSessionMemberLeaveEventHandler handler);
        void add_OnNewSessionMember(DIMServiceEvents_OnNewSessionMemberEventHandler handler);
        void remove_OnNewSessionMember(DIMServiceEvents_OnNewSessionMemberEventHandler handler);
        void add_OnSessionStateChange(DIMServiceEvents_OnSessionStateChangeEventHandler handler);
        void remove_OnSessionStateChange(DIMServiceEvents_OnSessionStateChangeEventHandler handler);
        void add_OnFindResult(DIMServiceEvents_OnFindResultEventHandler handler);
        void remove_OnFindResult(DIMServiceEvents_OnFindResultEventHandler handler);
        void add_OnSendResult(DIMServiceEvents_OnSendResultEventHandler handler);
        void remove_OnSendResult(DIMServiceEvents_OnSendResultEventHandler handler);
        void add_OnLocalStateChangeResult(DIMServiceEvents_OnLocalStateChangeResultEventHandler handler);
        void remove_OnLocalStateChangeResult(DIMServiceEvents_OnLocalStateChangeResultEventHandler handler);
        void add_OnLocalFriendlyNameChangeResult(DIMServiceEvents_OnLocalFriendlyNameChangeResultEventHandler handler);
        void remove_OnLocalFriendlyNameChangeResult(DIMServiceEvents_OnLocalFriendlyNameChangeResultEventHandler handler);
        void add_OnTextReceived(DIMServiceEvents_OnTextReceivedEventHandler handler);
        void remove_OnTextReceived(DIMServiceEvents_OnTextReceivedEventHandler handler);
        void add_OnContactStateChanged(DIMServiceEvents_OnContactStateChangedEventHandler handler);
        void remove_OnContactStateChanged(DIMServiceEvents_OnContactStateChangedEventHandler handler);
        void add_OnFriendlyNameChangeResult(DIMServiceEvents_OnFriendlyNameChangeResultEventHandler handler);
        void remove_OnFriendlyNameChangeResult(DIMServiceEvents_OnFriendlyNameChangeResultEventHandler handler);
        void add_OnListRemoveResult(DIMServiceEvents_OnListRemoveResultEventHandler handler);
        void remove_OnListRemoveResult(DIMServiceEvents_OnListRemoveResultEventHandler handler);
        void add_OnListAddResult(DIMServiceEvents_OnListAddResultEventHandler handler);
        void remove_OnListAddResult(DIMServiceEvents_OnListAddResultEventHandler handler);
        void add_OnLogoff(DIMServiceEvents_OnLogoffEventHandler handler);
        void remove_OnLogoff(DIMServiceEvents_OnLogoffEventHandler handler);
        void add_OnLogonResult(DIMServiceEvents_OnLogonResultEventHandler handler);
        void remove_OnLogonResult(DIMServiceEvents_OnLogonResultEventHandler handler);
    }

    /// <summary>
    /// One delegate per DIMServiceEvents method, in the same order. Each signature, including every
    /// ref parameter, is copied from the matching method at 785 to 804.
    /// </summary>
    public delegate void DIMServiceEvents_OnNetMeetingInviteCancelledEventHandler(object Ins, object pContact, int ErrorCode, int IsMyInvite, ref object Insx);
    public delegate void DIMServiceEvents_OnNetMeetingInviteAcceptedEventHandler(object Ins, object pContact, int Version, int Prot, string IP, ref object Insx);
    public delegate void DIMServiceEvents_OnNetMeetingInviteReceivedEventHandler(object Ins, object pContact, int IsMyInvite, ref object Insx);
    public delegate void DIMServiceEvents_OnAppShutdownEventHandler();
    public delegate void DIMServiceEvents_OnInviteContactEventHandler(int Arg1, object Arg2, object Arg3);
    public delegate void DIMServiceEvents_OnNewSessionRequestEventHandler(object Ins, object pContact, ref object Insx);
    public delegate void DIMServiceEvents_OnSessionMemberLeaveEventHandler(object Ins, object pContact);
    public delegate void DIMServiceEvents_OnNewSessionMemberEventHandler(object Ins, object pContact);
    public delegate void DIMServiceEvents_OnSessionStateChangeEventHandler(object Ins, int State);
    /// <summary>
    /// Matches OnFindResult at 794 parameter for parameter.
    /// </summary>
    public delegate void DIMServiceEvents_OnFindResultEventHandler(int Arg1, int ErrCode, int ContactCountInRsp, int ContactCountFound, string AddrBuddy, string FriendlyName, string AddrHostPresenceProtocol, string AddrHostIMProtocol, string AddressProtocol, string AddressCorpProtocol);
    public delegate void DIMServiceEvents_OnSendResultEventHandler(int hSendMessage, int nErrCode);
    public delegate void DIMServiceEvents_OnLocalStateChangeResultEventHandler(int ErrCode, int State, string AddrProtocol, ref object pMe);
    public delegate void DIMServiceEvents_OnLocalFriendlyNameChangeResultEventHandler(int ErrCode, string NewFriendlyName);
    public delegate void DIMServiceEvents_OnTextReceivedEventHandler(object Ins, object Contact, string Subject, string Message, ref object Insx);
    public delegate void DIMServiceEvents_OnContactStateChangedEventHandler(object Ins, int State, string AddressProtocol, ref object Insx);
    public delegate void DIMServiceEvents_OnFriendlyNameChangeResultEventHandler(int ErrCode, object pContact, string NewFriendlyName);
    public delegate void DIMServiceEvents_OnListRemoveResultEventHandler(int Arg1, object Arg2, object Arg3);
    public delegate void DIMServiceEvents_OnListAddResultEventHandler(int Arg1, object Arg2, object Arg3);
    public delegate void DIMServiceEvents_OnLogoffEventHandler(int ErrCode);
    public delegate void DIMServiceEvents_OnLogonResultEventHandler(int ErrCode);

    /// <summary>
    /// The interface ID that COM callers use for this sink interface; DMSIMHostEvents_SinkHelper
    /// implements it, and that is the only way it is called.
    /// </summary>
    [Guid("e27de165-a199-4427-a38f-beed080ac9d4")]
    public interface DMSIMHostEvents
    {
        void OnClickUserNotify(int a);
        /// <summary>
        /// The argument is by reference; the sink passes it on with ref, so the handler's
        /// assignment reaches the caller.
        /// </summary>
        void OnDoubleClick(ref object a);
        void OnShutdown();
    }

    /// <summary>
    /// Names DMSIMHostEvents as the source and DMSIMHostEvents_EventProvider as the implementation.
    /// That provider looks up its connection point only when the first handler is added.
    /// </summary>
    [ComEventInterface(typeof(DMSIMHostEvents), typeof(DMSIMHostEvents_EventProvider))]
    public interface DMSIMHostEvents_Event
    {
        /// <summary>
        /// Three add_/remove_ pairs, one for each method of DMSIMHostEvents; a handler removed
        /// through the wrong event's remove_ is not found and nothing changes.
        /// </summary>
        void add_OnClickUserNotify(DMSIMHostEvents_OnClickUserNotifyEventHandler handler);
        void remove_OnClickUserNotify(DMSIMHostEvents_OnClickUserNotifyEventHandler handler);
        void add_OnDoubleClick(DMSIMHostEvents_OnDoubleClickEventHandler handler);
        void remove_OnDoubleClick(DMSIMHostEvents_OnDoubleClickEventHandler handler);
        void add_OnShutdown(DMSIMHostEvents_OnShutdownEventHandler handler);
        void remove_OnShutdown(DMSIMHostEvents_OnShutdownEventHandler handler);
    }

    /// <summary>
    /// The three host delegates mirror OnClickUserNotify, OnDoubleClick and OnShutdown; the ref on
    /// the second one is what lets a value flow back.
    /// </summary>
    public delegate void DMSIMHostEvents_OnClickUserNotifyEventHandler(int a);
    public delegate void DMSIMHostEvents_OnDoubleClickEventHandler(ref object a);
    public delegate void DMSIMHostEvents_OnShutdownEventHandler();

    /// <summary>
    /// Interface ID for the window sink interface, which DMSIMWindowEvents_SinkHelper implements.
    /// </summary>
    [Guid("d7417b39-ebb1-45a7-88c9-b69a7dc6e3bb")]
    public interface DMSIMWindowEvents
    {
        /// <summary>
        /// Only OnClose has a ref parameter in this group, so it is the only window event whose
        /// handler can pass a value back to the caller.
        /// </summary>
        void OnClose(int a, ref object b);
        void OnFocus(int a, bool b);
        void OnMove(int a, int b, int c);
        void OnResize(int a, int b, int c, int d);
        void OnShow(int a, bool b);
    }

    /// <summary>
    /// Links the window source interface to DMSIMWindowEvents_EventProvider, which implements these
    /// five add_/remove_ pairs.
    /// </summary>
    [ComEventInterface(typeof(DMSIMWindowEvents), typeof(DMSIMWindowEvents_EventProvider))]
    public interface DMSIMWindowEvents_Event
    {
        /// <summary>
        /// Adding the same handler twice advises two sinks, so there are two callbacks per event
        /// and two remove_ calls are needed to undo it.
        /// </summary>
        void add_OnClose(DMSIMWindowEvents_OnCloseEventHandler handler);
        void remove_OnClose(DMSIMWindowEvents_OnCloseEventHandler handler);
        void add_OnFocus(DMSIMWindowEvents_OnFocusEventHandler handler);
        void remove_OnFocus(DMSIMWindowEvents_OnFocusEventHandler handler);
        void add_OnMove(DMSIMWindowEvents_OnMoveEventHandler handler);
        void remove_OnMove(DMSIMWindowEvents_OnMoveEventHandler handler);
        void add_OnResize(DMSIMWindowEvents_OnResizeEventHandler handler);
        void remove_OnResize(DMSIMWindowEvents_OnResizeEventHandler handler);
        void add_OnShow(DMSIMWindowEvents_OnShowEventHandler handler);
        void remove_OnShow(DMSIMWindowEvents_OnShowEventHandler handler);
    }

    /// <summary>
    /// Signatures copied from OnClose through OnShow at 899 to 903; the sink helper calls each one
    /// with its arguments in the order received.
    /// </summary>
    public delegate void DMSIMWindowEvents_OnCloseEventHandler(int a, ref object b);
    public delegate void DMSIMWindowEvents_OnFocusEventHandler(int a, bool b);
    public delegate void DMSIMWindowEvents_OnMoveEventHandler(int a, int b, int c);
    public delegate void DMSIMWindowEvents_OnResizeEventHandler(int a, int b, int c, int d);
    /// <summary>
    /// Same parameter list as the focus delegate at 922, but a distinct type, so the two cannot be
    /// passed to each other's add_ method.
    /// </summary>
    public delegate void DMSIMWindowEvents_OnShowEventHandler(int a, bool b);
}
