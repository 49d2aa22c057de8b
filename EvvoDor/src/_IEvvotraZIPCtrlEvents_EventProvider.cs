using System.Runtime.InteropServices;

namespace EvvoDor
{
	internal sealed partial class _IEvvotraZIPCtrlEvents_EventProvider
	{
		event _IEvvotraZIPCtrlEvents_StatusEventHandler _IEvvotraZIPCtrlEvents_Event.Status
		{
			add { this.add_Status(value); }
			remove { this.remove_Status(value); }
		}

		event _IEvvotraZIPCtrlEvents_DataInEventHandler _IEvvotraZIPCtrlEvents_Event.DataIn
		{
			add { this.add_DataIn(value); }
			remove { this.remove_DataIn(value); }
		}

		event _IEvvotraZIPCtrlEvents_OverallStatusEventHandler _IEvvotraZIPCtrlEvents_Event.OverallStatus
		{
			add { this.add_OverallStatus(value); }
			remove { this.remove_OverallStatus(value); }
		}

		event _IEvvotraZIPCtrlEvents_ZipPreprocessFileEventHandler _IEvvotraZIPCtrlEvents_Event.ZipPreprocessFile
		{
			add { this.add_ZipPreprocessFile(value); }
			remove { this.remove_ZipPreprocessFile(value); }
		}

		event _IEvvotraZIPCtrlEvents_UnzipPreprocessFileEventHandler _IEvvotraZIPCtrlEvents_Event.UnzipPreprocessFile
		{
			add { this.add_UnzipPreprocessFile(value); }
			remove { this.remove_UnzipPreprocessFile(value); }
		}

		event _IEvvotraZIPCtrlEvents_GetDataEventHandler _IEvvotraZIPCtrlEvents_Event.GetData
		{
			add { this.add_GetData(value); }
			remove { this.remove_GetData(value); }
		}

		event _IEvvotraZIPCtrlEvents_ChangeDiskEventHandler _IEvvotraZIPCtrlEvents_Event.ChangeDisk
		{
			add { this.add_ChangeDisk(value); }
			remove { this.remove_ChangeDisk(value); }
		}

		/// <summary>
		/// A provider that was never disposed releases its connections when it is collected.
		/// </summary>
		~_IEvvotraZIPCtrlEvents_EventProvider()
		{
			this.UnadviseAll();
		}

		/// <summary>
		/// Unadvises every sink still connected, with its cookie, and drops the connection point,
		/// so the component delivers no more events through this provider.
		/// </summary>
		private void UnadviseAll()
		{
			lock (this)
			{
				if (this.m_ConnectionPoint != null)
				{
					foreach (_IEvvotraZIPCtrlEvents_SinkHelper sinkHelper in this.m_aEventSinkHelpers)
					{
						this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
					}
					this.m_ConnectionPoint = null;
					this.m_aEventSinkHelpers = null;
				}
			}
		}
	}
}
