// Interop declarations of the DuoPass ActiveX control (DUOPASSLib) that DuoPassClass and the event
// provider name but the library did not hold: the coclass interface, the event dispinterface, the
// event interface, and the provider's clean-up that Dispose calls.
using System;
using System.Runtime.InteropServices;

namespace DUOPASSLib
{
	// The coclass interface: `New DuoPass` creates a DuoPassClass.
	[ComImport, Guid("65E0FD96-4654-4161-B935-069602AC34BD")]
	[CoClass(typeof(DuoPassClass))]
	public interface DuoPass : _DDuoPass, _DDuoPassEvents_Event
	{
		// The control's container properties the callers set on it.
		bool Visible { get; set; }

		void Repaint();
	}

	// The control's event dispinterface; the callers handle none of its events.
	[ComImport, Guid("26D4095E-9C0C-46CC-AA3A-96C268549165")]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	public interface _DDuoPassEvents
	{
	}

	[ComVisible(false)]
	[ComEventInterface(typeof(_DDuoPassEvents), typeof(_DDuoPassEvents_EventProvider))]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	public interface _DDuoPassEvents_Event
	{
	}

	internal sealed partial class _DDuoPassEvents_EventProvider
	{
		// Unadvises every sink and releases the connection point.
		public void Finalize()
		{
			lock (this)
			{
				if (m_ConnectionPoint == null)
					return;
				foreach (_DDuoPassEvents_SinkHelper sink in m_aEventSinkHelpers)
					m_ConnectionPoint.Unadvise(sink.m_dwCookie);
				Marshal.ReleaseComObject(m_ConnectionPoint);
				m_ConnectionPoint = null;
				m_aEventSinkHelpers = null;
			}
		}
	}
}
