/*
 * Bridges a COM event source to managed delegates, in two parallel pairs of classes: one pair for
 * the host's click, double-click and shutdown events, and one for window close, focus, move,
 * resize and show. Each event provider wraps a connection-point container. The first added handler
 * looks up the connection point. Every added handler gets its own sink object, registered with
 * Advise and kept in a list with its cookie. Removing a handler finds its sink, calls Unadvise,
 * and drops the connection point once the last sink is gone, so a later add looks it up again.
 */
namespace MSIMCliSDKLib
{
    using System;
    using System.Collections;
    using System.Runtime.InteropServices;
    using System.Threading;

    /// <summary>
    /// Sink that the COM source calls back for host events; ClassInterfaceType.None means no class
    /// interface is generated, so COM reaches it only through the event interface it implements.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    internal sealed class DMSIMHostEvents_SinkHelper : DMSIMHostEvents
    {
        /// <summary>
        /// Only one of these three delegates is set on any one sink, by the matching add_ method of
        /// the provider, so a sink forwards just one kind of event and ignores the rest.
        /// </summary>
        public DMSIMHostEvents_OnClickUserNotifyEventHandler m_OnClickUserNotifyDelegate;
        public DMSIMHostEvents_OnDoubleClickEventHandler m_OnDoubleClickDelegate;
        public DMSIMHostEvents_OnShutdownEventHandler m_OnShutdownDelegate;
        /// <summary>
        /// Cookie returned by Advise for this sink; the provider passes it to Unadvise when the
        /// handler is removed.
        /// </summary>
        public int m_dwCookie;

        /// <summary>
        /// A new sink starts with no cookie and no delegates, so events arriving before the
        /// provider assigns a handler are ignored.
        /// </summary>
        internal DMSIMHostEvents_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_OnClickUserNotifyDelegate = null;
            this.m_OnShutdownDelegate = null;
            this.m_OnDoubleClickDelegate = null;
        }

        /// <summary>
        /// Called by the COM source; forwards the value to the handler only when this sink was
        /// created for this event.
        /// </summary>
        public void OnClickUserNotify(int a)
        {
            if (this.m_OnClickUserNotifyDelegate != null)
            {
                this.m_OnClickUserNotifyDelegate(a);
            }
        }

        /// <summary>
        /// The argument is by reference, so a value the handler assigns to it flows back to the COM
        /// caller.
        /// </summary>
        public void OnDoubleClick(ref object a)
        {
            if (this.m_OnDoubleClickDelegate != null)
            {
                this.m_OnDoubleClickDelegate(ref a);
            }
        }

        /// <summary>
        /// Forwards shutdown with no arguments when this sink holds a shutdown handler.
        /// </summary>
        public void OnShutdown()
        {
            if (this.m_OnShutdownDelegate != null)
            {
                this.m_OnShutdownDelegate();
            }
        }
    }

    /// <summary>
    /// Implements the host event interface's add_ and remove_ accessors; all accessors lock on this
    /// instance, so subscription changes from different threads are serialized.
    /// </summary>
    internal sealed class DMSIMHostEvents_EventProvider : DMSIMHostEvents_Event, IDisposable
    {
        /// <summary>
        /// One sink per added handler, in the order added; null until the first add and again after
        /// the last sink is removed.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Null means no sinks are registered; add_ methods use that to decide whether Init must
        /// run first.
        /// </summary>
        private UCOMIConnectionPoint m_ConnectionPoint;
        /// <summary>
        /// Set once in the constructor and kept for the provider's lifetime, so the connection
        /// point can be looked up again after it is dropped.
        /// </summary>
        private UCOMIConnectionPointContainer m_ConnectionPointContainer;

        /// <summary>
        /// Only casts the container; no connection is made until a handler is added. A container
        /// that does not implement the interface fails here with an InvalidCastException.
        /// </summary>
        public DMSIMHostEvents_EventProvider(object container)
        {
            this.m_ConnectionPointContainer = (UCOMIConnectionPointContainer) container;
        }

        /// <summary>
        /// Registers one new sink for the handler even if the same handler was already added, so
        /// adding it twice means two callbacks per event and two removals to undo.
        /// </summary>
        public void add_OnClickUserNotify(DMSIMHostEvents_OnClickUserNotifyEventHandler handler)
        {
            // Held across Init, Advise and the list update so another thread never sees a
            // connection point without its list.
            Monitor.Enter(this);
            try
            {
                // Lazy setup: the first add, or the first add after every handler was removed,
                // fetches the connection point and a fresh list.
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                DMSIMHostEvents_SinkHelper helper = new DMSIMHostEvents_SinkHelper();
                int pdwCookie = 0;
                // The sink is advised before its delegate is set; an event arriving in between
                // finds a null delegate and is dropped. If Advise throws, the sink is never added
                // to the list.
                this.m_ConnectionPoint.Advise(helper, out pdwCookie);
                helper.m_dwCookie = pdwCookie;
                helper.m_OnClickUserNotifyDelegate = handler;
                // The sink is listed only after Advise succeeded, so every listed sink has a valid
                // cookie.
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as add_OnClickUserNotify, with the sink's double-click delegate set.
        /// </summary>
        public void add_OnDoubleClick(DMSIMHostEvents_OnDoubleClickEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                DMSIMHostEvents_SinkHelper helper = new DMSIMHostEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise(helper, out pdwCookie);
                helper.m_dwCookie = pdwCookie;
                helper.m_OnDoubleClickDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as add_OnClickUserNotify, with the sink's shutdown delegate set.
        /// </summary>
        public void add_OnShutdown(DMSIMHostEvents_OnShutdownEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                DMSIMHostEvents_SinkHelper helper = new DMSIMHostEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise(helper, out pdwCookie);
                helper.m_dwCookie = pdwCookie;
                helper.m_OnShutdownDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Unadvises every sink still advised and clears both fields, so no event reaches a
        /// handler after Dispose.
        /// </summary>
        public void Dispose()
        {
            lock (this)
            {
                if (this.m_aEventSinkHelpers != null)
                    foreach (DMSIMHostEvents_SinkHelper helper in this.m_aEventSinkHelpers)
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                this.m_ConnectionPoint = null;
                this.m_aEventSinkHelpers = null;
            }
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Called only under the lock from the add_ methods; finds the connection point for the
        /// outgoing interface and starts an empty sink list.
        /// </summary>
        private void Init()
        {
            UCOMIConnectionPoint ppCP = null;
            // Interface ID passed to FindConnectionPoint to pick which of the container's
            // connection points to return.
            Guid riid = new Guid(new byte[] { 
                0x65, 0xe1, 0x7d, 0xe2, 0x99, 0xa1, 0x27, 0x44, 0xa3, 0x8f, 190, 0xed, 8, 10, 0xc9, 0xd4
             });
            // If the container has no such connection point, FindConnectionPoint raises an error
            // and the add_ call fails before anything is stored.
            this.m_ConnectionPointContainer.FindConnectionPoint(ref riid, out ppCP);
            this.m_ConnectionPoint = ppCP;
            this.m_aEventSinkHelpers = new ArrayList();
        }

        /// <summary>
        /// Removes the first sink whose click delegate equals the handler; a handler that was never
        /// added leaves everything unchanged.
        /// </summary>
        public void remove_OnClickUserNotify(DMSIMHostEvents_OnClickUserNotifyEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                // Count is read before removal; the loop stops at the first match, so removing an
                // item never shifts an index it still visits. With no list (nothing added, or the
                // last sink removed) the count is 0 and nothing changes.
                int count = this.m_aEventSinkHelpers == null ? 0 : this.m_aEventSinkHelpers.Count;
                for (int i = 0; i < count; i++)
                {
                    DMSIMHostEvents_SinkHelper helper = (DMSIMHostEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    // Delegate equality compares target and method, so a new delegate built from
                    // the same method and object matches the one that was added.
                    if ((helper.m_OnClickUserNotifyDelegate != null) && helper.m_OnClickUserNotifyDelegate.Equals(handler))
                    {
                        // The sink leaves the list before Unadvise, so it is no longer tracked
                        // even if Unadvise throws.
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        // Count is from before removal: with two sinks, count is 2 and the
                        // connection stays; with one sink, count is 1, the list is now empty and
                        // both fields are cleared, so the next add calls Init again.
                        if (count <= 1)
                        {
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        // Only one sink per call is removed, undoing exactly one earlier add.
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same search and teardown as remove_OnClickUserNotify, matching the double-click
        /// delegate.
        /// </summary>
        public void remove_OnDoubleClick(DMSIMHostEvents_OnDoubleClickEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                int count = this.m_aEventSinkHelpers == null ? 0 : this.m_aEventSinkHelpers.Count;
                for (int i = 0; i < count; i++)
                {
                    DMSIMHostEvents_SinkHelper helper = (DMSIMHostEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    if ((helper.m_OnDoubleClickDelegate != null) && helper.m_OnDoubleClickDelegate.Equals(handler))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count <= 1)
                        {
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same search and teardown as remove_OnClickUserNotify, matching the shutdown delegate.
        /// </summary>
        public void remove_OnShutdown(DMSIMHostEvents_OnShutdownEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                int count = this.m_aEventSinkHelpers == null ? 0 : this.m_aEventSinkHelpers.Count;
                for (int i = 0; i < count; i++)
                {
                    DMSIMHostEvents_SinkHelper helper = (DMSIMHostEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    if ((helper.m_OnShutdownDelegate != null) && helper.m_OnShutdownDelegate.Equals(handler))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count <= 1)
                        {
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }
    }

    /// <summary>
    /// Sink for window events; like the host sink, each instance has one delegate set by its
    /// provider and ignores the other four events.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    internal sealed class DMSIMWindowEvents_SinkHelper : DMSIMWindowEvents
    {
        public DMSIMWindowEvents_OnCloseEventHandler m_OnCloseDelegate;
        public DMSIMWindowEvents_OnFocusEventHandler m_OnFocusDelegate;
        public DMSIMWindowEvents_OnMoveEventHandler m_OnMoveDelegate;
        public DMSIMWindowEvents_OnResizeEventHandler m_OnResizeDelegate;
        public DMSIMWindowEvents_OnShowEventHandler m_OnShowDelegate;
        /// <summary>
        /// Cookie from Advise, kept so the provider can Unadvise this sink.
        /// </summary>
        public int m_dwCookie;

        /// <summary>
        /// All five delegates start null; the provider sets exactly one after Advise.
        /// </summary>
        internal DMSIMWindowEvents_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_OnFocusDelegate = null;
            this.m_OnShowDelegate = null;
            this.m_OnResizeDelegate = null;
            this.m_OnCloseDelegate = null;
            this.m_OnMoveDelegate = null;
        }

        /// <summary>
        /// The second argument is by reference, so a value the handler assigns to it is returned to
        /// the COM caller.
        /// </summary>
        public void OnClose(int a, ref object b)
        {
            if (this.m_OnCloseDelegate != null)
            {
                this.m_OnCloseDelegate(a, ref b);
            }
        }

        /// <summary>
        /// Forwards both arguments unchanged when this sink holds a focus handler.
        /// </summary>
        public void OnFocus(int a, bool b)
        {
            if (this.m_OnFocusDelegate != null)
            {
                this.m_OnFocusDelegate(a, b);
            }
        }

        /// <summary>
        /// Forwards the three integer arguments in the same order.
        /// </summary>
        public void OnMove(int a, int b, int c)
        {
            if (this.m_OnMoveDelegate != null)
            {
                this.m_OnMoveDelegate(a, b, c);
            }
        }

        /// <summary>
        /// Forwards the four integer arguments in the same order.
        /// </summary>
        public void OnResize(int a, int b, int c, int d)
        {
            if (this.m_OnResizeDelegate != null)
            {
                this.m_OnResizeDelegate(a, b, c, d);
            }
        }

        /// <summary>
        /// Forwards both arguments unchanged when this sink holds a show handler.
        /// </summary>
        public void OnShow(int a, bool b)
        {
            if (this.m_OnShowDelegate != null)
            {
                this.m_OnShowDelegate(a, b);
            }
        }
    }

    /// <summary>
    /// Window-event counterpart of the host provider: the same lazy lookup, one sink per handler,
    /// and teardown when the last sink goes, all under a lock on this instance.
    /// </summary>
    internal sealed class DMSIMWindowEvents_EventProvider : DMSIMWindowEvents_Event, IDisposable
    {
        /// <summary>
        /// Null before the first add and after the last removal; otherwise holds every advised sink
        /// in the order added.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        private UCOMIConnectionPoint m_ConnectionPoint;
        private UCOMIConnectionPointContainer m_ConnectionPointContainer;

        /// <summary>
        /// Stores the cast container; the lookup waits for the first add_ call.
        /// </summary>
        public DMSIMWindowEvents_EventProvider(object container)
        {
            this.m_ConnectionPointContainer = (UCOMIConnectionPointContainer) container;
        }

        /// <summary>
        /// Looks up the connection point if needed, advises a new sink, records its cookie and
        /// close handler, and lists it, all under the lock.
        /// </summary>
        public void add_OnClose(DMSIMWindowEvents_OnCloseEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                DMSIMWindowEvents_SinkHelper helper = new DMSIMWindowEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise(helper, out pdwCookie);
                helper.m_dwCookie = pdwCookie;
                helper.m_OnCloseDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as add_OnClose, with the sink's focus delegate set.
        /// </summary>
        public void add_OnFocus(DMSIMWindowEvents_OnFocusEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                DMSIMWindowEvents_SinkHelper helper = new DMSIMWindowEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise(helper, out pdwCookie);
                helper.m_dwCookie = pdwCookie;
                helper.m_OnFocusDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as add_OnClose, with the sink's move delegate set.
        /// </summary>
        public void add_OnMove(DMSIMWindowEvents_OnMoveEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                DMSIMWindowEvents_SinkHelper helper = new DMSIMWindowEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise(helper, out pdwCookie);
                helper.m_dwCookie = pdwCookie;
                helper.m_OnMoveDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as add_OnClose, with the sink's resize delegate set.
        /// </summary>
        public void add_OnResize(DMSIMWindowEvents_OnResizeEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                DMSIMWindowEvents_SinkHelper helper = new DMSIMWindowEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise(helper, out pdwCookie);
                helper.m_dwCookie = pdwCookie;
                helper.m_OnResizeDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as add_OnClose, with the sink's show delegate set.
        /// </summary>
        public void add_OnShow(DMSIMWindowEvents_OnShowEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                DMSIMWindowEvents_SinkHelper helper = new DMSIMWindowEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise(helper, out pdwCookie);
                helper.m_dwCookie = pdwCookie;
                helper.m_OnShowDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Unadvises every sink still advised and clears both fields, so no event reaches a
        /// handler after Dispose.
        /// </summary>
        public void Dispose()
        {
            lock (this)
            {
                if (this.m_aEventSinkHelpers != null)
                    foreach (DMSIMWindowEvents_SinkHelper helper in this.m_aEventSinkHelpers)
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                this.m_ConnectionPoint = null;
                this.m_aEventSinkHelpers = null;
            }
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Fetches the window-event connection point by its interface ID and starts a new sink
        /// list; runs only under the lock, when no connection point is held.
        /// </summary>
        private void Init()
        {
            UCOMIConnectionPoint ppCP = null;
            Guid riid = new Guid(new byte[] { 
                0x39, 0x7b, 0x41, 0xd7, 0xb1, 0xeb, 0xa7, 0x45, 0x88, 0xc9, 0xb6, 0x9a, 0x7d, 0xc6, 0xe3, 0xbb
             });
            this.m_ConnectionPointContainer.FindConnectionPoint(ref riid, out ppCP);
            this.m_ConnectionPoint = ppCP;
            this.m_aEventSinkHelpers = new ArrayList();
        }

        /// <summary>
        /// Unadvises and drops the first sink holding an equal close delegate; when that was the
        /// only sink, the connection point and list are released.
        /// </summary>
        public void remove_OnClose(DMSIMWindowEvents_OnCloseEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                int count = this.m_aEventSinkHelpers == null ? 0 : this.m_aEventSinkHelpers.Count;
                for (int i = 0; i < count; i++)
                {
                    DMSIMWindowEvents_SinkHelper helper = (DMSIMWindowEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    if ((helper.m_OnCloseDelegate != null) && helper.m_OnCloseDelegate.Equals(handler))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count <= 1)
                        {
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same as remove_OnClose, matching the focus delegate; a duplicate handler needs one call
        /// per earlier add.
        /// </summary>
        public void remove_OnFocus(DMSIMWindowEvents_OnFocusEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                int count = this.m_aEventSinkHelpers == null ? 0 : this.m_aEventSinkHelpers.Count;
                for (int i = 0; i < count; i++)
                {
                    DMSIMWindowEvents_SinkHelper helper = (DMSIMWindowEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    if ((helper.m_OnFocusDelegate != null) && helper.m_OnFocusDelegate.Equals(handler))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count <= 1)
                        {
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same as remove_OnClose, matching the move delegate.
        /// </summary>
        public void remove_OnMove(DMSIMWindowEvents_OnMoveEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                int count = this.m_aEventSinkHelpers == null ? 0 : this.m_aEventSinkHelpers.Count;
                for (int i = 0; i < count; i++)
                {
                    DMSIMWindowEvents_SinkHelper helper = (DMSIMWindowEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    if ((helper.m_OnMoveDelegate != null) && helper.m_OnMoveDelegate.Equals(handler))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count <= 1)
                        {
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same as remove_OnClose, matching the resize delegate.
        /// </summary>
        public void remove_OnResize(DMSIMWindowEvents_OnResizeEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                int count = this.m_aEventSinkHelpers == null ? 0 : this.m_aEventSinkHelpers.Count;
                for (int i = 0; i < count; i++)
                {
                    DMSIMWindowEvents_SinkHelper helper = (DMSIMWindowEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    if ((helper.m_OnResizeDelegate != null) && helper.m_OnResizeDelegate.Equals(handler))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count <= 1)
                        {
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same as remove_OnClose, matching the show delegate; with three sinks left, count is 3
        /// and only the matching sink is unadvised.
        /// </summary>
        public void remove_OnShow(DMSIMWindowEvents_OnShowEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                int count = this.m_aEventSinkHelpers == null ? 0 : this.m_aEventSinkHelpers.Count;
                for (int i = 0; i < count; i++)
                {
                    DMSIMWindowEvents_SinkHelper helper = (DMSIMWindowEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    if ((helper.m_OnShowDelegate != null) && helper.m_OnShowDelegate.Equals(handler))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count <= 1)
                        {
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }
    }
}
