/*
 * Lets managed code subscribe to the client's COM event interface through a connection point. Each
 * add_ call advises one new sink helper that carries one delegate, and each remove_ call unadvises
 * the helper that matches. The provider wraps the client's runtime callable wrapper, which must
 * support UCOMIConnectionPointContainer. The connection point and the list of live helpers are
 * looked up lazily on the first add_ and cleared again when the last helper is removed. Every add_
 * and remove_ method locks on the provider instance, so all events share one lock, one point and
 * one list.
 */
using System;
using System.Runtime.InteropServices;
using System.Collections;


namespace MSIMCliSDKLib
{
	/// <summary>
	/// Implements the add_/remove_ pairs of the event interface. m_ConnectionPoint being null means
	/// no connection is open. m_aEventSinkHelpers holds one helper per live Advise, whichever event
	/// that helper serves.
	/// </summary>
	internal sealed class DIMServiceEvents_EventProvider : MSIMCliSDKLib.DIMServiceEvents_Event, IDisposable
	{
		//UCOMIConnectionPointContainer object for the connected server/container
		UCOMIConnectionPointContainer	m_ConnectionPointContainer;
		//Current active connections through this provider
		ArrayList						m_aEventSinkHelpers;
		//the connectionpoint for the event that this class provides
		UCOMIConnectionPoint			m_ConnectionPoint;

		/// <summary>
		/// Looks up the connection point and starts an empty helper list. Every add_ method calls
		/// it whenever m_ConnectionPoint is null, so it runs on first use and again after the last
		/// handler has been removed.
		/// </summary>
		private void Init()
		{ //standard initialization code, common to all connectable objects
			UCOMIConnectionPoint	aPoint = null;
            // The interface ID for FindConnectionPoint is built from a fixed 16-byte array and
            // names the outgoing interface that this provider connects to.
            Guid riid = new Guid(new byte[] { 148, 209, 83, 65, 33, 42, 202, 74, 141, 203, 192, 155, 234, 159, 126, 81 });
            // If the container offers no point for this ID, the call fails with an exception
            // before either field is assigned, and the add_ that triggered it fails too.
            m_ConnectionPointContainer.FindConnectionPoint(ref riid, out aPoint);
			m_ConnectionPoint = aPoint;
			// A fresh list replaces any earlier one. Helpers dropped when the fields were last
			// cleared are not carried over.
			m_aEventSinkHelpers = new ArrayList();
		}

		/// <summary>
		/// Opens a separate connection for this one handler by advising a fresh sink helper. Adding
		/// the same delegate twice therefore yields two helpers with two cookies, and each needs
		/// its own remove_ call.
		/// </summary>
		public void add_OnNetMeetingInviteCancelled(MSIMCliSDKLib.DIMServiceEvents_OnNetMeetingInviteCancelledEventHandler h)
		{ //standard event hookup code
			// Locks on the provider itself, the same lock every add_ and remove_ takes. Init,
			// Advise and list changes from different threads therefore run one at a time.
			System.Threading.Monitor.Enter(this);
			try
			{
				// Null before the first add_ and again after remove_ drops the last helper. In
				// both cases Init rebuilds the point and the list.
				if(m_ConnectionPoint == null)
				{
					Init();
				}
				DIMServiceEvents_SinkHelper aEventSinkHelper = new DIMServiceEvents_SinkHelper();
				int iCookie = 0;
				// Advise registers the helper as a sink and returns the cookie for this one
				// connection. If Advise throws, the helper is never listed, so nothing needs
				// undoing.
				m_ConnectionPoint.Advise(aEventSinkHelper, out iCookie);
				// The cookie is kept on the helper because remove_ needs it for Unadvise.
				aEventSinkHelper.m_dwCookie = iCookie;
				// Only this event's delegate field is assigned here. A remove_ for another event
				// skips this helper because it checks its own field for null.
				aEventSinkHelper.m_OnNetMeetingInviteCancelledDelegate = h;
				m_aEventSinkHelpers.Add(aEventSinkHelper);	    
			}
			finally
			{
				// Released in finally, so a COM failure in Init or Advise does not leave the
				// provider locked.
				System.Threading.Monitor.Exit(this);
			}
		}
		/// <summary>
		/// Detaches one registration of h. It scans the shared list for the first helper whose
		/// delegate for this event equals h, removes that helper and unadvises its cookie. Delegate
		/// equality compares target and method, so an equal delegate created separately still
		/// matches.
		/// </summary>
		public void remove_OnNetMeetingInviteCancelled(MSIMCliSDKLib.DIMServiceEvents_OnNetMeetingInviteCancelledEventHandler h)
		{ //standard event unhook code
			System.Threading.Monitor.Enter(this);
			try
			{
				// The count is taken before any removal. The loop breaks right after removing, so
				// shifted indices never matter, and the saved count shows whether this helper was
				// the only one. With no list (before the first add_ or after the last helper was
				// removed) the count is 0 and nothing changes.
				int iListSize = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
				for(int iIndex=0; iIndex<iListSize; iIndex++)
				{
					DIMServiceEvents_SinkHelper aSink = (DIMServiceEvents_SinkHelper)m_aEventSinkHelpers[iIndex];
					// Helpers added for other events fail the null check and are skipped. If
					// nothing matches, the loop ends with the list and the connection unchanged.
					if(aSink.m_OnNetMeetingInviteCancelledDelegate != null && aSink.m_OnNetMeetingInviteCancelledDelegate.Equals(h) == true)
					{
						m_aEventSinkHelpers.RemoveAt(iIndex);
						// Unadvise uses the cookie saved at add time, so only this connection ends
						// and the others on the same point stay live.
						m_ConnectionPoint.Unadvise(aSink.m_dwCookie);
						// A count of 1 before removal means the list is now empty, so both fields
						// are cleared and the next add_ of any event calls Init again. Example:
						// with one OnLogoff helper and one OnTextReceived helper the count is 2,
						// so removing one keeps the point and the list.
						if(iListSize == 1)
						{
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						// Stops at the first match. With two identical registrations, one call
						// ends only one of them.
						break;
					}
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Same hookup sequence as above, but h goes into the accepted-invite delegate field. The
		/// new helper joins the shared list beside helpers for every other event.
		/// </summary>
		public void add_OnNetMeetingInviteAccepted(MSIMCliSDKLib.DIMServiceEvents_OnNetMeetingInviteAcceptedEventHandler h)
		{ //standard event hookup code
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
				{
					Init();
				}
				DIMServiceEvents_SinkHelper aEventSinkHelper = new DIMServiceEvents_SinkHelper();
				int iCookie = 0;
				m_ConnectionPoint.Advise(aEventSinkHelper, out iCookie);
				aEventSinkHelper.m_dwCookie = iCookie;
				aEventSinkHelper.m_OnNetMeetingInviteAcceptedDelegate = h;
				m_aEventSinkHelpers.Add(aEventSinkHelper);	    
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		/// <summary>
		/// Finds the first helper whose accepted-invite delegate equals h. Helpers registered for
		/// the cancelled or received invite events are skipped even if they hold the same method.
		/// </summary>
		public void remove_OnNetMeetingInviteAccepted(MSIMCliSDKLib.DIMServiceEvents_OnNetMeetingInviteAcceptedEventHandler h)
		{ //standard event unhook code
			System.Threading.Monitor.Enter(this);
			try
			{
				int iListSize = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
				for(int iIndex=0; iIndex<iListSize; iIndex++)
				{
					DIMServiceEvents_SinkHelper aSink = (DIMServiceEvents_SinkHelper)m_aEventSinkHelpers[iIndex];
					if(aSink.m_OnNetMeetingInviteAcceptedDelegate != null && aSink.m_OnNetMeetingInviteAcceptedDelegate.Equals(h) == true)
					{
						m_aEventSinkHelpers.RemoveAt(iIndex);
						m_ConnectionPoint.Unadvise(aSink.m_dwCookie);
						if(iListSize == 1)
						{
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Each call advises a new helper under the shared lock. The cookie returned here is the
		/// only handle remove_OnNetMeetingInviteReceived has to end this connection.
		/// </summary>
		public void add_OnNetMeetingInviteReceived(MSIMCliSDKLib.DIMServiceEvents_OnNetMeetingInviteReceivedEventHandler h)
		{ //standard event hookup code
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
				{
					Init();
				}
				DIMServiceEvents_SinkHelper aEventSinkHelper = new DIMServiceEvents_SinkHelper();
				int iCookie = 0;
				m_ConnectionPoint.Advise(aEventSinkHelper, out iCookie);
				aEventSinkHelper.m_dwCookie = iCookie;
				aEventSinkHelper.m_OnNetMeetingInviteReceivedDelegate = h;
				m_aEventSinkHelpers.Add(aEventSinkHelper);	    
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		/// <summary>
		/// Removes one received-invite registration. The point and list are cleared only when this
		/// helper was the last entry of any kind.
		/// </summary>
		public void remove_OnNetMeetingInviteReceived(MSIMCliSDKLib.DIMServiceEvents_OnNetMeetingInviteReceivedEventHandler h)
		{ //standard event unhook code
			System.Threading.Monitor.Enter(this);
			try
			{
				int iListSize = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
				for(int iIndex=0; iIndex<iListSize; iIndex++)
				{
					DIMServiceEvents_SinkHelper aSink = (DIMServiceEvents_SinkHelper)m_aEventSinkHelpers[iIndex];
					if(aSink.m_OnNetMeetingInviteReceivedDelegate != null && aSink.m_OnNetMeetingInviteReceivedDelegate.Equals(h) == true)
					{
						m_aEventSinkHelpers.RemoveAt(iIndex);
						m_ConnectionPoint.Unadvise(aSink.m_dwCookie);
						if(iListSize == 1)
						{
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Hooks h into m_OnAppShutdownDelegate on its own connection. If Init has to run first and
		/// fails, no helper is created.
		/// </summary>
		public void add_OnAppShutdown(MSIMCliSDKLib.DIMServiceEvents_OnAppShutdownEventHandler h)
		{ //standard event hookup code
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
				{
					Init();
				}
				DIMServiceEvents_SinkHelper aEventSinkHelper = new DIMServiceEvents_SinkHelper();
				int iCookie = 0;
				m_ConnectionPoint.Advise(aEventSinkHelper, out iCookie);
				aEventSinkHelper.m_dwCookie = iCookie;
				aEventSinkHelper.m_OnAppShutdownDelegate = h;
				m_aEventSinkHelpers.Add(aEventSinkHelper);	    
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		/// <summary>
		/// Unhooks the first helper whose shutdown delegate equals h and unadvises its cookie.
		/// Other helpers keep their connections open.
		/// </summary>
		public void remove_OnAppShutdown(MSIMCliSDKLib.DIMServiceEvents_OnAppShutdownEventHandler h)
		{ //standard event unhook code
			System.Threading.Monitor.Enter(this);
			try
			{
				int iListSize = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
				for(int iIndex=0; iIndex<iListSize; iIndex++)
				{
					DIMServiceEvents_SinkHelper aSink = (DIMServiceEvents_SinkHelper)m_aEventSinkHelpers[iIndex];
					if(aSink.m_OnAppShutdownDelegate != null && aSink.m_OnAppShutdownDelegate.Equals(h) == true)
					{
						m_aEventSinkHelpers.RemoveAt(iIndex);
						m_ConnectionPoint.Unadvise(aSink.m_dwCookie);
						if(iListSize == 1)
						{
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Stores h in m_OnInviteContactDelegate on a newly advised helper. The list order follows
		/// the order of add_ calls across all events.
		/// </summary>
		public void add_OnInviteContact(MSIMCliSDKLib.DIMServiceEvents_OnInviteContactEventHandler h)
		{ //standard event hookup code
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
				{
					Init();
				}
				DIMServiceEvents_SinkHelper aEventSinkHelper = new DIMServiceEvents_SinkHelper();
				int iCookie = 0;
				m_ConnectionPoint.Advise(aEventSinkHelper, out iCookie);
				aEventSinkHelper.m_dwCookie = iCookie;
				aEventSinkHelper.m_OnInviteContactDelegate = h;
				m_aEventSinkHelpers.Add(aEventSinkHelper);	    
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		/// <summary>
		/// Because the scan runs front to back, the earliest matching invite-contact registration
		/// is the one removed.
		/// </summary>
		public void remove_OnInviteContact(MSIMCliSDKLib.DIMServiceEvents_OnInviteContactEventHandler h)
		{ //standard event unhook code
			System.Threading.Monitor.Enter(this);
			try
			{
				int iListSize = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
				for(int iIndex=0; iIndex<iListSize; iIndex++)
				{
					DIMServiceEvents_SinkHelper aSink = (DIMServiceEvents_SinkHelper)m_aEventSinkHelpers[iIndex];
					if(aSink.m_OnInviteContactDelegate != null && aSink.m_OnInviteContactDelegate.Equals(h) == true)
					{
						m_aEventSinkHelpers.RemoveAt(iIndex);
						m_ConnectionPoint.Unadvise(aSink.m_dwCookie);
						if(iListSize == 1)
						{
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Advises a helper for new session requests. The lock keeps this Advise from overlapping a
		/// concurrent remove_ that might clear m_ConnectionPoint.
		/// </summary>
		public void add_OnNewSessionRequest(MSIMCliSDKLib.DIMServiceEvents_OnNewSessionRequestEventHandler h)
		{ //standard event hookup code
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
				{
					Init();
				}
				DIMServiceEvents_SinkHelper aEventSinkHelper = new DIMServiceEvents_SinkHelper();
				int iCookie = 0;
				m_ConnectionPoint.Advise(aEventSinkHelper, out iCookie);
				aEventSinkHelper.m_dwCookie = iCookie;
				aEventSinkHelper.m_OnNewSessionRequestDelegate = h;
				m_aEventSinkHelpers.Add(aEventSinkHelper);	    
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		/// <summary>
		/// Matches on m_OnNewSessionRequestDelegate only and removes at most one helper per call.
		/// </summary>
		public void remove_OnNewSessionRequest(MSIMCliSDKLib.DIMServiceEvents_OnNewSessionRequestEventHandler h)
		{ //standard event unhook code
			System.Threading.Monitor.Enter(this);
			try
			{
				int iListSize = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
				for(int iIndex=0; iIndex<iListSize; iIndex++)
				{
					DIMServiceEvents_SinkHelper aSink = (DIMServiceEvents_SinkHelper)m_aEventSinkHelpers[iIndex];
					if(aSink.m_OnNewSessionRequestDelegate != null && aSink.m_OnNewSessionRequestDelegate.Equals(h) == true)
					{
						m_aEventSinkHelpers.RemoveAt(iIndex);
						m_ConnectionPoint.Unadvise(aSink.m_dwCookie);
						if(iListSize == 1)
						{
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Gives the session-leave handler its own cookie. It is not combined with other handlers
		/// for the same event.
		/// </summary>
		public void add_OnSessionMemberLeave(MSIMCliSDKLib.DIMServiceEvents_OnSessionMemberLeaveEventHandler h)
		{ //standard event hookup code
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
				{
					Init();
				}
				DIMServiceEvents_SinkHelper aEventSinkHelper = new DIMServiceEvents_SinkHelper();
				int iCookie = 0;
				m_ConnectionPoint.Advise(aEventSinkHelper, out iCookie);
				aEventSinkHelper.m_dwCookie = iCookie;
				aEventSinkHelper.m_OnSessionMemberLeaveDelegate = h;
				m_aEventSinkHelpers.Add(aEventSinkHelper);	    
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		/// <summary>
		/// The helper is taken out of the list before Unadvise runs. The cookie is read from the
		/// removed helper, so the index no longer matters.
		/// </summary>
		public void remove_OnSessionMemberLeave(MSIMCliSDKLib.DIMServiceEvents_OnSessionMemberLeaveEventHandler h)
		{ //standard event unhook code
			System.Threading.Monitor.Enter(this);
			try
			{
				int iListSize = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
				for(int iIndex=0; iIndex<iListSize; iIndex++)
				{
					DIMServiceEvents_SinkHelper aSink = (DIMServiceEvents_SinkHelper)m_aEventSinkHelpers[iIndex];
					if(aSink.m_OnSessionMemberLeaveDelegate != null && aSink.m_OnSessionMemberLeaveDelegate.Equals(h) == true)
					{
						m_aEventSinkHelpers.RemoveAt(iIndex);
						m_ConnectionPoint.Unadvise(aSink.m_dwCookie);
						if(iListSize == 1)
						{
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Registers h for new session members on a fresh helper and connection, initialising the
		/// point first if needed.
		/// </summary>
		public void add_OnNewSessionMember(MSIMCliSDKLib.DIMServiceEvents_OnNewSessionMemberEventHandler h)
		{ //standard event hookup code
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
				{
					Init();
				}
				DIMServiceEvents_SinkHelper aEventSinkHelper = new DIMServiceEvents_SinkHelper();
				int iCookie = 0;
				m_ConnectionPoint.Advise(aEventSinkHelper, out iCookie);
				aEventSinkHelper.m_dwCookie = iCookie;
				aEventSinkHelper.m_OnNewSessionMemberDelegate = h;
				m_aEventSinkHelpers.Add(aEventSinkHelper);	    
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		/// <summary>
		/// Removes the first helper whose new-member delegate equals h. Helpers for the leave event
		/// are skipped even when they share a method.
		/// </summary>
		public void remove_OnNewSessionMember(MSIMCliSDKLib.DIMServiceEvents_OnNewSessionMemberEventHandler h)
		{ //standard event unhook code
			System.Threading.Monitor.Enter(this);
			try
			{
				int iListSize = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
				for(int iIndex=0; iIndex<iListSize; iIndex++)
				{
					DIMServiceEvents_SinkHelper aSink = (DIMServiceEvents_SinkHelper)m_aEventSinkHelpers[iIndex];
					if(aSink.m_OnNewSessionMemberDelegate != null && aSink.m_OnNewSessionMemberDelegate.Equals(h) == true)
					{
						m_aEventSinkHelpers.RemoveAt(iIndex);
						m_ConnectionPoint.Unadvise(aSink.m_dwCookie);
						if(iListSize == 1)
						{
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Hooks session state changes the same way. The helper's cookie ties it to this connection
		/// alone.
		/// </summary>
		public void add_OnSessionStateChange(MSIMCliSDKLib.DIMServiceEvents_OnSessionStateChangeEventHandler h)
		{ //standard event hookup code
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
				{
					Init();
				}
				DIMServiceEvents_SinkHelper aEventSinkHelper = new DIMServiceEvents_SinkHelper();
				int iCookie = 0;
				m_ConnectionPoint.Advise(aEventSinkHelper, out iCookie);
				aEventSinkHelper.m_dwCookie = iCookie;
				aEventSinkHelper.m_OnSessionStateChangeDelegate = h;
				m_aEventSinkHelpers.Add(aEventSinkHelper);	    
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		/// <summary>
		/// A match here ends one state-change connection. Clearing both fields happens only when
		/// the list held exactly this one helper.
		/// </summary>
		public void remove_OnSessionStateChange(MSIMCliSDKLib.DIMServiceEvents_OnSessionStateChangeEventHandler h)
		{ //standard event unhook code
			System.Threading.Monitor.Enter(this);
			try
			{
				int iListSize = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
				for(int iIndex=0; iIndex<iListSize; iIndex++)
				{
					DIMServiceEvents_SinkHelper aSink = (DIMServiceEvents_SinkHelper)m_aEventSinkHelpers[iIndex];
					if(aSink.m_OnSessionStateChangeDelegate != null && aSink.m_OnSessionStateChangeDelegate.Equals(h) == true)
					{
						m_aEventSinkHelpers.RemoveAt(iIndex);
						m_ConnectionPoint.Unadvise(aSink.m_dwCookie);
						if(iListSize == 1)
						{
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Registers h for find results. The new helper is added to the list only after Advise has
		/// succeeded.
		/// </summary>
		public void add_OnFindResult(MSIMCliSDKLib.DIMServiceEvents_OnFindResultEventHandler h)
		{ //standard event hookup code
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
				{
					Init();
				}
				DIMServiceEvents_SinkHelper aEventSinkHelper = new DIMServiceEvents_SinkHelper();
				int iCookie = 0;
				m_ConnectionPoint.Advise(aEventSinkHelper, out iCookie);
				aEventSinkHelper.m_dwCookie = iCookie;
				aEventSinkHelper.m_OnFindResultDelegate = h;
				m_aEventSinkHelpers.Add(aEventSinkHelper);	    
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		/// <summary>
		/// Removes one find-result registration. When other helpers remain, the point and list
		/// persist for them.
		/// </summary>
		public void remove_OnFindResult(MSIMCliSDKLib.DIMServiceEvents_OnFindResultEventHandler h)
		{ //standard event unhook code
			System.Threading.Monitor.Enter(this);
			try
			{
				int iListSize = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
				for(int iIndex=0; iIndex<iListSize; iIndex++)
				{
					DIMServiceEvents_SinkHelper aSink = (DIMServiceEvents_SinkHelper)m_aEventSinkHelpers[iIndex];
					if(aSink.m_OnFindResultDelegate != null && aSink.m_OnFindResultDelegate.Equals(h) == true)
					{
						m_aEventSinkHelpers.RemoveAt(iIndex);
						m_ConnectionPoint.Unadvise(aSink.m_dwCookie);
						if(iListSize == 1)
						{
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Adds a send-result handler on its own connection. Calling it again with the same h adds
		/// a second, independent connection.
		/// </summary>
		public void add_OnSendResult(MSIMCliSDKLib.DIMServiceEvents_OnSendResultEventHandler h)
		{ //standard event hookup code
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
				{
					Init();
				}
				DIMServiceEvents_SinkHelper aEventSinkHelper = new DIMServiceEvents_SinkHelper();
				int iCookie = 0;
				m_ConnectionPoint.Advise(aEventSinkHelper, out iCookie);
				aEventSinkHelper.m_dwCookie = iCookie;
				aEventSinkHelper.m_OnSendResultDelegate = h;
				m_aEventSinkHelpers.Add(aEventSinkHelper);	    
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		/// <summary>
		/// Matches on m_OnSendResultDelegate and ends only the first matching connection.
		/// </summary>
		public void remove_OnSendResult(MSIMCliSDKLib.DIMServiceEvents_OnSendResultEventHandler h)
		{ //standard event unhook code
			System.Threading.Monitor.Enter(this);
			try
			{
				int iListSize = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
				for(int iIndex=0; iIndex<iListSize; iIndex++)
				{
					DIMServiceEvents_SinkHelper aSink = (DIMServiceEvents_SinkHelper)m_aEventSinkHelpers[iIndex];
					if(aSink.m_OnSendResultDelegate != null && aSink.m_OnSendResultDelegate.Equals(h) == true)
					{
						m_aEventSinkHelpers.RemoveAt(iIndex);
						m_ConnectionPoint.Unadvise(aSink.m_dwCookie);
						if(iListSize == 1)
						{
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Hooks the local state change result. Init runs lazily here if no connection is currently
		/// open.
		/// </summary>
		public void add_OnLocalStateChangeResult(MSIMCliSDKLib.DIMServiceEvents_OnLocalStateChangeResultEventHandler h)
		{ //standard event hookup code
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
				{
					Init();
				}
				DIMServiceEvents_SinkHelper aEventSinkHelper = new DIMServiceEvents_SinkHelper();
				int iCookie = 0;
				m_ConnectionPoint.Advise(aEventSinkHelper, out iCookie);
				aEventSinkHelper.m_dwCookie = iCookie;
				aEventSinkHelper.m_OnLocalStateChangeResultDelegate = h;
				m_aEventSinkHelpers.Add(aEventSinkHelper);	    
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		/// <summary>
		/// Unadvises the first helper whose local state delegate equals h. Helpers for the contact
		/// state event are separate fields and are not matched.
		/// </summary>
		public void remove_OnLocalStateChangeResult(MSIMCliSDKLib.DIMServiceEvents_OnLocalStateChangeResultEventHandler h)
		{ //standard event unhook code
			System.Threading.Monitor.Enter(this);
			try
			{
				int iListSize = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
				for(int iIndex=0; iIndex<iListSize; iIndex++)
				{
					DIMServiceEvents_SinkHelper aSink = (DIMServiceEvents_SinkHelper)m_aEventSinkHelpers[iIndex];
					if(aSink.m_OnLocalStateChangeResultDelegate != null && aSink.m_OnLocalStateChangeResultDelegate.Equals(h) == true)
					{
						m_aEventSinkHelpers.RemoveAt(iIndex);
						m_ConnectionPoint.Unadvise(aSink.m_dwCookie);
						if(iListSize == 1)
						{
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Registers h for local friendly-name change results, which are kept apart from the
		/// contact friendly-name field below.
		/// </summary>
		public void add_OnLocalFriendlyNameChangeResult(MSIMCliSDKLib.DIMServiceEvents_OnLocalFriendlyNameChangeResultEventHandler h)
		{ //standard event hookup code
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
				{
					Init();
				}
				DIMServiceEvents_SinkHelper aEventSinkHelper = new DIMServiceEvents_SinkHelper();
				int iCookie = 0;
				m_ConnectionPoint.Advise(aEventSinkHelper, out iCookie);
				aEventSinkHelper.m_dwCookie = iCookie;
				aEventSinkHelper.m_OnLocalFriendlyNameChangeResultDelegate = h;
				m_aEventSinkHelpers.Add(aEventSinkHelper);	    
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		/// <summary>
		/// Removes one local friendly-name registration. A contact friendly-name helper holding the
		/// same method is skipped because its local field is unset.
		/// </summary>
		public void remove_OnLocalFriendlyNameChangeResult(MSIMCliSDKLib.DIMServiceEvents_OnLocalFriendlyNameChangeResultEventHandler h)
		{ //standard event unhook code
			System.Threading.Monitor.Enter(this);
			try
			{
				int iListSize = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
				for(int iIndex=0; iIndex<iListSize; iIndex++)
				{
					DIMServiceEvents_SinkHelper aSink = (DIMServiceEvents_SinkHelper)m_aEventSinkHelpers[iIndex];
					if(aSink.m_OnLocalFriendlyNameChangeResultDelegate != null && aSink.m_OnLocalFriendlyNameChangeResultDelegate.Equals(h) == true)
					{
						m_aEventSinkHelpers.RemoveAt(iIndex);
						m_ConnectionPoint.Unadvise(aSink.m_dwCookie);
						if(iListSize == 1)
						{
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Advises a text-received helper. Each add_ costs one Advise on the client, so repeated
		/// adds grow the list and the client's connection count.
		/// </summary>
		public void add_OnTextReceived(MSIMCliSDKLib.DIMServiceEvents_OnTextReceivedEventHandler h)
		{ //standard event hookup code
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
				{
					Init();
				}
				DIMServiceEvents_SinkHelper aEventSinkHelper = new DIMServiceEvents_SinkHelper();
				int iCookie = 0;
				m_ConnectionPoint.Advise(aEventSinkHelper, out iCookie);
				aEventSinkHelper.m_dwCookie = iCookie;
				aEventSinkHelper.m_OnTextReceivedDelegate = h;
				m_aEventSinkHelpers.Add(aEventSinkHelper);	    
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		/// <summary>
		/// Ends one text-received connection by cookie. If it was the last helper, the next add_ of
		/// any kind starts over through Init.
		/// </summary>
		public void remove_OnTextReceived(MSIMCliSDKLib.DIMServiceEvents_OnTextReceivedEventHandler h)
		{ //standard event unhook code
			System.Threading.Monitor.Enter(this);
			try
			{
				int iListSize = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
				for(int iIndex=0; iIndex<iListSize; iIndex++)
				{
					DIMServiceEvents_SinkHelper aSink = (DIMServiceEvents_SinkHelper)m_aEventSinkHelpers[iIndex];
					if(aSink.m_OnTextReceivedDelegate != null && aSink.m_OnTextReceivedDelegate.Equals(h) == true)
					{
						m_aEventSinkHelpers.RemoveAt(iIndex);
						m_ConnectionPoint.Unadvise(aSink.m_dwCookie);
						if(iListSize == 1)
						{
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Hooks contact state changes on a new helper and saves the returned cookie for later
		/// removal.
		/// </summary>
		public void add_OnContactStateChanged(MSIMCliSDKLib.DIMServiceEvents_OnContactStateChangedEventHandler h)
		{ //standard event hookup code
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
				{
					Init();
				}
				DIMServiceEvents_SinkHelper aEventSinkHelper = new DIMServiceEvents_SinkHelper();
				int iCookie = 0;
				m_ConnectionPoint.Advise(aEventSinkHelper, out iCookie);
				aEventSinkHelper.m_dwCookie = iCookie;
				aEventSinkHelper.m_OnContactStateChangedDelegate = h;
				m_aEventSinkHelpers.Add(aEventSinkHelper);	    
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		/// <summary>
		/// Removes the first matching contact-state helper. If no helper matches, the list and the
		/// connection are left as they were.
		/// </summary>
		public void remove_OnContactStateChanged(MSIMCliSDKLib.DIMServiceEvents_OnContactStateChangedEventHandler h)
		{ //standard event unhook code
			System.Threading.Monitor.Enter(this);
			try
			{
				int iListSize = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
				for(int iIndex=0; iIndex<iListSize; iIndex++)
				{
					DIMServiceEvents_SinkHelper aSink = (DIMServiceEvents_SinkHelper)m_aEventSinkHelpers[iIndex];
					if(aSink.m_OnContactStateChangedDelegate != null && aSink.m_OnContactStateChangedDelegate.Equals(h) == true)
					{
						m_aEventSinkHelpers.RemoveAt(iIndex);
						m_ConnectionPoint.Unadvise(aSink.m_dwCookie);
						if(iListSize == 1)
						{
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Registers h in m_OnFriendlyNameChangeResultDelegate, the contact counterpart of the
		/// local friendly-name field.
		/// </summary>
		public void add_OnFriendlyNameChangeResult(MSIMCliSDKLib.DIMServiceEvents_OnFriendlyNameChangeResultEventHandler h)
		{ //standard event hookup code
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
				{
					Init();
				}
				DIMServiceEvents_SinkHelper aEventSinkHelper = new DIMServiceEvents_SinkHelper();
				int iCookie = 0;
				m_ConnectionPoint.Advise(aEventSinkHelper, out iCookie);
				aEventSinkHelper.m_dwCookie = iCookie;
				aEventSinkHelper.m_OnFriendlyNameChangeResultDelegate = h;
				m_aEventSinkHelpers.Add(aEventSinkHelper);	    
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		/// <summary>
		/// Matches on the contact friendly-name field only. It unadvises one connection and breaks.
		/// </summary>
		public void remove_OnFriendlyNameChangeResult(MSIMCliSDKLib.DIMServiceEvents_OnFriendlyNameChangeResultEventHandler h)
		{ //standard event unhook code
			System.Threading.Monitor.Enter(this);
			try
			{
				int iListSize = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
				for(int iIndex=0; iIndex<iListSize; iIndex++)
				{
					DIMServiceEvents_SinkHelper aSink = (DIMServiceEvents_SinkHelper)m_aEventSinkHelpers[iIndex];
					if(aSink.m_OnFriendlyNameChangeResultDelegate != null && aSink.m_OnFriendlyNameChangeResultDelegate.Equals(h) == true)
					{
						m_aEventSinkHelpers.RemoveAt(iIndex);
						m_ConnectionPoint.Unadvise(aSink.m_dwCookie);
						if(iListSize == 1)
						{
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Hooks list-remove results on a separate connection and adds the helper to the shared
		/// list.
		/// </summary>
		public void add_OnListRemoveResult(MSIMCliSDKLib.DIMServiceEvents_OnListRemoveResultEventHandler h)
		{ //standard event hookup code
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
				{
					Init();
				}
				DIMServiceEvents_SinkHelper aEventSinkHelper = new DIMServiceEvents_SinkHelper();
				int iCookie = 0;
				m_ConnectionPoint.Advise(aEventSinkHelper, out iCookie);
				aEventSinkHelper.m_dwCookie = iCookie;
				aEventSinkHelper.m_OnListRemoveResultDelegate = h;
				m_aEventSinkHelpers.Add(aEventSinkHelper);	    
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		/// <summary>
		/// Ends one list-remove registration. The captured count decides whether the shared fields
		/// are reset.
		/// </summary>
		public void remove_OnListRemoveResult(MSIMCliSDKLib.DIMServiceEvents_OnListRemoveResultEventHandler h)
		{ //standard event unhook code
			System.Threading.Monitor.Enter(this);
			try
			{
				int iListSize = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
				for(int iIndex=0; iIndex<iListSize; iIndex++)
				{
					DIMServiceEvents_SinkHelper aSink = (DIMServiceEvents_SinkHelper)m_aEventSinkHelpers[iIndex];
					if(aSink.m_OnListRemoveResultDelegate != null && aSink.m_OnListRemoveResultDelegate.Equals(h) == true)
					{
						m_aEventSinkHelpers.RemoveAt(iIndex);
						m_ConnectionPoint.Unadvise(aSink.m_dwCookie);
						if(iListSize == 1)
						{
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Registers h for list-add results, with the same lazy Init, Advise and cookie storage as
		/// every other add_.
		/// </summary>
		public void add_OnListAddResult(MSIMCliSDKLib.DIMServiceEvents_OnListAddResultEventHandler h)
		{ //standard event hookup code
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
				{
					Init();
				}
				DIMServiceEvents_SinkHelper aEventSinkHelper = new DIMServiceEvents_SinkHelper();
				int iCookie = 0;
				m_ConnectionPoint.Advise(aEventSinkHelper, out iCookie);
				aEventSinkHelper.m_dwCookie = iCookie;
				aEventSinkHelper.m_OnListAddResultDelegate = h;
				m_aEventSinkHelpers.Add(aEventSinkHelper);	    
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		/// <summary>
		/// Removes the first helper whose list-add delegate equals h. Helpers for list-remove
		/// results are never matched here.
		/// </summary>
		public void remove_OnListAddResult(MSIMCliSDKLib.DIMServiceEvents_OnListAddResultEventHandler h)
		{ //standard event unhook code
			System.Threading.Monitor.Enter(this);
			try
			{
				int iListSize = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
				for(int iIndex=0; iIndex<iListSize; iIndex++)
				{
					DIMServiceEvents_SinkHelper aSink = (DIMServiceEvents_SinkHelper)m_aEventSinkHelpers[iIndex];
					if(aSink.m_OnListAddResultDelegate != null && aSink.m_OnListAddResultDelegate.Equals(h) == true)
					{
						m_aEventSinkHelpers.RemoveAt(iIndex);
						m_ConnectionPoint.Unadvise(aSink.m_dwCookie);
						if(iListSize == 1)
						{
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Advises a logoff helper. Init and Advise both run inside the lock, so two first-time
		/// adds cannot each build a separate list.
		/// </summary>
		public void add_OnLogoff(MSIMCliSDKLib.DIMServiceEvents_OnLogoffEventHandler h)
		{ //standard event hookup code
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
				{
					Init();
				}
				DIMServiceEvents_SinkHelper aEventSinkHelper = new DIMServiceEvents_SinkHelper();
				int iCookie = 0;
				m_ConnectionPoint.Advise(aEventSinkHelper, out iCookie);
				aEventSinkHelper.m_dwCookie = iCookie;
				aEventSinkHelper.m_OnLogoffDelegate = h;
				m_aEventSinkHelpers.Add(aEventSinkHelper);	    
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		/// <summary>
		/// Unhooks one logoff handler. If it was the only helper left, both shared fields are
		/// cleared.
		/// </summary>
		public void remove_OnLogoff(MSIMCliSDKLib.DIMServiceEvents_OnLogoffEventHandler h)
		{ //standard event unhook code
			System.Threading.Monitor.Enter(this);
			try
			{
				int iListSize = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
				for(int iIndex=0; iIndex<iListSize; iIndex++)
				{
					DIMServiceEvents_SinkHelper aSink = (DIMServiceEvents_SinkHelper)m_aEventSinkHelpers[iIndex];
					if(aSink.m_OnLogoffDelegate != null && aSink.m_OnLogoffDelegate.Equals(h) == true)
					{
						m_aEventSinkHelpers.RemoveAt(iIndex);
						m_ConnectionPoint.Unadvise(aSink.m_dwCookie);
						if(iListSize == 1)
						{
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Registers h for logon results on its own connection. It behaves like the other add_
		/// methods.
		/// </summary>
		public void add_OnLogonResult(MSIMCliSDKLib.DIMServiceEvents_OnLogonResultEventHandler h)
		{ //standard event hookup code
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
				{
					Init();
				}
				DIMServiceEvents_SinkHelper aEventSinkHelper = new DIMServiceEvents_SinkHelper();
				int iCookie = 0;
				m_ConnectionPoint.Advise(aEventSinkHelper, out iCookie);
				aEventSinkHelper.m_dwCookie = iCookie;
				aEventSinkHelper.m_OnLogonResultDelegate = h;
				m_aEventSinkHelpers.Add(aEventSinkHelper);	    
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		/// <summary>
		/// Removes one logon-result registration by delegate equality and unadvises its saved
		/// cookie.
		/// </summary>
		public void remove_OnLogonResult(MSIMCliSDKLib.DIMServiceEvents_OnLogonResultEventHandler h)
		{ //standard event unhook code
			System.Threading.Monitor.Enter(this);
			try
			{
				int iListSize = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
				for(int iIndex=0; iIndex<iListSize; iIndex++)
				{
					DIMServiceEvents_SinkHelper aSink = (DIMServiceEvents_SinkHelper)m_aEventSinkHelpers[iIndex];
					if(aSink.m_OnLogonResultDelegate != null && aSink.m_OnLogonResultDelegate.Equals(h) == true)
					{
						m_aEventSinkHelpers.RemoveAt(iIndex);
						m_ConnectionPoint.Unadvise(aSink.m_dwCookie);
						if(iListSize == 1)
						{
							m_ConnectionPoint = null;
							m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Stores the container and does nothing else, so no connection point is looked up until
		/// the first add_. The cast throws at once if the wrapped object does not expose
		/// UCOMIConnectionPointContainer.
		/// </summary>
		public DIMServiceEvents_EventProvider(Object rcw)
		{ //standard constructor that the client has to use to instantiate the provider class
			m_ConnectionPointContainer = (UCOMIConnectionPointContainer)rcw;
		}

		/// <summary>
		/// Unadvises every helper still advised and clears both fields, so no event reaches a
		/// handler after Dispose.
		/// </summary>
		public void Dispose()
		{
			lock(this)
			{
				if(m_aEventSinkHelpers != null)
					foreach(DIMServiceEvents_SinkHelper aSink in m_aEventSinkHelpers)
						m_ConnectionPoint.Unadvise(aSink.m_dwCookie);
				m_ConnectionPoint = null;
				m_aEventSinkHelpers = null;
			}
			GC.SuppressFinalize(this);
		}
	}
}
