// Interop declarations of the WEDS4 comm server's events (WEDS4_CommSV) that the sink helper and the
// event provider name but the library did not hold: the InfoZd delegate, the event interface the
// provider implements, and the provider's clean-up that Dispose calls.
namespace WEDS4_CommSV
{
    using System.Runtime.InteropServices;

    [ComVisible(false)]
    public delegate void __W4commsv_InfoZdEventHandler(string zdadd);

    [ComVisible(false)]
    [ComEventInterface(typeof(__W4commsv), typeof(__W4commsv_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface __W4commsv_Event
    {
        void add_InfoZd(__W4commsv_InfoZdEventHandler a);

        void remove_InfoZd(__W4commsv_InfoZdEventHandler a);

        void add_OnEvent(__W4commsv_OnEventEventHandler a);

        void remove_OnEvent(__W4commsv_OnEventEventHandler a);

        void add_LineZdEvent(__W4commsv_LineZdEventEventHandler a);

        void remove_LineZdEvent(__W4commsv_LineZdEventEventHandler a);
    }

    internal sealed partial class __W4commsv_EventProvider
    {
        // Unadvises every sink and releases the connection point.
        public void Finalize()
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    return;
                }

                foreach (__W4commsv_SinkHelper pSink in m_aEventSinkHelpers)
                {
                    m_ConnectionPoint.Unadvise(pSink.m_dwCookie);
                }

                Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }
}
