using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using ASABTCPLib;
using Xunit;

public class EventProviderTests
{
	/// <summary>
	/// A connection-point container with one connection point that fires the control's events at
	/// every advised sink, as the control does.
	/// </summary>
	class Control : UCOMIConnectionPointContainer, UCOMIConnectionPoint
	{
		public readonly Dictionary<int, _DAsabtcpEvents> Sinks = new Dictionary<int, _DAsabtcpEvents>();
		public readonly List<int> Unadvised = new List<int>();
		public readonly List<Guid> Found = new List<Guid>();
		int lastCookie;

		public void FindConnectionPoint(ref Guid riid, out UCOMIConnectionPoint ppCP)
		{
			Found.Add(riid);
			ppCP = this;
		}

		public void Advise(object pUnkSink, out int pdwCookie)
		{
			pdwCookie = ++lastCookie;
			Sinks.Add(pdwCookie, (_DAsabtcpEvents)pUnkSink);
		}

		public void Unadvise(int dwCookie)
		{
			Sinks.Remove(dwCookie);
			Unadvised.Add(dwCookie);
		}

		public void FireComplete(short nResult)
		{
			foreach (_DAsabtcpEvents sink in new List<_DAsabtcpEvents>(Sinks.Values)) sink.Complete(nResult);
		}

		public void FireUnsolicited(string sNode, string sSlave, short nQty)
		{
			foreach (_DAsabtcpEvents sink in new List<_DAsabtcpEvents>(Sinks.Values)) sink.UnsolicitedMessage(sNode, sSlave, nQty);
		}

		public void EnumConnectionPoints(out UCOMIEnumConnectionPoints ppEnum) { throw new NotImplementedException(); }
		public void GetConnectionInterface(out Guid pIID) { throw new NotImplementedException(); }
		public void GetConnectionPointContainer(out UCOMIConnectionPointContainer ppCPC) { throw new NotImplementedException(); }
		public void EnumConnections(out UCOMIEnumConnections ppEnum) { throw new NotImplementedException(); }
	}

	[Fact]
	public void AddedHandlersReceiveTheirEvents()
	{
		Control control = new Control();
		_DAsabtcpEvents_Event events = new _DAsabtcpEvents_EventProvider(control);
		List<short> completed = new List<short>();
		List<string> messages = new List<string>();

		events.add_Complete(n => completed.Add(n));
		events.add_UnsolicitedMessage((node, slave, qty) => messages.Add(node + "/" + slave + "/" + qty));
		control.FireComplete(3);
		control.FireUnsolicited("node5", "N7:0", 4);

		// The connection point asked for is the control's event interface.
		Assert.Equal(new[] { typeof(_DAsabtcpEvents).GUID }, control.Found);
		// Each event reaches both sinks; the sink with no delegate for it ignores it.
		Assert.Equal(2, control.Sinks.Count);
		Assert.Equal(new short[] { 3 }, completed);
		Assert.Equal(new[] { "node5/N7:0/4" }, messages);
	}

	[Fact]
	public void RemovingAHandlerUnadvisesOnlyItsSink()
	{
		Control control = new Control();
		_DAsabtcpEvents_Event events = new _DAsabtcpEvents_EventProvider(control);
		int first = 0, second = 0;
		_DAsabtcpEvents_CompleteEventHandler hFirst = n => first++;

		events.add_Complete(hFirst);
		events.add_Complete(n => second++);
		events.remove_Complete(n => { });
		events.remove_Complete(hFirst);
		control.FireComplete(0);

		Assert.Equal(new[] { 1 }, control.Unadvised);
		Assert.Equal(new[] { 0, 1 }, new[] { first, second });
	}

	[Fact]
	public void DisposeUnadvisesEverySinkAndReleasesTheConnectionPoint()
	{
		Control control = new Control();
		_DAsabtcpEvents_EventProvider provider = new _DAsabtcpEvents_EventProvider(control);
		provider.add_Complete(n => { });
		provider.add_UnsolicitedMessage((node, slave, qty) => { });

		// A connection point made here is no COM object, so Marshal refuses to release it.
		ArgumentException refused = Assert.Throws<ArgumentException>(() => provider.Dispose());
		Assert.Equal("o", refused.ParamName);
		Assert.Equal(new[] { 1, 2 }, control.Unadvised);
		Assert.Empty(control.Sinks);

		// The provider let it go: the next handler looks the connection point up again.
		provider.add_Complete(n => { });
		Assert.Equal(2, control.Found.Count);
	}
}
