using System;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Collections;
using DUOPASSLib;

namespace DUOPASSLib
{
	/// <summary>
	/// Sink helper class for _DDuoPassEvents events.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	public sealed class _DDuoPassEvents_SinkHelper :  _DDuoPassEvents
	{
		// The connection point cookie.
		public int m_dwCookie;
	
		// Constructor.
		internal _DDuoPassEvents_SinkHelper()
		{
			// Zero means the sink is not yet advised on a connection point; a nonzero cookie is
			// what an unadvise call needs.
			m_dwCookie = 0;
		}
	}
	
	/// <summary>
	/// Event provider class for _DDuoPassEvents events.
	/// </summary>
	internal sealed partial class _DDuoPassEvents_EventProvider : _DDuoPassEvents_Event, IDisposable
	{
		// The connection point container for this event interface.
		private IConnectionPointContainer m_ConnectionPointContainer;
	
		// The collection of event sink helpers.
		private ArrayList m_aEventSinkHelpers;
	
		// The connection point for this event interface.
		private IConnectionPoint m_ConnectionPoint;
	
		// Initialization routine.
		private void Init()
		{
			IConnectionPoint tmpConnectionPoint = null;
			Guid tmpUCGuid = new Guid(new byte[] { 94, 9, 212, 38, 12, 156, 
								204, 70, 170, 58, 150, 194, 104, 84, 145, 101 });
			// Finds the connection point for the events interface named by this GUID; the byte
			// array must match that interface exactly or no sink can be advised.
			m_ConnectionPointContainer.FindConnectionPoint(ref tmpUCGuid, out tmpConnectionPoint);
			m_ConnectionPoint = tmpConnectionPoint;
			// Created only here, so the list is null until Init runs.
			m_aEventSinkHelpers = new ArrayList();
		}
	
			// Constructor.
		public _DDuoPassEvents_EventProvider(object container)
		{
			// The cast throws InvalidCastException if the container does not implement
			// IConnectionPointContainer.
			m_ConnectionPointContainer = (IConnectionPointContainer)container;
		}
	

		// IDisposable's Dispose method.
		public void Dispose()
		{
			// Calls Finalize before suppressing finalization, so that cleanup runs once here
			// rather than again later on the finalizer thread.
			this.Finalize();
			GC.SuppressFinalize(this);
		}

	
	}
}
