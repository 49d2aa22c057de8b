/*
 * Lets .NET code drive a COM ZIP control and receive its events. EvvotraZIPCtrlClass and
 * IEvvotraZIPCtrl declare the control's methods by dispatch ID, and each call goes straight to the
 * component through the runtime. Events flow the other way: on the first subscription the event
 * provider asks the component for the connection point of the event interface. Each add_ call then
 * registers a new sink helper with Advise and keeps the returned cookie, and the helper forwards
 * incoming calls to the one delegate it holds. Each remove_ call finds that helper by delegate and
 * Unadvises its cookie, and the provider drops the connection point once no helpers remain.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace EvvoDor
{
	/// <summary>
	/// With no class interface generated, COM sees this sink only through the event interface it
	/// implements.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	internal sealed class _IEvvotraZIPCtrlEvents_SinkHelper : _IEvvotraZIPCtrlEvents
	{
		/// <summary>
		/// Cookie that Advise returned for this helper's registration; Unadvise needs the same
		/// value to detach it. It stays 0 until the add_ method stores it.
		/// </summary>
		public int m_dwCookie;

		/// <summary>
		/// Each helper is created by one add_ call, which sets exactly one of these delegates. The
		/// rest stay null, so the other event methods on that helper return without doing anything.
		/// </summary>
		public _IEvvotraZIPCtrlEvents_ChangeDiskEventHandler m_ChangeDiskDelegate;

		public _IEvvotraZIPCtrlEvents_GetDataEventHandler m_GetDataDelegate;

		public _IEvvotraZIPCtrlEvents_UnzipPreprocessFileEventHandler m_UnzipPreprocessFileDelegate;

		public _IEvvotraZIPCtrlEvents_ZipPreprocessFileEventHandler m_ZipPreprocessFileDelegate;

		public _IEvvotraZIPCtrlEvents_OverallStatusEventHandler m_OverallStatusDelegate;

		public _IEvvotraZIPCtrlEvents_DataInEventHandler m_DataInDelegate;

		public _IEvvotraZIPCtrlEvents_StatusEventHandler m_StatusDelegate;

		/// <summary>
		/// Cancel is passed by reference, so a value the handler writes goes back to the component.
		/// With no handler, Cancel is returned unchanged.
		/// </summary>
		public void ChangeDisk(string Drive, int DiskNo, int Reason, ref int Cancel)
		{
			if (this.m_ChangeDiskDelegate != null)
			{
				this.m_ChangeDiskDelegate(Drive, DiskNo, Reason, ref Cancel);
			}
		}

		/// <summary>
		/// DataToCompress and EndOfData are by reference, so the handler can hand data and an end
		/// flag back through this callback.
		/// </summary>
		public void GetData(string Filename, ref object DataToCompress, ref int EndOfData)
		{
			if (this.m_GetDataDelegate != null)
			{
				this.m_GetDataDelegate(Filename, ref DataToCompress, ref EndOfData);
			}
		}

		/// <summary>
		/// Every parameter is by reference, so the handler's changes to name, date, attributes or
		/// Cancel return to the caller.
		/// </summary>
		public void UnzipPreprocessFile(ref string Filename, ref DateTime FileDate, ref int FileAttrib, ref int Cancel)
		{
			if (this.m_UnzipPreprocessFileDelegate != null)
			{
				this.m_UnzipPreprocessFileDelegate(ref Filename, ref FileDate, ref FileAttrib, ref Cancel);
			}
		}

		public void ZipPreprocessFile(ref string Filename, ref DateTime FileDate, ref int FileAttrib, ref string FileComment, ref int Cancel)
		{
			if (this.m_ZipPreprocessFileDelegate != null)
			{
				this.m_ZipPreprocessFileDelegate(ref Filename, ref FileDate, ref FileAttrib, ref FileComment, ref Cancel);
			}
		}

		public void OverallStatus(string Filename, int Progress, ref int Cancel)
		{
			if (this.m_OverallStatusDelegate != null)
			{
				this.m_OverallStatusDelegate(Filename, Progress, ref Cancel);
			}
		}

		/// <summary>
		/// Only Cancel is by reference here; the other values are passed in for the handler to
		/// read.
		/// </summary>
		public void DataIn(string Filename, int Position, object UncompressedData, ref int Cancel, int EndOfData)
		{
			if (this.m_DataInDelegate != null)
			{
				this.m_DataInDelegate(Filename, Position, UncompressedData, ref Cancel, EndOfData);
			}
		}

		public void Status(string Filename, int Progress, ref int Cancel)
		{
			if (this.m_StatusDelegate != null)
			{
				this.m_StatusDelegate(Filename, Progress, ref Cancel);
			}
		}

		/// <summary>
		/// Starts with no cookie and no delegates. The add_ method fills in the cookie and one
		/// delegate after Advise succeeds.
		/// </summary>
		internal _IEvvotraZIPCtrlEvents_SinkHelper()
		{
			this.m_dwCookie = 0;
			this.m_ChangeDiskDelegate = null;
			this.m_GetDataDelegate = null;
			this.m_UnzipPreprocessFileDelegate = null;
			this.m_ZipPreprocessFileDelegate = null;
			this.m_OverallStatusDelegate = null;
			this.m_DataInDelegate = null;
			this.m_StatusDelegate = null;
		}
	}
	internal sealed partial class _IEvvotraZIPCtrlEvents_EventProvider : _IEvvotraZIPCtrlEvents_Event, IDisposable
	{
		/// <summary>
		/// Set once by the constructor. Init queries it each time the provider goes from no
		/// subscriptions to one.
		/// </summary>
		private System.Runtime.InteropServices.UCOMIConnectionPointContainer m_ConnectionPointContainer;

		/// <summary>
		/// One sink helper per active subscription, across all seven events. It is null before the
		/// first add and again after the last remove.
		/// </summary>
		private System.Collections.ArrayList m_aEventSinkHelpers;

		/// <summary>
		/// Null means no subscription is active. Each add_ method checks this field to decide
		/// whether Init must run first.
		/// </summary>
		private System.Runtime.InteropServices.UCOMIConnectionPoint m_ConnectionPoint;

		/// <summary>
		/// Init runs only while m_ConnectionPoint is null, which is also when the list is null, so
		/// no existing helpers are discarded. If FindConnectionPoint fails, the exception leaves
		/// the add_ method before m_ConnectionPoint is set, so the provider stays uninitialized.
		/// </summary>
		private void Init()
		{
			System.Runtime.InteropServices.UCOMIConnectionPoint connectionPoint = null;
			// The interface ID of the outgoing event interface. The component hands back the
			// connection point that fires those events.
			Guid guid = typeof(_IEvvotraZIPCtrlEvents).GUID;
			this.m_ConnectionPointContainer.FindConnectionPoint(ref guid, out connectionPoint);
			this.m_ConnectionPoint = connectionPoint;
			this.m_aEventSinkHelpers = new System.Collections.ArrayList();
		}

		/// <summary>
		/// Subscribing the same handler twice creates two helpers with two cookies, so the
		/// component reaches the handler twice per event. Each remove call then detaches one of
		/// them.
		/// </summary>
		public void add_ChangeDisk(_IEvvotraZIPCtrlEvents_ChangeDiskEventHandler handler)
		{
			lock (this)
			{
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				_IEvvotraZIPCtrlEvents_SinkHelper sinkHelper = new _IEvvotraZIPCtrlEvents_SinkHelper();
				int dwCookie;
				// Advise runs before the delegate is set. An event fired in that gap finds a null
				// delegate and is ignored. The helper joins the list only after Advise returns, so
				// a failed Advise leaves the list unchanged.
				this.m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
				sinkHelper.m_dwCookie = dwCookie;
				sinkHelper.m_ChangeDiskDelegate = handler;
				this.m_aEventSinkHelpers.Add(sinkHelper);
			}
		}

		/// <summary>
		/// Linear search for the first helper whose ChangeDisk delegate equals the handler.
		/// Delegate equality compares target and method. A handler that was never added matches
		/// nothing and causes no change.
		/// </summary>
		public void remove_ChangeDisk(_IEvvotraZIPCtrlEvents_ChangeDiskEventHandler handler)
		{
			lock (this)
			{
				// The count is taken before RemoveAt. A value of 1 therefore means the list has
				// just become empty. With no list (before the first add or after the last remove)
				// it is 0 and nothing is removed.
				int count = this.m_aEventSinkHelpers == null ? 0 : this.m_aEventSinkHelpers.Count;
				for (int i = 0; i < count; i++)
				{
					_IEvvotraZIPCtrlEvents_SinkHelper sinkHelper = (_IEvvotraZIPCtrlEvents_SinkHelper)this.m_aEventSinkHelpers[i];
					// The null check is needed because the same list also holds helpers created
					// for the other six events.
					if (sinkHelper.m_ChangeDiskDelegate != null && sinkHelper.m_ChangeDiskDelegate.Equals(handler))
					{
						// The break right after RemoveAt stops the loop from indexing a list that
						// has just shrunk below the captured count.
						this.m_aEventSinkHelpers.RemoveAt(i);
						this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						// Example: with helpers [A], count is 1, and removing A resets both
						// fields, so the next add calls Init again. With [A, B], count is 2, and
						// after removing A the fields are kept for B.
						if (count == 1)
						{
							this.m_ConnectionPoint = null;
							this.m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
		}

		/// <summary>
		/// Same sequence as add_ChangeDisk; the new helper carries only the GetData delegate.
		/// </summary>
		public void add_GetData(_IEvvotraZIPCtrlEvents_GetDataEventHandler handler)
		{
			lock (this)
			{
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				_IEvvotraZIPCtrlEvents_SinkHelper sinkHelper = new _IEvvotraZIPCtrlEvents_SinkHelper();
				int dwCookie;
				this.m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
				sinkHelper.m_dwCookie = dwCookie;
				sinkHelper.m_GetDataDelegate = handler;
				this.m_aEventSinkHelpers.Add(sinkHelper);
			}
		}

		/// <summary>
		/// Matches on m_GetDataDelegate and otherwise follows remove_ChangeDisk, including the
		/// reset when the last helper goes.
		/// </summary>
		public void remove_GetData(_IEvvotraZIPCtrlEvents_GetDataEventHandler handler)
		{
			lock (this)
			{
				int count = this.m_aEventSinkHelpers == null ? 0 : this.m_aEventSinkHelpers.Count;
				for (int i = 0; i < count; i++)
				{
					_IEvvotraZIPCtrlEvents_SinkHelper sinkHelper = (_IEvvotraZIPCtrlEvents_SinkHelper)this.m_aEventSinkHelpers[i];
					if (sinkHelper.m_GetDataDelegate != null && sinkHelper.m_GetDataDelegate.Equals(handler))
					{
						this.m_aEventSinkHelpers.RemoveAt(i);
						this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						if (count == 1)
						{
							this.m_ConnectionPoint = null;
							this.m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
		}

		/// <summary>
		/// Same sequence as add_ChangeDisk, storing the handler in m_UnzipPreprocessFileDelegate.
		/// </summary>
		public void add_UnzipPreprocessFile(_IEvvotraZIPCtrlEvents_UnzipPreprocessFileEventHandler handler)
		{
			lock (this)
			{
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				_IEvvotraZIPCtrlEvents_SinkHelper sinkHelper = new _IEvvotraZIPCtrlEvents_SinkHelper();
				int dwCookie;
				this.m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
				sinkHelper.m_dwCookie = dwCookie;
				sinkHelper.m_UnzipPreprocessFileDelegate = handler;
				this.m_aEventSinkHelpers.Add(sinkHelper);
			}
		}

		/// <summary>
		/// Finds the first helper whose UnzipPreprocessFile delegate equals the handler, then
		/// detaches it as remove_ChangeDisk does.
		/// </summary>
		public void remove_UnzipPreprocessFile(_IEvvotraZIPCtrlEvents_UnzipPreprocessFileEventHandler handler)
		{
			lock (this)
			{
				int count = this.m_aEventSinkHelpers == null ? 0 : this.m_aEventSinkHelpers.Count;
				for (int i = 0; i < count; i++)
				{
					_IEvvotraZIPCtrlEvents_SinkHelper sinkHelper = (_IEvvotraZIPCtrlEvents_SinkHelper)this.m_aEventSinkHelpers[i];
					if (sinkHelper.m_UnzipPreprocessFileDelegate != null && sinkHelper.m_UnzipPreprocessFileDelegate.Equals(handler))
					{
						this.m_aEventSinkHelpers.RemoveAt(i);
						this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						if (count == 1)
						{
							this.m_ConnectionPoint = null;
							this.m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
		}

		/// <summary>
		/// Same sequence as add_ChangeDisk, storing the handler in m_ZipPreprocessFileDelegate.
		/// </summary>
		public void add_ZipPreprocessFile(_IEvvotraZIPCtrlEvents_ZipPreprocessFileEventHandler handler)
		{
			lock (this)
			{
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				_IEvvotraZIPCtrlEvents_SinkHelper sinkHelper = new _IEvvotraZIPCtrlEvents_SinkHelper();
				int dwCookie;
				this.m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
				sinkHelper.m_dwCookie = dwCookie;
				sinkHelper.m_ZipPreprocessFileDelegate = handler;
				this.m_aEventSinkHelpers.Add(sinkHelper);
			}
		}

		/// <summary>
		/// Matches on m_ZipPreprocessFileDelegate; removing the only remaining helper of any event
		/// clears the connection point.
		/// </summary>
		public void remove_ZipPreprocessFile(_IEvvotraZIPCtrlEvents_ZipPreprocessFileEventHandler handler)
		{
			lock (this)
			{
				int count = this.m_aEventSinkHelpers == null ? 0 : this.m_aEventSinkHelpers.Count;
				for (int i = 0; i < count; i++)
				{
					_IEvvotraZIPCtrlEvents_SinkHelper sinkHelper = (_IEvvotraZIPCtrlEvents_SinkHelper)this.m_aEventSinkHelpers[i];
					if (sinkHelper.m_ZipPreprocessFileDelegate != null && sinkHelper.m_ZipPreprocessFileDelegate.Equals(handler))
					{
						this.m_aEventSinkHelpers.RemoveAt(i);
						this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						if (count == 1)
						{
							this.m_ConnectionPoint = null;
							this.m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
		}

		/// <summary>
		/// Same sequence as add_ChangeDisk, storing the handler in m_OverallStatusDelegate.
		/// </summary>
		public void add_OverallStatus(_IEvvotraZIPCtrlEvents_OverallStatusEventHandler handler)
		{
			lock (this)
			{
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				_IEvvotraZIPCtrlEvents_SinkHelper sinkHelper = new _IEvvotraZIPCtrlEvents_SinkHelper();
				int dwCookie;
				this.m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
				sinkHelper.m_dwCookie = dwCookie;
				sinkHelper.m_OverallStatusDelegate = handler;
				this.m_aEventSinkHelpers.Add(sinkHelper);
			}
		}

		/// <summary>
		/// Matches on m_OverallStatusDelegate and detaches the first match only.
		/// </summary>
		public void remove_OverallStatus(_IEvvotraZIPCtrlEvents_OverallStatusEventHandler handler)
		{
			lock (this)
			{
				int count = this.m_aEventSinkHelpers == null ? 0 : this.m_aEventSinkHelpers.Count;
				for (int i = 0; i < count; i++)
				{
					_IEvvotraZIPCtrlEvents_SinkHelper sinkHelper = (_IEvvotraZIPCtrlEvents_SinkHelper)this.m_aEventSinkHelpers[i];
					if (sinkHelper.m_OverallStatusDelegate != null && sinkHelper.m_OverallStatusDelegate.Equals(handler))
					{
						this.m_aEventSinkHelpers.RemoveAt(i);
						this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						if (count == 1)
						{
							this.m_ConnectionPoint = null;
							this.m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
		}

		/// <summary>
		/// Same sequence as add_ChangeDisk, storing the handler in m_DataInDelegate.
		/// </summary>
		public void add_DataIn(_IEvvotraZIPCtrlEvents_DataInEventHandler handler)
		{
			lock (this)
			{
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				_IEvvotraZIPCtrlEvents_SinkHelper sinkHelper = new _IEvvotraZIPCtrlEvents_SinkHelper();
				int dwCookie;
				this.m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
				sinkHelper.m_dwCookie = dwCookie;
				sinkHelper.m_DataInDelegate = handler;
				this.m_aEventSinkHelpers.Add(sinkHelper);
			}
		}

		/// <summary>
		/// Matches on m_DataInDelegate and otherwise follows remove_ChangeDisk.
		/// </summary>
		public void remove_DataIn(_IEvvotraZIPCtrlEvents_DataInEventHandler handler)
		{
			lock (this)
			{
				int count = this.m_aEventSinkHelpers == null ? 0 : this.m_aEventSinkHelpers.Count;
				for (int i = 0; i < count; i++)
				{
					_IEvvotraZIPCtrlEvents_SinkHelper sinkHelper = (_IEvvotraZIPCtrlEvents_SinkHelper)this.m_aEventSinkHelpers[i];
					if (sinkHelper.m_DataInDelegate != null && sinkHelper.m_DataInDelegate.Equals(handler))
					{
						this.m_aEventSinkHelpers.RemoveAt(i);
						this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						if (count == 1)
						{
							this.m_ConnectionPoint = null;
							this.m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
		}

		/// <summary>
		/// Same sequence as add_ChangeDisk, storing the handler in m_StatusDelegate.
		/// </summary>
		public void add_Status(_IEvvotraZIPCtrlEvents_StatusEventHandler handler)
		{
			lock (this)
			{
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				_IEvvotraZIPCtrlEvents_SinkHelper sinkHelper = new _IEvvotraZIPCtrlEvents_SinkHelper();
				int dwCookie;
				this.m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
				sinkHelper.m_dwCookie = dwCookie;
				sinkHelper.m_StatusDelegate = handler;
				this.m_aEventSinkHelpers.Add(sinkHelper);
			}
		}

		/// <summary>
		/// Matches on m_StatusDelegate. Here, as in every remove_ method, the lock keeps an add_
		/// from running between the search and the reset.
		/// </summary>
		public void remove_Status(_IEvvotraZIPCtrlEvents_StatusEventHandler handler)
		{
			lock (this)
			{
				int count = this.m_aEventSinkHelpers == null ? 0 : this.m_aEventSinkHelpers.Count;
				for (int i = 0; i < count; i++)
				{
					_IEvvotraZIPCtrlEvents_SinkHelper sinkHelper = (_IEvvotraZIPCtrlEvents_SinkHelper)this.m_aEventSinkHelpers[i];
					if (sinkHelper.m_StatusDelegate != null && sinkHelper.m_StatusDelegate.Equals(handler))
					{
						this.m_aEventSinkHelpers.RemoveAt(i);
						this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						if (count == 1)
						{
							this.m_ConnectionPoint = null;
							this.m_aEventSinkHelpers = null;
						}
						break;
					}
				}
			}
		}

		/// <summary>
		/// Only stores the container; no connection point is looked up until the first
		/// subscription. The cast throws if the object does not implement the container interface.
		/// </summary>
		public _IEvvotraZIPCtrlEvents_EventProvider(object container)
		{
			this.m_ConnectionPointContainer = (System.Runtime.InteropServices.UCOMIConnectionPointContainer)container;
		}

		/// <summary>
		/// Releases resources as the finalizer does, then suppresses the finalizer so that cleanup
		/// does not run a second time.
		/// </summary>
		public void Dispose()
		{
			// UnadviseAll runs before the finalizer is suppressed, so cleanup is not skipped if it
			// throws.
			this.UnadviseAll();
			GC.SuppressFinalize(this);
		}
	}

	/// <summary>
	/// Instances are created through COM from this class GUID. ComSourceInterfaces names the event
	/// interface whose events the class exposes as .NET events below.
	/// </summary>
	[ComImport, Guid("22208CAE-22D3-11D5-94D9-98D9EAC84C70"), TypeLibType(TypeLibTypeFlags.FCanCreate), ComSourceInterfaces("EvvoDor._IEvvotraZIPCtrlEvents\0\0"), ClassInterface(ClassInterfaceType.None)]
	public class EvvotraZIPCtrlClass : IEvvotraZIPCtrl, EvvotraZIPCtrl, _IEvvotraZIPCtrlEvents_Event
	{
		/// <summary>
		/// Each extern member is implemented by the runtime, which forwards the call to the COM
		/// object under the listed dispatch ID. The IDs match those in IEvvotraZIPCtrl.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(6)]
		public extern virtual void Close();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(9)]
		public extern virtual void TestFile(int index);

		/// <summary>
		/// A SpecialName get_ method with a parameter is the getter of an indexed property, here
		/// indexed by rec. The same pattern is used for FileSize, FileSizeZ, FileDate, FileComment
		/// and IsCrypted.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(10), SpecialName]
		public extern virtual int get_FileAttribute(int rec);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(11)]
		public extern virtual void ExtractToMemory(int index);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(13), SpecialName]
		public extern virtual int get_FileSize(int rec);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(14), SpecialName]
		public extern virtual int get_FileSizeZ(int rec);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(15), SpecialName]
		public extern virtual DateTime get_FileDate(int rec);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(16)]
		public extern virtual void OpenZip([MarshalAs(UnmanagedType.BStr)] string Filename);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(17)]
		public extern virtual void CreateZip([MarshalAs(UnmanagedType.BStr)] string Filename, [MarshalAs(UnmanagedType.BStr)] string Comment);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(18)]
		public extern virtual void AddFile([MarshalAs(UnmanagedType.BStr)] string Filename, [MarshalAs(UnmanagedType.BStr)] string Comment);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(19)]
		public extern virtual void RemoveFile([MarshalAs(UnmanagedType.BStr)] string Filename);

		/// <summary>
		/// The returned BSTR is converted back to a managed string by the marshaler.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(20), SpecialName]
		[return: MarshalAs(UnmanagedType.BStr)]
		public extern virtual string get_FileComment(int rec);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(21), SpecialName]
		public extern virtual int get_IsCrypted(int rec);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(22)]
		public extern virtual void MakeSFX([MarshalAs(UnmanagedType.BStr)] string exename, [MarshalAs(UnmanagedType.BStr)] string zipname);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(23)]
		public extern virtual void ExtractFile([MarshalAs(UnmanagedType.BStr)] string Filename);

		/// <summary>
		/// FileComment is by reference, so a value the component writes back reaches the caller's
		/// variable.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(24)]
		public extern virtual void AddFileFromMemory([MarshalAs(UnmanagedType.BStr)] string Filename, int FileSize, DateTime FileDate, int FileAttrib, [MarshalAs(UnmanagedType.BStr)] ref string FileComment);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(29)]
		public extern virtual void SetFileComment(int rec, [MarshalAs(UnmanagedType.BStr)] string CommentText);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(30)]
		public extern virtual void SetGlobalComment([MarshalAs(UnmanagedType.BStr)] string CommentText);

		/// <summary>
		/// The events come from the component's connection point; the runtime supplies their
		/// accessors, as it does for the methods.
		/// </summary>
		public extern virtual event _IEvvotraZIPCtrlEvents_StatusEventHandler Status;

		/// <summary>
		/// Like Status, each event below is backed by the component's event interface rather than
		/// by a managed field.
		/// </summary>
		public extern virtual event _IEvvotraZIPCtrlEvents_DataInEventHandler DataIn;

		public extern virtual event _IEvvotraZIPCtrlEvents_OverallStatusEventHandler OverallStatus;

		public extern virtual event _IEvvotraZIPCtrlEvents_ZipPreprocessFileEventHandler ZipPreprocessFile;

		public extern virtual event _IEvvotraZIPCtrlEvents_UnzipPreprocessFileEventHandler UnzipPreprocessFile;

		public extern virtual event _IEvvotraZIPCtrlEvents_GetDataEventHandler GetData;

		/// <summary>
		/// ChangeDisk handlers receive the drive, the disk number and a reason, and can set Cancel.
		/// </summary>
		public extern virtual event _IEvvotraZIPCtrlEvents_ChangeDiskEventHandler ChangeDisk;
	}

	/// <summary>
	/// A dual interface can be called through its vtable or through IDispatch. Member order in this
	/// ComImport declaration sets the vtable layout, so reordering or inserting members would
	/// misroute calls.
	/// </summary>
	[ComImport, Guid("22208CAD-22D3-11D5-94D9-98D9EAC84C70"), TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
	public interface IEvvotraZIPCtrl
	{
		/// <summary>
		/// Dispatch IDs here must match those on EvvotraZIPCtrlClass, since both describe the same
		/// component.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(6)]
		void Close();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(9)]
		void TestFile(int index);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(10), SpecialName]
		int get_FileAttribute(int rec);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(11)]
		void ExtractToMemory(int index);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(13), SpecialName]
		int get_FileSize(int rec);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(14), SpecialName]
		int get_FileSizeZ(int rec);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(15), SpecialName]
		DateTime get_FileDate(int rec);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(16)]
		void OpenZip([MarshalAs(UnmanagedType.BStr)] string Filename);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(17)]
		void CreateZip([MarshalAs(UnmanagedType.BStr)] string Filename, [MarshalAs(UnmanagedType.BStr)] string Comment);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(18)]
		void AddFile([MarshalAs(UnmanagedType.BStr)] string Filename, [MarshalAs(UnmanagedType.BStr)] string Comment);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(19)]
		void RemoveFile([MarshalAs(UnmanagedType.BStr)] string Filename);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(20), SpecialName]
		[return: MarshalAs(UnmanagedType.BStr)]
		string get_FileComment(int rec);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(21), SpecialName]
		int get_IsCrypted(int rec);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(22)]
		void MakeSFX([MarshalAs(UnmanagedType.BStr)] string exename, [MarshalAs(UnmanagedType.BStr)] string zipname);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(23)]
		void ExtractFile([MarshalAs(UnmanagedType.BStr)] string Filename);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(24)]
		void AddFileFromMemory([MarshalAs(UnmanagedType.BStr)] string Filename, int FileSize, DateTime FileDate, int FileAttrib, [MarshalAs(UnmanagedType.BStr)] ref string FileComment);

		/// <summary>
		/// rec selects the entry whose comment is replaced, as with the indexed getters above.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(29)]
		void SetFileComment(int rec, [MarshalAs(UnmanagedType.BStr)] string CommentText);

		/// <summary>
		/// Takes the archive-wide comment as one BSTR, in the same way CreateZip takes its Comment
		/// argument.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(30)]
		void SetGlobalComment([MarshalAs(UnmanagedType.BStr)] string CommentText);
	}
}
