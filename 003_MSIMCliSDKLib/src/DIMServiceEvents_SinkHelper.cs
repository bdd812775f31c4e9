/*
 * Receives a desktop instant-messaging client's event notifications through the DIMServiceEvents
 * interface and passes each one on to a delegate the host stores in a public field. Every event
 * method follows one path: it reads its field into a local, checks that copy for null, and calls
 * it with the arguments unchanged. The fields are the only shared state and are not synchronized,
 * so a handler may be assigned, replaced or cleared at any time, before or between notifications.
 * Any event whose field is null is dropped without effect.
 */
namespace MSIMCliSDKLib
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// With ClassInterfaceType.None no class interface is generated, so COM clients reach this
    /// object only through the interfaces it implements, here DIMServiceEvents.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    internal sealed class DIMServiceEvents_SinkHelper : DIMServiceEvents
    {
        /// <summary>
        /// One delegate field per event, all public so the hosting code can assign them directly; a
        /// null field means that event is ignored, and a multicast delegate calls every handler in
        /// its invocation list in order.
        /// </summary>
        public DIMServiceEvents_OnNetMeetingInviteCancelledEventHandler m_OnNetMeetingInviteCancelledDelegate;
        public DIMServiceEvents_OnNetMeetingInviteAcceptedEventHandler m_OnNetMeetingInviteAcceptedDelegate;
        public DIMServiceEvents_OnNetMeetingInviteReceivedEventHandler m_OnNetMeetingInviteReceivedDelegate;
        public DIMServiceEvents_OnAppShutdownEventHandler m_OnAppShutdownDelegate;
        public DIMServiceEvents_OnInviteContactEventHandler m_OnInviteContactDelegate;
        public DIMServiceEvents_OnNewSessionRequestEventHandler m_OnNewSessionRequestDelegate;
        public DIMServiceEvents_OnSessionMemberLeaveEventHandler m_OnSessionMemberLeaveDelegate;
        public DIMServiceEvents_OnNewSessionMemberEventHandler m_OnNewSessionMemberDelegate;
        public DIMServiceEvents_OnSessionStateChangeEventHandler m_OnSessionStateChangeDelegate;
        public DIMServiceEvents_OnFindResultEventHandler m_OnFindResultDelegate;
        public DIMServiceEvents_OnSendResultEventHandler m_OnSendResultDelegate;
        public DIMServiceEvents_OnLocalStateChangeResultEventHandler m_OnLocalStateChangeResultDelegate;
        public DIMServiceEvents_OnLocalFriendlyNameChangeResultEventHandler m_OnLocalFriendlyNameChangeResultDelegate;
        public DIMServiceEvents_OnTextReceivedEventHandler m_OnTextReceivedDelegate;
        public DIMServiceEvents_OnContactStateChangedEventHandler m_OnContactStateChangedDelegate;
        public DIMServiceEvents_OnFriendlyNameChangeResultEventHandler m_OnFriendlyNameChangeResultDelegate;
        public DIMServiceEvents_OnListRemoveResultEventHandler m_OnListRemoveResultDelegate;
        public DIMServiceEvents_OnListAddResultEventHandler m_OnListAddResultDelegate;
        public DIMServiceEvents_OnLogoffEventHandler m_OnLogoffDelegate;
        public DIMServiceEvents_OnLogonResultEventHandler m_OnLogonResultDelegate;
        /// <summary>
        /// Starts at 0 in the constructor and is never read or written by any method of this class;
        /// being public, any other value must be set by outside code.
        /// </summary>
        public int m_dwCookie;

        public void OnNetMeetingInviteCancelled(object Ins, object pContact, int ErrorCode, int IsMyInvite, ref object Insx)
        {
            // Reading the field once into a local means that if another thread clears the field
            // after the null check, the call still goes to the non-null copy instead of throwing
            // NullReferenceException.
            DIMServiceEvents_OnNetMeetingInviteCancelledEventHandler m_OnNetMeetingInviteCancelledDelegate = this.m_OnNetMeetingInviteCancelledDelegate;
            if (m_OnNetMeetingInviteCancelledDelegate != null)
            {
                // Insx is passed by ref, so a value the handler assigns to it is what this
                // method's caller sees afterward; with no handler registered it stays as it
                // arrived.
                m_OnNetMeetingInviteCancelledDelegate(Ins, pContact, ErrorCode, IsMyInvite, ref Insx);
            }
        }

        /// <summary>
        /// All six arguments, including the IP string and the Version and Prot numbers, go to the
        /// handler exactly as received, with no parsing or checking here.
        /// </summary>
        public void OnNetMeetingInviteAccepted(object Ins, object pContact, int Version, int Prot, string IP, ref object Insx)
        {
            DIMServiceEvents_OnNetMeetingInviteAcceptedEventHandler m_OnNetMeetingInviteAcceptedDelegate = this.m_OnNetMeetingInviteAcceptedDelegate;
            if (m_OnNetMeetingInviteAcceptedDelegate != null)
            {
                m_OnNetMeetingInviteAcceptedDelegate(Ins, pContact, Version, Prot, IP, ref Insx);
            }
        }

        public void OnNetMeetingInviteReceived(object Ins, object pContact, int IsMyInvite, ref object Insx)
        {
            DIMServiceEvents_OnNetMeetingInviteReceivedEventHandler m_OnNetMeetingInviteReceivedDelegate = this.m_OnNetMeetingInviteReceivedDelegate;
            if (m_OnNetMeetingInviteReceivedDelegate != null)
            {
                m_OnNetMeetingInviteReceivedDelegate(Ins, pContact, IsMyInvite, ref Insx);
            }
        }

        /// <summary>
        /// Carries no arguments, so the handler learns only that this notification arrived; an
        /// exception thrown by the handler propagates out of this method to its caller.
        /// </summary>
        public void OnAppShutdown()
        {
            DIMServiceEvents_OnAppShutdownEventHandler m_OnAppShutdownDelegate = this.m_OnAppShutdownDelegate;
            if (m_OnAppShutdownDelegate != null)
            {
                m_OnAppShutdownDelegate();
            }
        }

        /// <summary>
        /// Arg1, Arg2 and Arg3 are forwarded untouched in the same positions; nothing here gives
        /// them meaning.
        /// </summary>
        public void OnInviteContact(int Arg1, object Arg2, object Arg3)
        {
            DIMServiceEvents_OnInviteContactEventHandler m_OnInviteContactDelegate = this.m_OnInviteContactDelegate;
            if (m_OnInviteContactDelegate != null)
            {
                m_OnInviteContactDelegate(Arg1, Arg2, Arg3);
            }
        }

        /// <summary>
        /// Like the other ref-carrying events, the handler can replace Insx and the caller receives
        /// that replacement.
        /// </summary>
        public void OnNewSessionRequest(object Ins, object pContact, ref object Insx)
        {
            DIMServiceEvents_OnNewSessionRequestEventHandler m_OnNewSessionRequestDelegate = this.m_OnNewSessionRequestDelegate;
            if (m_OnNewSessionRequestDelegate != null)
            {
                m_OnNewSessionRequestDelegate(Ins, pContact, ref Insx);
            }
        }

        /// <summary>
        /// Leave and join notifications use separate fields, so a host can handle one without the
        /// other.
        /// </summary>
        public void OnSessionMemberLeave(object Ins, object pContact)
        {
            DIMServiceEvents_OnSessionMemberLeaveEventHandler m_OnSessionMemberLeaveDelegate = this.m_OnSessionMemberLeaveDelegate;
            if (m_OnSessionMemberLeaveDelegate != null)
            {
                m_OnSessionMemberLeaveDelegate(Ins, pContact);
            }
        }

        public void OnNewSessionMember(object Ins, object pContact)
        {
            DIMServiceEvents_OnNewSessionMemberEventHandler m_OnNewSessionMemberDelegate = this.m_OnNewSessionMemberDelegate;
            if (m_OnNewSessionMemberDelegate != null)
            {
                m_OnNewSessionMemberDelegate(Ins, pContact);
            }
        }

        /// <summary>
        /// State is an int passed through unchanged; this class attaches no meaning to its values.
        /// </summary>
        public void OnSessionStateChange(object Ins, int State)
        {
            DIMServiceEvents_OnSessionStateChangeEventHandler m_OnSessionStateChangeDelegate = this.m_OnSessionStateChangeDelegate;
            if (m_OnSessionStateChangeDelegate != null)
            {
                m_OnSessionStateChangeDelegate(Ins, State);
            }
        }

        /// <summary>
        /// The ten arguments keep their order, so a call with ErrCode 0, ContactCountInRsp 1 and
        /// ContactCountFound 1 reaches the handler as exactly (Arg1, 0, 1, 1, AddrBuddy, ...) with
        /// the five address and name strings after them.
        /// </summary>
        public void OnFindResult(int Arg1, int ErrCode, int ContactCountInRsp, int ContactCountFound, string AddrBuddy, string FriendlyName, string AddrHostPresenceProtocol, string AddrHostIMProtocol, string AddressProtocol, string AddressCorpProtocol)
        {
            DIMServiceEvents_OnFindResultEventHandler m_OnFindResultDelegate = this.m_OnFindResultDelegate;
            if (m_OnFindResultDelegate != null)
            {
                m_OnFindResultDelegate(Arg1, ErrCode, ContactCountInRsp, ContactCountFound, AddrBuddy, FriendlyName, AddrHostPresenceProtocol, AddrHostIMProtocol, AddressProtocol, AddressCorpProtocol);
            }
        }

        /// <summary>
        /// hSendMessage and nErrCode are handed over as plain ints; matching a result to an earlier
        /// send is left to the handler.
        /// </summary>
        public void OnSendResult(int hSendMessage, int nErrCode)
        {
            DIMServiceEvents_OnSendResultEventHandler m_OnSendResultDelegate = this.m_OnSendResultDelegate;
            if (m_OnSendResultDelegate != null)
            {
                m_OnSendResultDelegate(hSendMessage, nErrCode);
            }
        }

        /// <summary>
        /// pMe is the ref argument here; whatever the handler stores in it goes back to the caller,
        /// while ErrCode, State and AddrProtocol are passed by value.
        /// </summary>
        public void OnLocalStateChangeResult(int ErrCode, int State, string AddrProtocol, ref object pMe)
        {
            DIMServiceEvents_OnLocalStateChangeResultEventHandler m_OnLocalStateChangeResultDelegate = this.m_OnLocalStateChangeResultDelegate;
            if (m_OnLocalStateChangeResultDelegate != null)
            {
                m_OnLocalStateChangeResultDelegate(ErrCode, State, AddrProtocol, ref pMe);
            }
        }

        /// <summary>
        /// Only the error code and the new name string are forwarded; no contact object accompanies
        /// this event, unlike OnFriendlyNameChangeResult.
        /// </summary>
        public void OnLocalFriendlyNameChangeResult(int ErrCode, string NewFriendlyName)
        {
            DIMServiceEvents_OnLocalFriendlyNameChangeResultEventHandler m_OnLocalFriendlyNameChangeResultDelegate = this.m_OnLocalFriendlyNameChangeResultDelegate;
            if (m_OnLocalFriendlyNameChangeResultDelegate != null)
            {
                m_OnLocalFriendlyNameChangeResultDelegate(ErrCode, NewFriendlyName);
            }
        }

        /// <summary>
        /// Subject and Message are passed on as received, including null or empty strings, since
        /// nothing here inspects them.
        /// </summary>
        public void OnTextReceived(object Ins, object Contact, string Subject, string Message, ref object Insx)
        {
            DIMServiceEvents_OnTextReceivedEventHandler m_OnTextReceivedDelegate = this.m_OnTextReceivedDelegate;
            if (m_OnTextReceivedDelegate != null)
            {
                m_OnTextReceivedDelegate(Ins, Contact, Subject, Message, ref Insx);
            }
        }

        /// <summary>
        /// State and AddressProtocol go by value, Insx by ref, matching the handler's parameter
        /// list one to one.
        /// </summary>
        public void OnContactStateChanged(object Ins, int State, string AddressProtocol, ref object Insx)
        {
            DIMServiceEvents_OnContactStateChangedEventHandler m_OnContactStateChangedDelegate = this.m_OnContactStateChangedDelegate;
            if (m_OnContactStateChangedDelegate != null)
            {
                m_OnContactStateChangedDelegate(Ins, State, AddressProtocol, ref Insx);
            }
        }

        /// <summary>
        /// Carries the affected contact object between the error code and the new name, in that
        /// order.
        /// </summary>
        public void OnFriendlyNameChangeResult(int ErrCode, object pContact, string NewFriendlyName)
        {
            DIMServiceEvents_OnFriendlyNameChangeResultEventHandler m_OnFriendlyNameChangeResultDelegate = this.m_OnFriendlyNameChangeResultDelegate;
            if (m_OnFriendlyNameChangeResultDelegate != null)
            {
                m_OnFriendlyNameChangeResultDelegate(ErrCode, pContact, NewFriendlyName);
            }
        }

        /// <summary>
        /// Remove and add results have the same shape, three arguments forwarded in the same
        /// positions, but use separate fields so each can have its own handler.
        /// </summary>
        public void OnListRemoveResult(int Arg1, object Arg2, object Arg3)
        {
            DIMServiceEvents_OnListRemoveResultEventHandler m_OnListRemoveResultDelegate = this.m_OnListRemoveResultDelegate;
            if (m_OnListRemoveResultDelegate != null)
            {
                m_OnListRemoveResultDelegate(Arg1, Arg2, Arg3);
            }
        }

        public void OnListAddResult(int Arg1, object Arg2, object Arg3)
        {
            DIMServiceEvents_OnListAddResultEventHandler m_OnListAddResultDelegate = this.m_OnListAddResultDelegate;
            if (m_OnListAddResultDelegate != null)
            {
                m_OnListAddResultDelegate(Arg1, Arg2, Arg3);
            }
        }

        /// <summary>
        /// With no handler assigned, a logoff with any ErrCode returns doing nothing.
        /// </summary>
        public void OnLogoff(int ErrCode)
        {
            DIMServiceEvents_OnLogoffEventHandler m_OnLogoffDelegate = this.m_OnLogoffDelegate;
            if (m_OnLogoffDelegate != null)
            {
                m_OnLogoffDelegate(ErrCode);
            }
        }

        /// <summary>
        /// If a handler is assigned, OnLogonResult(0) calls it once with 0; if the delegate is
        /// multicast, each handler in its list gets that same 0.
        /// </summary>
        public void OnLogonResult(int ErrCode)
        {
            DIMServiceEvents_OnLogonResultEventHandler m_OnLogonResultDelegate = this.m_OnLogonResultDelegate;
            if (m_OnLogonResultDelegate != null)
            {
                m_OnLogonResultDelegate(ErrCode);
            }
        }

        /// <summary>
        /// Internal, so only code in this assembly can create the helper; every event starts
        /// unhandled until a field is assigned.
        /// </summary>
        internal DIMServiceEvents_SinkHelper()
        {
            // These assignments match the defaults C# already gives fields, so the object starts
            // with a zero m_dwCookie and every delegate null.
            this.m_dwCookie = 0;
            this.m_OnNetMeetingInviteCancelledDelegate = null;
            this.m_OnNetMeetingInviteAcceptedDelegate = null;
            this.m_OnNetMeetingInviteReceivedDelegate = null;
            this.m_OnAppShutdownDelegate = null;
            this.m_OnInviteContactDelegate = null;
            this.m_OnNewSessionRequestDelegate = null;
            this.m_OnSessionMemberLeaveDelegate = null;
            this.m_OnNewSessionMemberDelegate = null;
            this.m_OnSessionStateChangeDelegate = null;
            this.m_OnFindResultDelegate = null;
            this.m_OnSendResultDelegate = null;
            this.m_OnLocalStateChangeResultDelegate = null;
            this.m_OnLocalFriendlyNameChangeResultDelegate = null;
            this.m_OnTextReceivedDelegate = null;
            this.m_OnContactStateChangedDelegate = null;
            this.m_OnFriendlyNameChangeResultDelegate = null;
            this.m_OnListRemoveResultDelegate = null;
            this.m_OnListAddResultDelegate = null;
            this.m_OnLogoffDelegate = null;
            this.m_OnLogonResultDelegate = null;
        }
    }
}
