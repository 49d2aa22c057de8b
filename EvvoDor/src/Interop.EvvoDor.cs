/*
 * Declares how .NET code receives events from a COM ZIP control. The component raises events
 * through the dispatch interface _IEvvotraZIPCtrlEvents. _IEvvotraZIPCtrlEvents_Event exposes
 * those calls as .NET events, and each event is typed by one of the delegates at the end of the
 * file. EvvotraZIPCtrl combines IEvvotraZIPCtrl with those events, so one reference can both call
 * the control and subscribe to it. Many events take ref parameters such as Cancel, which let a
 * handler's assignments flow back to the component.
 */
namespace EvvoDor
{
  using System.Runtime.CompilerServices;
  using System.Runtime.InteropServices;
  
  /// <summary>
  /// This is a dispatch-only source interface. The component invokes its methods by DispId, so a
  /// handler is matched by the DispId values, not by method order.
  /// </summary>
  [Guid("22208CAF-22D3-11D5-94D9-98D9EAC84C70")]
  [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
  [ComImport()]
  [TypeLibType(TypeLibTypeFlags.FDispatchable)]
  public interface _IEvvotraZIPCtrlEvents
  {
    
    [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
    [DispId(1)]
    void Status([MarshalAs(UnmanagedType.BStr)] string Filename, int Progress, ref int Cancel);
    
    /// <summary>
    /// UncompressedData arrives as a VARIANT unwrapped into an object and is passed by value, so it
    /// is not returned. Cancel is passed by reference, so a value the handler assigns to it does go
    /// back.
    /// </summary>
    [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
    [DispId(2)]
    void DataIn([MarshalAs(UnmanagedType.BStr)] string Filename, int Position, [MarshalAs(UnmanagedType.Struct)] object UncompressedData, ref int Cancel, int EndOfData);
    
    [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
    [DispId(3)]
    void OverallStatus([MarshalAs(UnmanagedType.BStr)] string Filename, int Progress, ref int Cancel);
    
    /// <summary>
    /// Filename, FileDate, FileAttrib and FileComment are all passed by reference. A handler can
    /// therefore overwrite any of them, and the new values are marshalled back to the component.
    /// </summary>
    [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
    [DispId(4)]
    void ZipPreprocessFile([MarshalAs(UnmanagedType.BStr)] ref string Filename, ref System.DateTime FileDate, ref int FileAttrib, [MarshalAs(UnmanagedType.BStr)] ref string FileComment, ref int Cancel);
    
    [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
    [DispId(5)]
    void UnzipPreprocessFile([MarshalAs(UnmanagedType.BStr)] ref string Filename, ref System.DateTime FileDate, ref int FileAttrib, ref int Cancel);
    
    /// <summary>
    /// DataToCompress is a VARIANT passed by reference, so whatever object the handler assigns goes
    /// back to the caller. EndOfData is also passed by reference.
    /// </summary>
    [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
    [DispId(6)]
    void GetData([MarshalAs(UnmanagedType.BStr)] string Filename, [MarshalAs(UnmanagedType.Struct)] ref object DataToCompress, ref int EndOfData);
    
    [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
    [DispId(7)]
    void ChangeDisk([MarshalAs(UnmanagedType.BStr)] string Drive, int DiskNo, int Reason, ref int Cancel);
  }

  /// <summary>
  /// Managed event interface of _IEvvotraZIPCtrlEvents: one event per method. The runtime routes
  /// subscriptions through the event provider, which advises a sink on the component's connection
  /// point for each handler.
  /// </summary>
  [ComEventInterface(typeof(_IEvvotraZIPCtrlEvents), typeof(_IEvvotraZIPCtrlEvents_EventProvider))]
  [TypeLibType(TypeLibTypeFlags.FHidden)]
  [ComVisible(false)]
  public interface _IEvvotraZIPCtrlEvents_Event
  {
    event _IEvvotraZIPCtrlEvents_StatusEventHandler Status;
    event _IEvvotraZIPCtrlEvents_DataInEventHandler DataIn;
    event _IEvvotraZIPCtrlEvents_OverallStatusEventHandler OverallStatus;
    event _IEvvotraZIPCtrlEvents_ZipPreprocessFileEventHandler ZipPreprocessFile;
    event _IEvvotraZIPCtrlEvents_UnzipPreprocessFileEventHandler UnzipPreprocessFile;
    event _IEvvotraZIPCtrlEvents_GetDataEventHandler GetData;
    event _IEvvotraZIPCtrlEvents_ChangeDiskEventHandler ChangeDisk;
  }

  /// <summary>
  /// Coclass interface that callers create the component through.
  /// </summary>
  [ComImport()]
  [Guid("22208CAD-22D3-11D5-94D9-98D9EAC84C70")]
  [CoClass(typeof(EvvotraZIPCtrlClass))]
  public interface EvvotraZIPCtrl : IEvvotraZIPCtrl, _IEvvotraZIPCtrlEvents_Event
  {
  }

  /// <summary>
  /// Each delegate repeats its event method parameter for parameter, including ref modifiers and
  /// marshalling attributes, so it can serve as the handler type for the event of the same name.
  /// ComVisible(false) keeps these delegates out of the COM-visible surface.
  /// </summary>
  [ComVisible(false)]
  public delegate void _IEvvotraZIPCtrlEvents_ChangeDiskEventHandler([MarshalAs(UnmanagedType.BStr)] string Drive, int DiskNo, int Reason, ref int Cancel);

  [ComVisible(false)]
  public delegate void _IEvvotraZIPCtrlEvents_DataInEventHandler([MarshalAs(UnmanagedType.BStr)] string Filename, int Position, [MarshalAs(UnmanagedType.Struct)] object UncompressedData, ref int Cancel, int EndOfData);

  [ComVisible(false)]
  public delegate void _IEvvotraZIPCtrlEvents_GetDataEventHandler([MarshalAs(UnmanagedType.BStr)] string Filename, [MarshalAs(UnmanagedType.Struct)] ref object DataToCompress, ref int EndOfData);

  [ComVisible(false)]
  public delegate void _IEvvotraZIPCtrlEvents_OverallStatusEventHandler([MarshalAs(UnmanagedType.BStr)] string Filename, int Progress, ref int Cancel);

  [ComVisible(false)]
  public delegate void _IEvvotraZIPCtrlEvents_StatusEventHandler([MarshalAs(UnmanagedType.BStr)] string Filename, int Progress, ref int Cancel);

  [ComVisible(false)]
  public delegate void _IEvvotraZIPCtrlEvents_UnzipPreprocessFileEventHandler([MarshalAs(UnmanagedType.BStr)] ref string Filename, ref System.DateTime FileDate, ref int FileAttrib, ref int Cancel);

  [ComVisible(false)]
  public delegate void _IEvvotraZIPCtrlEvents_ZipPreprocessFileEventHandler([MarshalAs(UnmanagedType.BStr)] ref string Filename, ref System.DateTime FileDate, ref int FileAttrib, [MarshalAs(UnmanagedType.BStr)] ref string FileComment, ref int Cancel);
}
