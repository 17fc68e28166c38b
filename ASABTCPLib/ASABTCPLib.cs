/*
 * Exposes an ActiveX control to .NET: AsabtcpClass is a COM-imported class whose extern members
 * have no body, so the runtime forwards each call through the IDispatch interface _DAsabtcp, using
 * the dispatch id on the member. Values are read and written by a short index, either through
 * typed get/set pairs or through the Get...M/Set...M methods. Refresh, Disconnect and AboutBox
 * take no data. The control reports back through two events, Complete and UnsolicitedMessage.
 * Handlers reach it through _DAsabtcpEvents_EventProvider, which finds the control's connection
 * point on first use, advises one _DAsabtcpEvents_SinkHelper per handler, and unadvises and
 * releases it when the last handler goes or on Cleanup.
 */
namespace ASABTCPLib
{
	using System;
	using System.Runtime.InteropServices;
	using System.Runtime.CompilerServices;
	using System.Collections;

	/// <summary>
	/// The runtime creates the control from the Guid on this class. ComSourceInterfaces names
	/// _DAsabtcpEvents as the outgoing interface whose calls become the Complete and
	/// UnsolicitedMessage events.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None), ComSourceInterfaces("ASABTCPLib._DAsabtcpEvents\0\0")]
	[Guid("8657A308-CA03-11D4-80DA-0050DA2CCA1A"), ComImport]
	[TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FLicensed | TypeLibTypeFlags.FControl)]
	public class AsabtcpClass : _DAsabtcp, Asabtcp, _DAsabtcpEvents_Event
	{
		/// <summary>
		/// This getter and the setter below share dispatch id 36, so the control tells them apart
		/// by property get versus put, not by id. nIndex picks the element, and R4 marshalling
		/// keeps the value a 4-byte float on both sides.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(36), PreserveSig]
		[return: MarshalAs(UnmanagedType.R4)]
		public virtual extern float get_DataFloat(short nIndex);
	
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(36), PreserveSig]
		public virtual extern void set_DataFloat(short nIndex, [In, MarshalAs(UnmanagedType.R4)]float p1);
	
		/// <summary>
		/// Ids 37, 39 and 40 follow the same shared get/put pattern as 36, for int, bool and short
		/// values.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(37), PreserveSig]
		public virtual extern int get_DataLong(short nIndex);
	
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(37), PreserveSig]
		public virtual extern void set_DataLong(short nIndex, int p1);
	
		/// <summary>
		/// Has no matching setter in this class, so slave words can only be read from here.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(38), PreserveSig]
		public virtual extern short get_SlaveDataWord(short nIndex);
	
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(22), PreserveSig]
		public virtual extern void Disconnect();
	
		/// <summary>
		/// The bool crosses the dispatch boundary as a COM boolean and arrives as a .NET bool.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(39), PreserveSig]
		public virtual extern bool get_DataBit(short nIndex);
	
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(39), PreserveSig]
		public virtual extern void set_DataBit(short nIndex, bool p1);
	
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(40), PreserveSig]
		public virtual extern short get_DataByte(short nIndex);
	
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(40), PreserveSig]
		public virtual extern void set_DataByte(short nIndex, short p1);
	
		/// <summary>
		/// Uses the negative stock dispatch id that OLE reserves for Refresh rather than one of the
		/// control's own ids.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(-550), PreserveSig]
		public virtual extern void Refresh();
	
		/// <summary>
		/// The M-suffixed methods have their own ids, 23 to 32, apart from the indexed properties
		/// at 36 to 40. A Get...M call is therefore a different call to the control from the
		/// property of the same type.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(23), PreserveSig]
		public virtual extern bool GetDataBitM(short nIndex);
	
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(24), PreserveSig]
		public virtual extern short GetDataByteM(short nIndex);
	
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(25), PreserveSig]
		[return: MarshalAs(UnmanagedType.R4)]
		public virtual extern float GetDataFloatM(short nIndex);
	
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(26), PreserveSig]
		public virtual extern int GetDataLongM(short nIndex);
	
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(27), PreserveSig]
		public virtual extern short GetDataWordM(short nIndex);
	
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(28), PreserveSig]
		public virtual extern void SetDataBitM(short nIndex, bool bNewValue);
	
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(29), PreserveSig]
		public virtual extern void SetDataByteM(short nIndex, short nNewValue);
	
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(30), PreserveSig]
		public virtual extern void SetDataWordM(short nIndex, short nNewValue);
	
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(31), PreserveSig]
		public virtual extern void SetDataFloatM(short nIndex, [In, MarshalAs(UnmanagedType.R4)]float fNewValue);
	
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(32), PreserveSig]
		public virtual extern void SetDataLongM(short nIndex, int lNewValue);
	
		/// <summary>
		/// The address is passed as a plain 32-bit int with an element size and count, so the
		/// control receives a number, not a marshalled buffer. The caller keeps whatever that
		/// number refers to alive for the call.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(33), PreserveSig]
		public virtual extern bool GetDataPtrM(short nIndex, int lVarPtr, short nVarSize, short nElements);
	
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(34), PreserveSig]
		public virtual extern bool SetDataPtrM(short nIndex, int lVarPtr, short nVarSize, short nElements);
	
		/// <summary>
		/// Uses the stock dispatch id OLE reserves for AboutBox.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(-552), PreserveSig]
		public virtual extern void AboutBox();

		/// <summary>
		/// These extern add/remove pairs have no body here. The runtime serves them through the
		/// provider named by ComEventInterface on _DAsabtcpEvents_Event.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern void add_Complete(_DAsabtcpEvents_CompleteEventHandler dCompleteDelegate);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern void remove_Complete(_DAsabtcpEvents_CompleteEventHandler dCompleteDelegate);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern void add_UnsolicitedMessage(_DAsabtcpEvents_UnsolicitedMessageEventHandler dUnsolicitedMessageDelegate);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern void remove_UnsolicitedMessage(_DAsabtcpEvents_UnsolicitedMessageEventHandler dUnsolicitedMessageDelegate);
	}

	/// <summary>
	/// The control as callers name it: its dispatch interface and its events, created as
	/// AsabtcpClass.
	/// </summary>
	[Guid("8657A306-CA03-11D4-80DA-0050DA2CCA1A"), ComImport, CoClass(typeof(AsabtcpClass))]
	public interface Asabtcp : _DAsabtcp, _DAsabtcpEvents_Event
	{
	}

	/// <summary>
	/// The control's events as add_ and remove_ pairs, served by _DAsabtcpEvents_EventProvider.
	/// </summary>
	[ComEventInterface(typeof(_DAsabtcpEvents), typeof(_DAsabtcpEvents_EventProvider)), ComVisible(false)]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	public interface _DAsabtcpEvents_Event
	{
		void add_Complete(_DAsabtcpEvents_CompleteEventHandler dCompleteDelegate);
		void remove_Complete(_DAsabtcpEvents_CompleteEventHandler dCompleteDelegate);
		void add_UnsolicitedMessage(_DAsabtcpEvents_UnsolicitedMessageEventHandler dUnsolicitedMessageDelegate);
		void remove_UnsolicitedMessage(_DAsabtcpEvents_UnsolicitedMessageEventHandler dUnsolicitedMessageDelegate);
	}

	/// <summary>
	/// Shares its Guid with Asabtcp, so both names refer to one COM interface. FHidden keeps it out
	/// of type browsers, and calls go through IDispatch by dispatch id.
	/// </summary>
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[Guid("8657A306-CA03-11D4-80DA-0050DA2CCA1A"), ComImport]
	public interface _DAsabtcp
	{
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(36), PreserveSig]
		[return: MarshalAs(UnmanagedType.R4)]
		float get_DataFloat(short nIndex);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(36), PreserveSig]
		void set_DataFloat(short nIndex, [In, MarshalAs(UnmanagedType.R4)] float p1);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(37), PreserveSig]
		int get_DataLong(short nIndex);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(37), PreserveSig]
		void set_DataLong(short nIndex, int p1);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(38), PreserveSig]
		short get_SlaveDataWord(short nIndex);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(22), PreserveSig]
		void Disconnect();

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(39), PreserveSig]
		bool get_DataBit(short nIndex);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(39), PreserveSig]
		void set_DataBit(short nIndex, bool p1);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(40), PreserveSig]
		short get_DataByte(short nIndex);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(40), PreserveSig]
		void set_DataByte(short nIndex, short p1);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(-550), PreserveSig]
		void Refresh();

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(23), PreserveSig]
		bool GetDataBitM(short nIndex);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(24), PreserveSig]
		short GetDataByteM(short nIndex);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(25), PreserveSig]
		[return: MarshalAs(UnmanagedType.R4)]
		float GetDataFloatM(short nIndex);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(26), PreserveSig]
		int GetDataLongM(short nIndex);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(27), PreserveSig]
		short GetDataWordM(short nIndex);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(28), PreserveSig]
		void SetDataBitM(short nIndex, bool bNewValue);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(29), PreserveSig]
		void SetDataByteM(short nIndex, short nNewValue);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(30), PreserveSig]
		void SetDataWordM(short nIndex, short nNewValue);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(31), PreserveSig]
		void SetDataFloatM(short nIndex, [In, MarshalAs(UnmanagedType.R4)] float fNewValue);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(32), PreserveSig]
		void SetDataLongM(short nIndex, int lNewValue);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(33), PreserveSig]
		bool GetDataPtrM(short nIndex, int lVarPtr, short nVarSize, short nElements);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(34), PreserveSig]
		bool SetDataPtrM(short nIndex, int lVarPtr, short nVarSize, short nElements);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(-552), PreserveSig]
		void AboutBox();
	}

	/// <summary>
	/// Its Guid is the key Init uses to find the control's connection point for these events.
	/// </summary>
	[TypeLibType(TypeLibTypeFlags.FDispatchable), Guid("8657A307-CA03-11D4-80DA-0050DA2CCA1A"), ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface _DAsabtcpEvents
	{
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1), PreserveSig]
		void Complete(short nResult);

		/// <summary>
		/// Both strings are marshalled as BSTR, and the third argument is a short despite its name.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2), PreserveSig]
		void UnsolicitedMessage([MarshalAs(UnmanagedType.BStr)] string szSenderNodeAddress, [MarshalAs(UnmanagedType.BStr)] string szSlaveAddress, short szSlaveMemQty);
	}

	/// <summary>
	/// ComVisible false keeps these delegates on the .NET side; COM only ever sees the sink helper.
	/// </summary>
	[ComVisible(false)]
	public delegate void _DAsabtcpEvents_CompleteEventHandler(short nResult);

	[ComVisible(false)]
	public delegate void _DAsabtcpEvents_UnsolicitedMessageEventHandler([MarshalAs(UnmanagedType.BStr)] string szSenderNodeAddress, [MarshalAs(UnmanagedType.BStr)] string szSlaveAddress, short szSlaveMemQty);


	/// <summary>
	/// The values fall in groups: 0x0, 0x10 and 0x20 each start a read/write word/write bit triple
	/// in their low digit, and 0x100 stands apart.
	/// </summary>
	public enum enumFunction
	{
		FUNC_AB_PLC5_READ_WORD = 0x0,
		FUNC_AB_PLC5_WRITE_WORD = 0x1,
		FUNC_AB_PLC5_WRITE_BIT = 0x2,
		FUNC_AB_SLC500_READ_WORD = 0x10,
		FUNC_AB_SLC500_WRITE_WORD = 0x11,
		FUNC_AB_SLC500_WRITE_BIT = 0x12,
		FUNC_AB_LOGIX_READ_ELEMENT = 0x20,
		FUNC_AB_LOGIX_WRITE_ELEMENT = 0x21,
		FUNC_AB_LOGIX_WRITE_BIT = 0x22,
		FUNC_AB_PCCC_ECHO = 0x100,
	}
 
	/// <summary>
	/// Each instance is advised to the connection point separately and carries one handler. add_
	/// sets only one of its two delegates, so it forwards only one event.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	public sealed class _DAsabtcpEvents_SinkHelper : _DAsabtcpEvents
	{
		/// <summary>
		/// Null unless this helper was made by add_UnsolicitedMessage.
		/// </summary>
		public _DAsabtcpEvents_UnsolicitedMessageEventHandler m_UnsolicitedMessageDelegate;

		/// <summary>
		/// Null unless this helper was made by add_Complete.
		/// </summary>
		public _DAsabtcpEvents_CompleteEventHandler m_CompleteDelegate;

		/// <summary>
		/// The cookie Advise returned; Unadvise needs it to detach exactly this helper.
		/// </summary>
		public int m_dwCookie;

		internal _DAsabtcpEvents_SinkHelper()
		{
			m_dwCookie = 0;
			m_UnsolicitedMessageDelegate = null;
			m_CompleteDelegate = null;
		}

		/// <summary>
		/// The control calls every advised helper for every event. The null check drops this event
		/// in helpers made for Complete.
		/// </summary>
		public void UnsolicitedMessage(string szSenderNodeAddress, string szSlaveAddress, short szSlaveMemQty)
		{
			if (m_UnsolicitedMessageDelegate != null)
			{
				m_UnsolicitedMessageDelegate(szSenderNodeAddress, szSlaveAddress, szSlaveMemQty);
			}
		}

		/// <summary>
		/// Same forwarding as UnsolicitedMessage; helpers made for UnsolicitedMessage ignore it.
		/// </summary>
		public void Complete(short nResult)
		{
			if (m_CompleteDelegate != null)
			{
				m_CompleteDelegate(nResult);
			}
		}
	}

	internal sealed partial class _DAsabtcpEvents_EventProvider : _DAsabtcpEvents_Event, IDisposable
	{
		/// <summary>
		/// Set once by the constructor and kept for later Init calls after a release.
		/// </summary>
		private UCOMIConnectionPointContainer m_ConnectionPointContainer;
		/// <summary>
		/// Holds every advised helper; it is null whenever m_ConnectionPoint is null.
		/// </summary>
		private ArrayList m_aEventSinkHelpers;
		private UCOMIConnectionPoint m_ConnectionPoint;

		/// <summary>
		/// Runs on the first add and again after the connection point has been released. It fetches
		/// the connection point by the events interface Guid and starts an empty helper list.
		/// </summary>
		void Init()
		{
			Guid g = typeof(_DAsabtcpEvents).GUID;
			m_ConnectionPointContainer.FindConnectionPoint(ref g, out m_ConnectionPoint);
			m_aEventSinkHelpers = new ArrayList();
		}
	
		public void add_UnsolicitedMessage(_DAsabtcpEvents_UnsolicitedMessageEventHandler dUnsolicitedMessageDelegate)
		{
			// All adds, removes and Cleanup lock the provider, so the list and connection point
			// change under one lock.
			lock(this)
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}

				// A new helper is made per handler, so adding the same delegate twice advises two
				// sinks and it runs twice.
				_DAsabtcpEvents_SinkHelper helper = new _DAsabtcpEvents_SinkHelper();

				int cookie = 0;
				// The helper is advised before its delegate is set, so an event fired in between
				// reaches a helper with no delegate and is dropped.
				m_ConnectionPoint.Advise(helper, out cookie);
				helper.m_dwCookie = cookie;
				helper.m_UnsolicitedMessageDelegate = dUnsolicitedMessageDelegate;

				m_aEventSinkHelpers.Add(helper);
			}
		}
	
		public void remove_UnsolicitedMessage(_DAsabtcpEvents_UnsolicitedMessageEventHandler dUnsolicitedMessageDelegate)
		{
			lock(this)
			{
				if (m_ConnectionPoint != null)
				{
					int index = 0;
					// The count is taken before RemoveAt, so it still counts the helper being
					// removed.
					int count = m_aEventSinkHelpers.Count;

					while (index < count)
					{
						_DAsabtcpEvents_SinkHelper helper = (_DAsabtcpEvents_SinkHelper)m_aEventSinkHelpers[index];

						// Delegate Equals compares target and method, so a fresh delegate for the
						// same method and object finds the helper.
						if ((helper.m_UnsolicitedMessageDelegate != null) && (helper.m_UnsolicitedMessageDelegate.Equals(dUnsolicitedMessageDelegate)))
						{
							m_aEventSinkHelpers.RemoveAt(index);
											
							m_ConnectionPoint.Unadvise(helper.m_dwCookie);
				
							// A count of one means the removed helper was the last. The connection
							// point is then released and both fields are cleared, so the next add
							// runs Init again.
							if (count <= 1)
							{
								System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
	
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
	
							// Only the first match is removed, so a delegate added twice needs two
							// removes. A delegate never added, or null, leaves everything
							// unchanged.
							break;
						}
	
						index++;
					}
				}
			}	
		}
	
		/// <summary>
		/// Mirrors add_UnsolicitedMessage but fills m_CompleteDelegate.
		/// </summary>
		public void add_Complete(_DAsabtcpEvents_CompleteEventHandler dCompleteDelegate)
		{
			lock(this)
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}

				_DAsabtcpEvents_SinkHelper helper = new _DAsabtcpEvents_SinkHelper();

				int cookie = 0;
				m_ConnectionPoint.Advise(helper, out cookie);
				helper.m_dwCookie = cookie;
				helper.m_CompleteDelegate = dCompleteDelegate;

				m_aEventSinkHelpers.Add(helper);
			}
		}
	
		/// <summary>
		/// Mirrors remove_UnsolicitedMessage, matching on m_CompleteDelegate instead.
		/// </summary>
		public void remove_Complete(_DAsabtcpEvents_CompleteEventHandler dCompleteDelegate)
		{
			lock(this)
			{
				if (m_ConnectionPoint != null)
				{
					int index = 0;
					int count = m_aEventSinkHelpers.Count;

					while (index < count)
					{
						_DAsabtcpEvents_SinkHelper helper = (_DAsabtcpEvents_SinkHelper)m_aEventSinkHelpers[index];

						if ((helper.m_CompleteDelegate != null) && (helper.m_CompleteDelegate.Equals(dCompleteDelegate)))
						{
							m_aEventSinkHelpers.RemoveAt(index);
											
							m_ConnectionPoint.Unadvise(helper.m_dwCookie);
				
							if (count <= 1)
							{
								System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
	
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
	
							break;
						}
	
						index++;
					}
				}
			}	
		}
	
		
		/// <summary>
		/// Only stores the container; the cast throws if the object is not a connection point
		/// container. No connection is made until the first add.
		/// </summary>
		public _DAsabtcpEvents_EventProvider(object container)
		{
			m_ConnectionPointContainer = (UCOMIConnectionPointContainer)container;

		}

		/// <summary>
		/// Cleanup does the work; SuppressFinalize then stops a finalizer from running it again.
		/// </summary>
		public void Dispose()
		{
			Cleanup();
			System.GC.SuppressFinalize(this);
		}

		/// <summary>
		/// Unadvises every helper, releases the connection point and drops the list, so the next
		/// add calls Init again.
		/// </summary>
		public void Cleanup()
		{
			lock(this)
			{
				if (m_ConnectionPoint != null)
				{
					// Kept in a local because the field is cleared before the release below.
					UCOMIConnectionPoint connectionPoint = m_ConnectionPoint;

					// Each cookie is unadvised whichever event its helper served.
					foreach (_DAsabtcpEvents_SinkHelper helper in m_aEventSinkHelpers)
					{
						connectionPoint.Unadvise(helper.m_dwCookie);
					}

					// The provider is reset before the release, so it starts afresh even if the
					// release fails.
					m_ConnectionPoint = null;
					m_aEventSinkHelpers = null;
					System.Runtime.InteropServices.Marshal.ReleaseComObject(connectionPoint);
				}
			}
		}
	}
}
