/*
 * Declares a runtime callable wrapper for a COM control. Every member is extern, so each call is
 * passed by the runtime to the COM object and none runs as managed code. Its 36 dispatch methods
 * mirror _DDuoPass name for name, with the same DispId values, and 28 of them take nTID as their
 * first argument. Events come through the _DDuoPassEvents source interface named in
 * ComSourceInterfaces; that string ends in two null characters because the attribute expects a
 * null-separated list. Because of ClassInterfaceType.None, clients see the class only through the
 * interfaces it implements.
 */
using DUOPASSLib;
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System.Runtime;

namespace DUOPASSLib
{
	// The class interface _DDuoPass defines the
	// IDispatch members that the class DuoPassClass exposes.
	[ComImport, Guid("AD717DFF-1D41-475E-961C-A0F6EFA541B5")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FControl)]
	[ClassInterface(ClassInterfaceType.None)]
	[ComSourceInterfaces("DUOPASSLib._DDuoPassEvents\0\0")]
	public class DuoPassClass : _DDuoPass, DuoPass, _DDuoPassEvents_Event
	{
		/// <summary>
		/// PreserveSig hands back the declared result as it is, rather than treating it as an
		/// HRESULT to turn into an exception. Failures can therefore only show up in return values
		/// the caller checks. This holds for every member that carries the flag.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(1)]
		public virtual extern int InitialDuoPass();

		/// <summary>
		/// nPort is a 16-bit short, so only ports up to 32767 fit. A port such as 40000 would need
		/// a cast that wraps it to 40000 - 65536 = -25536.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(2)]
		public virtual extern int StartTCPServer(short nPort);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(3)]
		public virtual extern int StopTCPServer();

		/// <summary>
		/// The wrapper holds no state and checks no order among StartTCPServer, PauseTCPServer,
		/// ResumeTCPServer and StopTCPServer. Any ordering rule belongs to the COM object and shows
		/// only in the returned int.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(4)]
		public virtual extern int PauseTCPServer();

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(5)]
		public virtual extern int ResumeTCPServer();

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(6)]
		public virtual extern int ConnectDuoPass(short nTID);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(7)]
		public virtual extern int DisconnectDuoPass(short nTID);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(8)]
		public virtual extern int IsConnected(short nTID);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(9)]
		public virtual extern int GetRegLogNum(short nTID);

		/// <summary>
		/// The arguments reach the control by position under DispId 10, so the twelve parameters
		/// must keep this order and these types. The three strings are marshaled as BSTRs, and a
		/// null string arrives as a null BSTR.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(10)]
		public virtual extern int AddDuoPass(short nTID, short nCType_, short nPortNum, short nBaud_, [MarshalAs(UnmanagedType.BStr)] string IPAddress, short nSockPort, short nRegUser, short nRegLog, short m_nStartTag, [MarshalAs(UnmanagedType.BStr)] string nSetTime, [MarshalAs(UnmanagedType.BStr)] string nLastSetTime, short nStatus);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(11)]
		public virtual extern int EndDuoPass();

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(12)]
		public virtual extern int DeleteDuoPass(short nTID);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(13)]
		public virtual extern int IsAddDuoPass(short nTID);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(14)]
		public virtual extern int GetMaxDuoPassNum();

		/// <summary>
		/// Declared void, so this call returns neither a status nor any data through its return
		/// value.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(15)]
		public virtual extern void GetLogData(short nTID, int nLogIndex, int nCount);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(16)]
		public virtual extern int DellAllLog(short nTID);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(17)]
		public virtual extern int GetRegUserNum(short nTID);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(18)]
		public virtual extern int GetRegUserList(short nTID, int nIDIndex);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(19)]
		public virtual extern int GetRegUser(short nTID, int nIDIndex);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(20)]
		public virtual extern int DelUserID(short nTID, int nID);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(21)]
		public virtual extern int DelAllUserID(short nTID);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(22)]
		public virtual extern int GetRegFinger(short nTID, int nFirst, int nUID);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(23)]
		public virtual extern int GetDuoPassVersion(short nTID);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(24)]
		public virtual extern int ResetPassword(short nTID);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(25)]
		public virtual extern int GetFuncTime(short nTID);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(26)]
		public virtual extern int GetDuoPassTime(short nTID);

		/// <summary>
		/// Takes no nTID and is void, so the caller gets no result from setting the two file names.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(27)]
		public virtual extern void SetLogFiles([MarshalAs(UnmanagedType.BStr)] string LogName, [MarshalAs(UnmanagedType.BStr)] string TransFile);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(28)]
		public virtual extern int DoorOpen(short nTID);

		/// <summary>
		/// ForceDoorOpen, ForceDoorClose, GetDoorStatus and GetDoorOpenTime return bool, unlike the
		/// int of DoorOpen. Callers get only true or false from them, never a numeric code.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(29)]
		public virtual extern bool ForceDoorOpen(short nTID);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(30)]
		public virtual extern bool ForceDoorClose(short nTID);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(31)]
		public virtual extern bool GetDoorStatus(short nTID);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(32)]
		public virtual extern bool GetDoorOpenTime(short nTID);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(33)]
		public virtual extern int GetDoorLockTime(short nTID);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(34)]
		public virtual extern int GetDoorCheck(short nTID);

		/// <summary>
		/// Hours and minutes are passed as four separate strings, not numbers. Their text format is
		/// left entirely to the caller and the control.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(35)]
		public virtual extern bool SetDoorOpenTime(short nTID, [MarshalAs(UnmanagedType.BStr)] string cOpenHour, [MarshalAs(UnmanagedType.BStr)] string cOpenMin, [MarshalAs(UnmanagedType.BStr)] string cCloseHour, [MarshalAs(UnmanagedType.BStr)] string cCloseMin);

		/// <summary>
		/// Status is a string, while GetDoorLockTime returns an int. Callers must not assume the
		/// set and get sides use the same representation.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(36)]
		public virtual extern int SetDoorLockTime(short nTID, [MarshalAs(UnmanagedType.BStr)] string Status);

		/// <summary>
		/// Visible and Repaint carry neither DispId nor PreserveSig. Without PreserveSig, a failing
		/// HRESULT from the object is raised as a managed exception instead of being returned.
		/// </summary>
		public virtual extern bool Visible
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			set;
		}

		/// <summary>
		/// Takes no nTID and returns nothing, so any failure can only surface as an exception.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Repaint();
	}
}
