/*
 * Declares the dispatch-only COM interface that DuoPassClass implements. Calls made through it go
 * via IDispatch and are matched by DispId number, not by vtable slot. The numbers run from 1 to 36
 * without gaps, written partly in decimal and partly in hex, and they equal those on DuoPassClass.
 * The two lists must stay in step, since a mismatch would send a call to a different method of the
 * control.
 */
using DUOPASSLib;
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace DUOPASSLib
{
	/// <summary>
	/// FDispatchable marks the interface as reachable through IDispatch, and FHidden keeps it out
	/// of type browsers. InterfaceIsIDispatch makes the runtime issue IDispatch::Invoke calls. The
	/// Guid is the identity the COM object is queried for, so changing it would stop the interface
	/// from resolving.
	/// </summary>
	[ComImport, TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FHidden), Guid("65E0FD96-4654-4161-B935-069602AC34BD"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface _DDuoPass
	{
		/// <summary>
		/// No member declares out or ref parameters. With PreserveSig, the return value is the only
		/// thing a call hands back.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(1)]
		int InitialDuoPass();
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(2)]
		int StartTCPServer(short nPort);
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(3)]
		int StopTCPServer();
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(4)]
		int PauseTCPServer();
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(5)]
		int ResumeTCPServer();
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(6)]
		int ConnectDuoPass(short nTID);
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(7)]
		int DisconnectDuoPass(short nTID);
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(8)]
		int IsConnected(short nTID);
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(9)]
		int GetRegLogNum(short nTID);
		/// <summary>
		/// This signature must match AddDuoPass on DuoPassClass exactly, in parameter count, order,
		/// types and BSTR marshaling. Otherwise the class would no longer implement this member.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(10)]
		int AddDuoPass(short nTID, short nCType_, short nPortNum, short nBaud_, [MarshalAs(UnmanagedType.BStr)] string IPAddress, short nSockPort, short nRegUser, short nRegLog, short m_nStartTag, [MarshalAs(UnmanagedType.BStr)] string nSetTime, [MarshalAs(UnmanagedType.BStr)] string nLastSetTime, short nStatus);
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(11)]
		int EndDuoPass();
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(12)]
		int DeleteDuoPass(short nTID);
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(13)]
		int IsAddDuoPass(short nTID);
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(14)]
		int GetMaxDuoPassNum();
		/// <summary>
		/// Void here as on the class, so the caller receives nothing from this call's return value.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(15)]
		void GetLogData(short nTID, int nLogIndex, int nCount);
		/// <summary>
		/// 0x10 is 16, the same DispId DuoPassClass gives DellAllLog; the hex and decimal spellings
		/// mean the same number.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(0x10)]
		int DellAllLog(short nTID);
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(0x11)]
		int GetRegUserNum(short nTID);
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(0x12)]
		int GetRegUserList(short nTID, int nIDIndex);
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(0x13)]
		int GetRegUser(short nTID, int nIDIndex);
		/// <summary>
		/// This DispId is written in decimal while its neighbours are hex. 20 is 0x14, which sits
		/// between 0x13 and 0x15, so the sequence stays unbroken.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(20)]
		int DelUserID(short nTID, int nID);
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(0x15)]
		int DelAllUserID(short nTID);
		/// <summary>
		/// nFirst and nUID are both int and follow nTID. Because dispatch arguments bind by
		/// position, swapping them would pass each value into the other's slot.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(0x16)]
		int GetRegFinger(short nTID, int nFirst, int nUID);
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(0x17)]
		int GetDuoPassVersion(short nTID);
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(0x18)]
		int ResetPassword(short nTID);
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(0x19)]
		int GetFuncTime(short nTID);
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(0x1a)]
		int GetDuoPassTime(short nTID);
		/// <summary>
		/// Marshals both file names as BSTRs and takes no nTID.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(0x1b)]
		void SetLogFiles([MarshalAs(UnmanagedType.BStr)] string LogName, [MarshalAs(UnmanagedType.BStr)] string TransFile);
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(0x1c)]
		int DoorOpen(short nTID);
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(0x1d)]
		bool ForceDoorOpen(short nTID);
		/// <summary>
		/// Again decimal: 30 is 0x1e, filling the slot between 0x1d and 0x1f.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(30)]
		bool ForceDoorClose(short nTID);
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(0x1f)]
		bool GetDoorStatus(short nTID);
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(0x20)]
		bool GetDoorOpenTime(short nTID);
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(0x21)]
		int GetDoorLockTime(short nTID);
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(0x22)]
		int GetDoorCheck(short nTID);
		/// <summary>
		/// Returns bool, so the four time strings yield only success or failure, with no numeric
		/// detail.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(0x23)]
		bool SetDoorOpenTime(short nTID, [MarshalAs(UnmanagedType.BStr)] string cOpenHour, [MarshalAs(UnmanagedType.BStr)] string cOpenMin, [MarshalAs(UnmanagedType.BStr)] string cCloseHour, [MarshalAs(UnmanagedType.BStr)] string cCloseMin);
		/// <summary>
		/// Uses DispId 0x24, which is 36 and the highest in the interface; a new member would take
		/// the next free number, 37.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(0x24)]
		int SetDoorLockTime(short nTID, [MarshalAs(UnmanagedType.BStr)] string Status);
	}
}
