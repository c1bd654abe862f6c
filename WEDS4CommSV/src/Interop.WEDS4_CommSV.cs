/*
 * Bridges a COM object's outgoing dispatch events to .NET delegates. A caller wraps the source
 * object in the event provider. On first use, an add_ call finds the connection point, then each
 * add_ call creates a new sink helper holding one delegate, registers it with Advise and keeps it
 * in a list with its cookie. When the source fires an event through the dispatch interface, the
 * sink helper passes it on to its delegate if one is set. A remove_ call finds the first sink
 * holding an equal delegate and unregisters it. If that was the last sink, it releases the
 * connection point so the next add starts over, and all add and remove calls lock on the provider
 * instance.
 */
namespace WEDS4_CommSV
{
    using System;
    using System.Diagnostics.CodeAnalysis;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    
    
    /// <summary>
    /// Object handed to the connection point as the event receiver. Each instance gets at most one
    /// delegate, set by the add_ method that created it, so calls for the other two events on it do
    /// nothing.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class __W4commsv_SinkHelper : __W4commsv
    {
        
        public __W4commsv_InfoZdEventHandler m_InfoZdDelegate;
        
        public __W4commsv_OnEventEventHandler m_OnEventDelegate;
        
        public __W4commsv_LineZdEventEventHandler m_LineZdEventDelegate;
        
        /// <summary>
        /// Cookie returned by Advise for this sink; the remove_ methods pass it to Unadvise to
        /// detach only this sink.
        /// </summary>
        public int m_dwCookie;
        
        public void InfoZd(string a)
        {
            // A null delegate makes the event a no-op, which is the normal case for a sink created
            // for a different event.
            if ((m_InfoZdDelegate != null))
            {
                m_InfoZdDelegate(a);
                return;
            }
        }
        
        public void OnEvent()
        {
            if ((m_OnEventDelegate != null))
            {
                m_OnEventDelegate();
            }
        }
        
        public void LineZdEvent()
        {
            if ((m_LineZdEventDelegate != null))
            {
                m_LineZdEventDelegate();
            }
        }

        /// <summary>
        /// The fields start cleared; the provider fills in the cookie and one delegate only after
        /// Advise returns.
        /// </summary>
        internal __W4commsv_SinkHelper()
        {
            m_dwCookie = 0;
            m_InfoZdDelegate = null;
            m_OnEventDelegate = null;
            m_LineZdEventDelegate = null;
        }
    }

    internal sealed partial class __W4commsv_EventProvider : __W4commsv_Event, IDisposable
    {

        /// <summary>
        /// The COM event source as passed to the constructor; only Init uses it, to look up the
        /// connection point.
        /// </summary>
        private IConnectionPointContainer m_ConnectionPointContainer;

        /// <summary>
        /// Sinks currently advised, in order of registration, shared by all three events; null
        /// before the first add and again after the last sink is removed.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;

        /// <summary>
        /// Null means not connected; the add_ methods test this to decide whether Init must run
        /// first.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;

        private void Init()
        {

            IConnectionPoint pCP;
            // Identifier of the outgoing event interface used to look up the connection point; it
            // is passed by ref as the COM call requires.
            Guid tmp = new Guid(new byte[] {
                    242,
                    113,
                    202,
                    39,
                    95,
                    42,
                    196,
                    66,
                    175,
                    13,
                    20,
                    118,
                    239,
                    185,
                    92,
                    120});
            m_ConnectionPointContainer.FindConnectionPoint(ref tmp, out pCP);
            m_ConnectionPoint = ((IConnectionPoint)(pCP));
            // A new list is created together with the connection point, so after a full teardown
            // the sink list starts empty again.
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        public void add_InfoZd(__W4commsv_InfoZdEventHandler a)
        {
            bool lockTaken = false;
            try
            {
                __W4commsv_SinkHelper pSink;
                int dwCookie;

                // The lockTaken flag lets the finally block exit the monitor only if Enter
                // actually acquired it.
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if ((m_ConnectionPoint == null))
                {
                    this.Init();
                }

                pSink = new __W4commsv_SinkHelper();

                dwCookie = 0;
                // If Advise throws, the sink is never added to the list, so there is nothing to
                // unregister later.
                m_ConnectionPoint.Advise(pSink, out dwCookie);
                pSink.m_dwCookie = dwCookie;
                pSink.m_InfoZdDelegate = a;
                m_aEventSinkHelpers.Add(pSink);
            }
            finally
            {
                if (lockTaken)
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        public void remove_InfoZd(__W4commsv_InfoZdEventHandler a)
        {
            bool lockTaken = false;
            try
            {
                int intIndex;
                __W4commsv_SinkHelper pSink;
                int dwTmpCookie;
                System.Threading.Monitor.Enter(this, ref lockTaken);
                // A null list means nothing was added or everything was removed, so the call does
                // nothing.
                if ((m_aEventSinkHelpers != null))
                {
                    // dwTmpCookie holds the list count before removal, not a cookie, and the loop
                    // stops at the first match, so removing inside the loop skips nothing.
                    // Example: with three sinks and a match at index 1, that sink is removed and
                    // unadvised, and since 3 > 1 the connection stays open.
                    dwTmpCookie = m_aEventSinkHelpers.Count;
                    intIndex = 0;
                    while ((intIndex < dwTmpCookie))
                    {
                        pSink = ((__W4commsv_SinkHelper)(m_aEventSinkHelpers[intIndex]));
                        if (((pSink.m_InfoZdDelegate != null) 
                                    && pSink.m_InfoZdDelegate.Equals(a)))
                        {
                            m_aEventSinkHelpers.RemoveAt(intIndex);
                            m_ConnectionPoint.Unadvise(pSink.m_dwCookie);
                            if ((dwTmpCookie > 1))
                            {
                                break;
                            }

                            // Reached only when the removed sink was the sole entry: the COM
                            // reference is released and both fields cleared, so the next add_ call
                            // runs Init again. Example: one sink, count 1, match at index 0,
                            // Unadvise, then teardown here.
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }

                        intIndex = (intIndex + 1);
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Same as add_InfoZd, but stores the handler in the OnEvent slot of its own new sink.
        /// </summary>
        public void add_OnEvent(__W4commsv_OnEventEventHandler a)
        {
            bool lockTaken = false;
            try
            {
                __W4commsv_SinkHelper pSink;
                int dwCookie;
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if ((m_ConnectionPoint == null))
                {
                    this.Init();
                }

                pSink = new __W4commsv_SinkHelper();
                dwCookie = 0;
                m_ConnectionPoint.Advise(pSink, out dwCookie);
                pSink.m_dwCookie = dwCookie;
                pSink.m_OnEventDelegate = a;
                m_aEventSinkHelpers.Add(pSink);
            }
            finally
            {
                if (lockTaken)
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Same search and teardown as remove_InfoZd, matching on the OnEvent delegate. A handler
        /// added twice needs two removes, since each call removes one sink.
        /// </summary>
        public void remove_OnEvent(__W4commsv_OnEventEventHandler a)
        {
            bool lockTaken = false;
            try
            {
                int intIndex;
                __W4commsv_SinkHelper pSink;
                int dwTmpCookie;
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if ((m_aEventSinkHelpers != null))
                {
                    dwTmpCookie = m_aEventSinkHelpers.Count;
                    intIndex = 0;
                    while ((intIndex < dwTmpCookie))
                    {
                        pSink = ((__W4commsv_SinkHelper)(m_aEventSinkHelpers[intIndex]));
                        if (((pSink.m_OnEventDelegate != null) 
                                    && pSink.m_OnEventDelegate.Equals(a)))
                        {
                            m_aEventSinkHelpers.RemoveAt(intIndex);
                            m_ConnectionPoint.Unadvise(pSink.m_dwCookie);
                            if ((dwTmpCookie > 1))
                            {
                                break;
                            }

                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }

                        intIndex = (intIndex + 1);
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Same as add_InfoZd, but for the LineZdEvent slot.
        /// </summary>
        public void add_LineZdEvent(__W4commsv_LineZdEventEventHandler a)
        {
            bool lockTaken = false;
            try
            {
                __W4commsv_SinkHelper pSink;
                int dwCookie;
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if ((m_ConnectionPoint == null))
                {
                    this.Init();
                }

                pSink = new __W4commsv_SinkHelper();
                dwCookie = 0;
                m_ConnectionPoint.Advise(pSink, out dwCookie);
                pSink.m_dwCookie = dwCookie;
                pSink.m_LineZdEventDelegate = a;
                m_aEventSinkHelpers.Add(pSink);
            }
            finally
            {
                if (lockTaken)
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Matches on the LineZdEvent delegate. Teardown happens when the removed sink was the last
        /// of any kind, because all three events share one list.
        /// </summary>
        public void remove_LineZdEvent(__W4commsv_LineZdEventEventHandler a)
        {
            bool lockTaken = false;
            try
            {
                int intIndex;
                __W4commsv_SinkHelper pSink;
                int dwTmpCookie;
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if ((m_aEventSinkHelpers != null))
                {
                    dwTmpCookie = m_aEventSinkHelpers.Count;
                    intIndex = 0;
                    while ((intIndex < dwTmpCookie))
                    {
                        pSink = ((__W4commsv_SinkHelper)(m_aEventSinkHelpers[intIndex]));
                        if (((pSink.m_LineZdEventDelegate != null) 
                                    && pSink.m_LineZdEventDelegate.Equals(a)))
                        {
                            m_aEventSinkHelpers.RemoveAt(intIndex);
                            m_ConnectionPoint.Unadvise(pSink.m_dwCookie);
                            if ((dwTmpCookie > 1))
                            {
                                break;
                            }

                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }

                        intIndex = (intIndex + 1);
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Casts the source to IConnectionPointContainer right away, so an object lacking that
        /// interface fails here rather than on the first add.
        /// </summary>
        public __W4commsv_EventProvider(object a)
        {
            m_ConnectionPointContainer = ((IConnectionPointContainer)(a));
        }

        /// <summary>
        /// Runs the class's Finalize cleanup directly, then suppresses finalization so the runtime
        /// does not run it a second time.
        /// </summary>
        public void Dispose()
        {
            Finalize();
            GC.SuppressFinalize(this);
        }
    }

    /// <summary>
    /// Dispatch-only event interface that the COM source calls; the DispId values identify which
    /// sink method is invoked.
    /// </summary>
    [ComImport()]
    [Guid("27CA71F2-2A5F-42C4-AF0D-1476EFB95C78")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface __W4commsv
    {
        [DispId(1)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void InfoZd(
                    [In] [MarshalAs(UnmanagedType.BStr)] string zdadd);
    
        [DispId(2)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void OnEvent();
    
        [DispId(3)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void LineZdEvent();
    }

    /// <summary>
    /// Parameterless handler types kept out of COM; each sink helper has a field for one of each.
    /// </summary>
    [ComVisible(false)]
    public delegate void __W4commsv_LineZdEventEventHandler();
    
    [ComVisible(false)]
    public delegate void __W4commsv_OnEventEventHandler();
}
