// Stand-in for the ZIP ActiveX component's side of its COM connection point (there is no COM
// here). It hands out its connection point for _IEvvotraZIPCtrlEvents, keeps the advised sinks
// under their cookies and fires the component's events to them. Members nothing calls throw.
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using EvvoDor;

namespace EvvoDorStubs
{
	public sealed class ZipComponentConnectionPoint : UCOMIConnectionPointContainer, UCOMIConnectionPoint
	{
		private readonly SortedDictionary<int, _IEvvotraZIPCtrlEvents> sinks = new SortedDictionary<int, _IEvvotraZIPCtrlEvents>();
		private int lastCookie;

		/// <summary>The cookies of the sinks advised now.</summary>
		public ICollection<int> Cookies
		{
			get { return sinks.Keys; }
		}

		/// <summary>Calls the event on every advised sink in the order they were advised.</summary>
		public void Fire(Action<_IEvvotraZIPCtrlEvents> raise)
		{
			foreach (_IEvvotraZIPCtrlEvents sink in new List<_IEvvotraZIPCtrlEvents>(sinks.Values))
			{
				raise(sink);
			}
		}

		public void FindConnectionPoint(ref Guid riid, out UCOMIConnectionPoint ppCP)
		{
			if (riid != typeof(_IEvvotraZIPCtrlEvents).GUID)
			{
				throw new COMException("No connection point for " + riid, unchecked((int)0x80040200));
			}
			ppCP = this;
		}

		public void Advise(object pUnkSink, out int pdwCookie)
		{
			_IEvvotraZIPCtrlEvents sink = pUnkSink as _IEvvotraZIPCtrlEvents;
			if (sink == null)
			{
				throw new COMException("The sink does not implement the event interface", unchecked((int)0x80040202));
			}
			pdwCookie = ++lastCookie;
			sinks.Add(pdwCookie, sink);
		}

		public void Unadvise(int dwCookie)
		{
			if (!sinks.Remove(dwCookie))
			{
				throw new COMException("No sink advised under cookie " + dwCookie, unchecked((int)0x80040200));
			}
		}

		public void EnumConnectionPoints(out UCOMIEnumConnectionPoints ppEnum)
		{
			throw new NotImplementedException();
		}

		public void GetConnectionInterface(out Guid pIID)
		{
			throw new NotImplementedException();
		}

		public void GetConnectionPointContainer(out UCOMIConnectionPointContainer ppCPC)
		{
			throw new NotImplementedException();
		}

		public void EnumConnections(out UCOMIEnumConnections ppEnum)
		{
			throw new NotImplementedException();
		}
	}
}
