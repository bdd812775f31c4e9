/*
 * Stand-in for the instant-messaging client (the COM program that raises the events of
 * MSIMCliSDKLib), which cannot be had here. It is a plain connection-point container: one
 * connection point per outgoing interface it serves, each keeping its advised sinks by cookie, and
 * Raise, which calls a method on every sink advised for an interface, in Advise order.
 */
namespace IMClientStub
{
    using System;
    using System.Collections.Generic;
    using System.Runtime.InteropServices;

    public class IMClient : UCOMIConnectionPointContainer
    {
        // CONNECT_E_NOCONNECTION: what a COM container or point answers for an unknown ID or cookie.
        const int NoConnection = unchecked((int)0x80040200);

        readonly Dictionary<Guid, ConnectionPoint> points = new Dictionary<Guid, ConnectionPoint>();

        /// <summary>How many times FindConnectionPoint was asked for a point.</summary>
        public int FindConnectionPointCalls { get; private set; }

        /// <summary>Serves one connection point for each of the given sink interfaces.</summary>
        public IMClient(params Type[] sinkInterfaces)
        {
            foreach (Type sink in sinkInterfaces)
            {
                points[sink.GUID] = new ConnectionPoint(this, sink.GUID);
            }
        }

        public void FindConnectionPoint(ref Guid riid, out UCOMIConnectionPoint ppCP)
        {
            FindConnectionPointCalls++;
            ConnectionPoint point;
            if (!points.TryGetValue(riid, out point))
            {
                throw new COMException("No connection point for " + riid, NoConnection);
            }
            ppCP = point;
        }

        public void EnumConnectionPoints(out UCOMIEnumConnectionPoints ppEnum)
        {
            throw new NotImplementedException();
        }

        /// <summary>Number of sinks advised now on the point of TSink.</summary>
        public int AdvisedSinks<TSink>()
        {
            return points[typeof(TSink).GUID].Sinks.Count;
        }

        /// <summary>Raises an event: calls the method on every sink advised for TSink, in Advise order.</summary>
        public void Raise<TSink>(Action<TSink> call)
        {
            foreach (object sink in new List<object>(points[typeof(TSink).GUID].Sinks.Values))
            {
                call((TSink)sink);
            }
        }

        class ConnectionPoint : UCOMIConnectionPoint
        {
            readonly IMClient container;
            readonly Guid iid;
            int lastCookie;
            public readonly SortedDictionary<int, object> Sinks = new SortedDictionary<int, object>();

            public ConnectionPoint(IMClient container, Guid iid)
            {
                this.container = container;
                this.iid = iid;
            }

            public void Advise(object pUnkSink, out int pdwCookie)
            {
                pdwCookie = ++lastCookie;
                Sinks.Add(pdwCookie, pUnkSink);
            }

            public void Unadvise(int dwCookie)
            {
                if (!Sinks.Remove(dwCookie))
                {
                    throw new COMException("No sink with cookie " + dwCookie, NoConnection);
                }
            }

            public void GetConnectionInterface(out Guid pIID)
            {
                pIID = iid;
            }

            public void GetConnectionPointContainer(out UCOMIConnectionPointContainer ppCPC)
            {
                ppCPC = container;
            }

            public void EnumConnections(out UCOMIEnumConnections ppEnum)
            {
                throw new NotImplementedException();
            }
        }
    }
}
