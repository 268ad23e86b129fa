/*
 * Declares the managed, late-bound view of a COM dispatch interface for controlling numbered
 * devices. It has no managed code of its own: each call is routed through IDispatch::Invoke to the
 * COM object behind it, using the DispId attached to the member. Most members take a machine
 * number first and return a bool. Their results come back through ref ints, VARIANT-wrapped
 * objects, BSTR strings, or raw pointers the caller owns. Several features come as a Read member
 * taking only the machine number beside a Get member that returns record fields through ref
 * parameters, and many have LongID variants keyed by a VARIANT Aliasid instead of int enroll
 * numbers.
 */
namespace FP_CLOCKLib
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The Guid must equal the interface id the COM object answers to; casting an RCW to this
    /// interface does a QueryInterface for it and throws InvalidCastException if the object
    /// refuses. Because the interface is InterfaceIsIDispatch, calls are dispatched by DispId
    /// rather than by vtable slot. The order of the declarations below therefore has no effect, but
    /// every DispId must match what the server expects. FHidden keeps the interface out of
    /// type-library browsers, and FDispatchable marks it as reachable through IDispatch.
    /// </summary>
    [ComImport, Guid("746FB421-B7D9-4EB8-9737-EEC7FFB74136"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _DFP_CLOCK
    {
        /// <summary>
        /// Every member here carries the same MethodImpl flags: InternalCall with
        /// MethodCodeType.Runtime leaves the body to the interop runtime, and PreserveSig keeps the
        /// declared return type as the call's direct result. In this method dwMachinePrivilege,
        /// dwEnrollData and dwPassWord are outputs. dwEnrollData is marshaled as a VARIANT by
        /// reference, so the callee decides what type lands in the object and the caller has to
        /// check its runtime type before casting.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(4)]
        bool GetEnrollData(int dwMachineNumber, int dwEnrollNumber, int dwEMachineNumber, int dwBackupNumber, ref int dwMachinePrivilege, [MarshalAs(UnmanagedType.Struct)] ref object dwEnrollData, ref int dwPassWord);
        /// <summary>
        /// Same key as GetEnrollData, but privilege and password go in by value. dwEnrollData stays
        /// a ref VARIANT, so the caller's variable can hold a different object after the call
        /// returns.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(5)]
        bool SetEnrollData(int dwMachineNumber, int dwEnrollNumber, int dwEMachineNumber, int dwBackupNumber, int dwMachinePrivilege, [MarshalAs(UnmanagedType.Struct)] ref object dwEnrollData, int dwPassWord);
        /// <summary>
        /// Identifies a record by the same four ints used by GetEnrollData and SetEnrollData
        /// (dwMachineNumber, dwEnrollNumber, dwEMachineNumber, dwBackupNumber); only a bool comes
        /// back.
        /// </summary>
        [DispId(6), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool DeleteEnrollData(int dwMachineNumber, int dwEnrollNumber, int dwEMachineNumber, int dwBackupNumber);
        /// <summary>
        /// Takes only the machine number, and no record fields come back from this call;
        /// GetSuperLogData below is the member that returns such fields through ref parameters.
        /// </summary>
        [DispId(7), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool ReadSuperLogData(int dwMachineNumber);
        /// <summary>
        /// Thirteen parameters: the machine number in, then twelve ref ints the callee may
        /// overwrite, ending with year, month, day, hour and minute and no seconds field. IDispatch
        /// binds arguments by position, not by name, so reordering these parameters would silently
        /// move values into the wrong slots.
        /// </summary>
        [DispId(8), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool GetSuperLogData(int dwMachineNumber, ref int dwTMachineNumber, ref int dwSEnrollNumber, ref int dwSMachineNumber, ref int dwGEnrollNumber, ref int dwGMachineNumber, ref int dwManipulation, ref int dwBackupNumber, ref int dwYear, ref int dwMonth, ref int dwDay, ref int dwHour, ref int dwMinute);
        /// <summary>
        /// Same shape as ReadSuperLogData: machine number in, bool out, with field values returned
        /// by the paired Get member.
        /// </summary>
        [DispId(9), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool ReadGeneralLogData(int dwMachineNumber);
        /// <summary>
        /// Ten parameters: the machine number plus nine ref ints, with the time stopping at
        /// minutes. The WithSecond variants further down add dwInout, dwEvent and dwSecond, and the
        /// WithTemp variants add dwTemp as well.
        /// </summary>
        [DispId(10), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool GetGeneralLogData(int dwMachineNumber, ref int dwTMachineNumber, ref int dwEnrollNumber, ref int dwEMachineNumber, ref int dwVerifyMode, ref int dwYear, ref int dwMonth, ref int dwDay, ref int dwHour, ref int dwMinute);
        [DispId(11), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool ReadAllSLogData(int dwMachineNumber);
        /// <summary>
        /// Parameter list is identical to GetSuperLogData, so the same set of local variables can
        /// be passed to either.
        /// </summary>
        [DispId(12), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool GetAllSLogData(int dwMachineNumber, ref int dwTMachineNumber, ref int dwSEnrollNumber, ref int dwSMachineNumber, ref int dwGEnrollNumber, ref int dwGMachineNumber, ref int dwManipulation, ref int dwBackupNumber, ref int dwYear, ref int dwMonth, ref int dwDay, ref int dwHour, ref int dwMinute);
        [DispId(13), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool ReadAllGLogData(int dwMachineNumber);
        /// <summary>
        /// Signature matches GetGeneralLogData exactly; only the DispId differs, which is what
        /// selects the member on the server.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(14)]
        bool GetAllGLogData(int dwMachineNumber, ref int dwTMachineNumber, ref int dwEnrollNumber, ref int dwEMachineNumber, ref int dwVerifyMode, ref int dwYear, ref int dwMonth, ref int dwDay, ref int dwHour, ref int dwMinute);
        /// <summary>
        /// dwStatus selects what is queried and the answer is written to dwValue. This interface
        /// defines no constants for dwStatus, so any int is passed through unchecked.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(15)]
        bool GetDeviceStatus(int dwMachineNumber, int dwStatus, ref int dwValue);
        /// <summary>
        /// Same selector-plus-output shape as GetDeviceStatus. SetDeviceInfo below takes the same
        /// dwInfo selector with the value passed by value.
        /// </summary>
        [DispId(0x10), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool GetDeviceInfo(int dwMachineNumber, int dwInfo, ref int dwValue);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x11)]
        bool SetDeviceInfo(int dwMachineNumber, int dwInfo, int dwValue);
        /// <summary>
        /// bFlag is declared as int, not bool, so the integer the caller passes reaches the server
        /// as is, with no bool conversion on the managed side.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x12)]
        bool EnableDevice(int dwMachineNumber, int bFlag);
        /// <summary>
        /// Uses the four-int record key shared with DeleteEnrollData, plus the same int-typed bFlag
        /// as EnableDevice.
        /// </summary>
        [DispId(0x13), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool EnableUser(int dwMachineNumber, int dwEnrollNumber, int dwEMachineNumber, int dwBackupNumber, int bFlag);
        /// <summary>
        /// Takes no time value, only the machine number; GetDeviceTime below returns year through
        /// minute plus dwDayOfWeek.
        /// </summary>
        [DispId(20), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool SetDeviceTime(int dwMachineNumber);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x15)]
        bool GetDeviceTime(int dwMachineNumber, ref int dwYear, ref int dwMonth, ref int dwDay, ref int dwHour, ref int dwMinute, ref int dwDayOfWeek);
        /// <summary>
        /// One of the few members with no machine number, so it is not directed at any one numbered
        /// device.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x16)]
        bool PowerOnAllDevice();
        [DispId(0x17), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool PowerOffDevice(int dwMachineNumber);
        /// <summary>
        /// Four-int record key followed by the new privilege value, passed by value.
        /// </summary>
        [DispId(0x18), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool ModifyPrivilege(int dwMachineNumber, int dwEnrollNumber, int dwEMachineNumber, int dwBackupNumber, int dwMachinePrivilege);
        /// <summary>
        /// Machine number only; the per-user fields come back through GetAllUserID below.
        /// </summary>
        [DispId(0x19), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool ReadAllUserID(int dwMachineNumber);
        /// <summary>
        /// Returns dwEnrollNumber, dwEMachineNumber, dwBackupNumber, dwMachinePrivilege and
        /// dwEnable through ref ints. The first three match the key fields taken by
        /// DeleteEnrollData, EnableUser and ModifyPrivilege, so the outputs can be passed straight
        /// on to those calls.
        /// </summary>
        [DispId(0x1a), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool GetAllUserID(int dwMachineNumber, ref int dwEnrollNumber, ref int dwEMachineNumber, ref int dwBackupNumber, ref int dwMachinePrivilege, ref int dwEnable);
        /// <summary>
        /// A ref BStr string is copied into a new BSTR before the call; afterwards whatever BSTR
        /// the callee leaves there is converted back into a new managed string assigned to
        /// lpszSerialNumber.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x1b)]
        bool GetSerialNumber(int dwMachineNumber, [MarshalAs(UnmanagedType.BStr)] ref string lpszSerialNumber);
        [DispId(0x1c), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool ClearKeeperData(int dwMachineNumber);
        /// <summary>
        /// Takes no machine number. The error code comes back through dwErrorCode, separate from
        /// the bool result. This is a COM member and is unrelated to Marshal.GetLastWin32Error.
        /// </summary>
        [DispId(0x1d), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool GetLastError(ref int dwErrorCode);
        /// <summary>
        /// Returns int instead of bool, so there is no success flag to test; the number itself is
        /// the result.
        /// </summary>
        [DispId(0x1e), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetBackupNumber(int dwMachineNumber);
        /// <summary>
        /// Same ref BSTR round trip as GetSerialNumber.
        /// </summary>
        [DispId(0x1f), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool GetProductCode(int dwMachineNumber, [MarshalAs(UnmanagedType.BStr)] ref string lpszProductCode);
        /// <summary>
        /// This member and the two Empty members after it each take only the machine number and
        /// return a bool.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x20)]
        bool EmptyEnrollData(int dwMachineNumber);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x21)]
        bool EmptyGeneralLogData(int dwMachineNumber);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x22)]
        bool EmptySuperLogData(int dwMachineNumber);
        /// <summary>
        /// DeviceKind comes before the machine number here, unlike most members. The name comes
        /// back as a VARIANT whose type the callee chooses. The UTF8 variants further down share
        /// this exact parameter list, and the WithString variants differ only in passing the name
        /// as a BSTR.
        /// </summary>
        [DispId(0x23), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool GetUserName(int DeviceKind, int dwMachineNumber, int dwEnrollNumber, int dwEMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object lpszUserName);
        /// <summary>
        /// Same parameters as GetUserName. lpszUserName is still ref, so the caller's object can be
        /// replaced even though this call sets the name.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x24)]
        bool SetUserName(int DeviceKind, int dwMachineNumber, int dwEnrollNumber, int dwEMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object lpszUserName);
        /// <summary>
        /// The name is returned as a VARIANT by reference. SetCompanyName below adds a vKind int
        /// between the machine number and the name.
        /// </summary>
        [DispId(0x25), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool GetCompanyName(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object dwCompanyName);
        [DispId(0x26), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool SetCompanyName(int dwMachineNumber, int vKind, [MarshalAs(UnmanagedType.Struct)] ref object dwCompanyName);
        /// <summary>
        /// Single int read through a ref output; SetDoorStatus below writes the same kind of value
        /// by value.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x27)]
        bool GetDoorStatus(int dwMachineNumber, ref int dwValue);
        [DispId(40), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool SetDoorStatus(int dwMachineNumber, int dwValue);
        /// <summary>
        /// dwBellInfo is an IntPtr that the marshaler passes unchanged: it neither allocates nor
        /// copies through it. The caller must therefore point it at writable memory large enough
        /// for what the callee writes, and keep that memory alive until the call returns. dwValue
        /// comes back separately by ref.
        /// </summary>
        [DispId(0x29), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool GetBellTime(int dwMachineNumber, ref int dwValue, IntPtr dwBellInfo);
        /// <summary>
        /// dwValue goes in by value, and dwBellInfo must point to caller-owned memory already
        /// filled with the data to send.
        /// </summary>
        [DispId(0x2a), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool SetBellTime(int dwMachineNumber, int dwValue, IntPtr dwBellInfo);
        /// <summary>
        /// Takes no machine number. lpszIPAddress is a ref BSTR, so the caller's string can come
        /// back changed, and the port and dwPassWord are plain ints.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x2b)]
        bool SetIPAddress([MarshalAs(UnmanagedType.BStr)] ref string lpszIPAddress, int dwPortNumber, int dwPassWord);
        /// <summary>
        /// Returns bool for the given machine number. CloseCommPort below takes nothing and returns
        /// void, so a close reports no status to check.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x2c)]
        bool OpenCommPort(int dwMachineNumber);
        [DispId(0x2d), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void CloseCommPort();
        [DispId(0x2e), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void ConvertPassword(int dwSrcPSW, int dwDestPSW, int dwLength);
        /// <summary>
        /// No machine number is passed; the bool depends only on how the callee treats dwPrivilege
        /// and dwWhich.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x2f)]
        bool IsAllow(int dwPrivilege, int dwWhich);
        /// <summary>
        /// Both results come back through ref ints: dwdeviceKind and dwDeviceVer.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x30)]
        bool GetModel(int dwMachineNumber, ref int dwdeviceKind, ref int dwDeviceVer);
        /// <summary>
        /// Void and parameterless. SetUsbEnrollData and GetUsbEnrollData after it also take no
        /// machine number; they carry enroll fields and a user name without naming a device.
        /// </summary>
        [DispId(50), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void UsbEnrollDataStart();
        /// <summary>
        /// Enroll data and user name are both ref VARIANTs, so either object may be replaced by the
        /// callee although the call sends data.
        /// </summary>
        [DispId(0x33), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool SetUsbEnrollData(int dwEnrollNumber, int dwBackupNumber, int dwMachinePrivilege, [MarshalAs(UnmanagedType.Struct)] ref object dwEnrollData, int dwPassWord, [MarshalAs(UnmanagedType.Struct)] ref object lpszUserName);
        /// <summary>
        /// Every parameter is ref, so all six values are outputs that the callee may overwrite.
        /// </summary>
        [DispId(0x34), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool GetUsbEnrollData(ref int dwEnrollNumber, ref int dwBackupNumber, ref int dwMachinePrivilege, [MarshalAs(UnmanagedType.Struct)] ref object dwEnrollData, ref int dwPassWord, [MarshalAs(UnmanagedType.Struct)] ref object lpszUserName);
        /// <summary>
        /// An LPWStr string is passed as a null-terminated UTF-16 pointer valid only for the call,
        /// and nothing is copied back into the managed string.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x35)]
        bool EnrollDataSaveTOFile([MarshalAs(UnmanagedType.LPWStr)] string LPSZFileName);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x36)]
        bool EnrollDataReadFromFile([MarshalAs(UnmanagedType.LPWStr)] string LPSZFileName);
        /// <summary>
        /// Machine number only; bool result.
        /// </summary>
        [DispId(0x37), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool BenumbAllManager(int dwMachineNumber);
        /// <summary>
        /// Keyed by machine and enroll number only, with no dwEMachineNumber or backup number. It
        /// returns dwWeekTimeID, dwGroupID and a start and end date split into separate year, month
        /// and day ints.
        /// </summary>
        [DispId(0x38), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool GetUserCtrl(int dwMachineNumber, int dwEnrollNumber, ref int dwWeekTimeID, ref int dwGroupID, ref int nSyear, ref int nSmonth, ref int nSday, ref int nEyear, ref int nEmonth, ref int nEday);
        /// <summary>
        /// Same fields as GetUserCtrl, all passed by value.
        /// </summary>
        [DispId(0x39), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool SetUserCtrl(int dwMachineNumber, int dwEnrollNumber, int dwWeekTimeID, int dwGroupID, int nSyear, int nSmonth, int nSday, int nEyear, int nEmonth, int nEday);
        /// <summary>
        /// DeleteUserCtrl removes by machine and enroll number; ClearUserCtrl after it takes only
        /// the machine number.
        /// </summary>
        [DispId(0x3a), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool DeleteUserCtrl(int dwMachineNumber, int dwEnrollNumber);
        [DispId(0x3b), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool ClearUserCtrl(int dwMachineNumber);
        /// <summary>
        /// dwIndex selects the entry, and dwTimeInfo is a raw pointer to caller-owned memory the
        /// callee writes into. No size travels with it, so the buffer size is the caller's
        /// responsibility.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(60)]
        bool GetWeekPassTime(int dwMachineNumber, int dwIndex, IntPtr dwTimeInfo);
        /// <summary>
        /// Same index-plus-pointer shape; here the memory behind dwTimeInfo must already hold the
        /// data to send.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x3d)]
        bool SetWeekPassTime(int dwMachineNumber, int dwIndex, IntPtr dwTimeInfo);
        /// <summary>
        /// Same pointer rules as GetWeekPassTime apply to this pair.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x3e)]
        bool GetDayPassTime(int dwMachineNumber, int dwIndex, IntPtr dwTimeInfo);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x3f)]
        bool SetDayPassTime(int dwMachineNumber, int dwIndex, IntPtr dwTimeInfo);
        /// <summary>
        /// dwIndex selects the entry and dwGroup receives the value; SetLockGroup below writes it
        /// by value.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40)]
        bool GetLockGroup(int dwMachineNumber, int dwIndex, ref int dwGroup);
        [DispId(0x41), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool SetLockGroup(int dwMachineNumber, int dwIndex, int dwGroup);
        /// <summary>
        /// No machine number; the port and Timeout are plain ints, and no unit for Timeout is
        /// stated here.
        /// </summary>
        [DispId(0x42), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool SetServerPortandtick(int dwPortNumber, int Timeout);
        /// <summary>
        /// File name passed as LPWStr, in only; no machine number.
        /// </summary>
        [DispId(0x43), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool USBReadGeneralLogData([MarshalAs(UnmanagedType.LPWStr)] string LPSZFileName);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x44)]
        bool USBReadSuperLogData([MarshalAs(UnmanagedType.LPWStr)] string LPSZFileName);
        /// <summary>
        /// Both SetInoutchar and GetInoutchar pass the name as a ref BSTR, so even the setter can
        /// hand back a different string.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x45)]
        bool SetInoutchar(int dwMachineNumber, int index, [MarshalAs(UnmanagedType.BStr)] ref string dwInOoutName);
        [DispId(70), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool GetInoutchar(int dwMachineNumber, int index, [MarshalAs(UnmanagedType.BStr)] ref string dwInOoutName);
        /// <summary>
        /// Thirteen parameters: the GetGeneralLogData fields with dwInout and dwEvent inserted
        /// after dwVerifyMode, and dwSecond added at the end.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x47)]
        bool GetGeneralLogDataWithSecond(int dwMachineNumber, ref int dwTMachineNumber, ref int dwEnrollNumber, ref int dwEMachineNumber, ref int dwVerifyMode, ref int dwInout, ref int dwEvent, ref int dwYear, ref int dwMonth, ref int dwDay, ref int dwHour, ref int dwMinute, ref int dwSecond);
        /// <summary>
        /// Same signature as GetGeneralLogDataWithSecond.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x48)]
        bool GetAllGLogDataWithSecond(int dwMachineNumber, ref int dwTMachineNumber, ref int dwEnrollNumber, ref int dwEMachineNumber, ref int dwVerifyMode, ref int dwInout, ref int dwEvent, ref int dwYear, ref int dwMonth, ref int dwDay, ref int dwHour, ref int dwMinute, ref int dwSecond);
        /// <summary>
        /// Two ints by value: the machine number and door.
        /// </summary>
        [DispId(0x49), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool OpendoorEx(int dwMachineNumber, int door);
        /// <summary>
        /// Like GetUserCtrl, but returns four week-time ids (dwWeekTimeID through dwWeekTimeID4)
        /// before dwGroupID.
        /// </summary>
        [DispId(0x4a), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool GetUserCtrlEx(int dwMachineNumber, int dwEnrollNumber, ref int dwWeekTimeID, ref int dwWeekTimeID2, ref int dwWeekTimeID3, ref int dwWeekTimeID4, ref int dwGroupID, ref int nSyear, ref int nSmonth, ref int nSday, ref int nEyear, ref int nEmonth, ref int nEday);
        /// <summary>
        /// Same thirteen fields as GetUserCtrlEx, all by value.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x4b)]
        bool SetUserCtrlEx(int dwMachineNumber, int dwEnrollNumber, int dwWeekTimeID, int dwWeekTimeID2, int dwWeekTimeID3, int dwWeekTimeID4, int dwGroupID, int nSyear, int nSmonth, int nSday, int nEyear, int nEmonth, int nEday);
        /// <summary>
        /// Same ref BSTR round trip as GetSerialNumber.
        /// </summary>
        [DispId(0x4c), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool GetMacCode(int dwMachineNumber, [MarshalAs(UnmanagedType.BStr)] ref string lpszMacCode);
        /// <summary>
        /// Same parameter list as GetUserName; only the DispId differs, and that is what selects
        /// this member on the server.
        /// </summary>
        [DispId(0x4d), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool GetUserNameUTF8(int DeviceKind, int dwMachineNumber, int dwEnrollNumber, int dwEMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object lpszUserName);
        [DispId(0x4e), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool SetUserNameUTF8(int DeviceKind, int dwMachineNumber, int dwEnrollNumber, int dwEMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object lpszUserName);
        /// <summary>
        /// Same raw-pointer rules as GetBellTime; only the DispId differs.
        /// </summary>
        [DispId(0x4f), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool GetBellTimeTurkey(int dwMachineNumber, ref int dwValue, IntPtr dwBellInfo);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(80)]
        bool SetBellTimeTurkey(int dwMachineNumber, int dwValue, IntPtr dwBellInfo);
        /// <summary>
        /// Same key and outputs as GetEnrollData, but the enroll data travels as a ref BSTR. The
        /// caller therefore gets a managed string instead of an object of undetermined type.
        /// </summary>
        [DispId(0x51), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool GetEnrollDataWithString(int dwMachineNumber, int dwEnrollNumber, int dwEMachineNumber, int dwBackupNumber, ref int dwMachinePrivilege, [MarshalAs(UnmanagedType.BStr)] ref string dwEnrollData, ref int dwPassWord);
        /// <summary>
        /// Same as SetEnrollData with the enroll data as a ref BSTR.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x52)]
        bool SetEnrollDataWithString(int dwMachineNumber, int dwEnrollNumber, int dwEMachineNumber, int dwBackupNumber, int dwMachinePrivilege, [MarshalAs(UnmanagedType.BStr)] ref string dwEnrollData, int dwPassWord);
        /// <summary>
        /// USB counterpart of SetUsbEnrollData with enroll data and user name both as ref BSTRs; no
        /// machine number.
        /// </summary>
        [DispId(0x53), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool SetUsbEnrollDataWithString(int dwEnrollNumber, int dwBackupNumber, int dwMachinePrivilege, [MarshalAs(UnmanagedType.BStr)] ref string dwEnrollData, int dwPassWord, [MarshalAs(UnmanagedType.BStr)] ref string lpszUserName);
        /// <summary>
        /// All six parameters are ref, matching GetUsbEnrollData but with BSTR strings instead of
        /// VARIANTs.
        /// </summary>
        [DispId(0x54), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool GetUsbEnrollDataWithString(ref int dwEnrollNumber, ref int dwBackupNumber, ref int dwMachinePrivilege, [MarshalAs(UnmanagedType.BStr)] ref string dwEnrollData, ref int dwPassWord, [MarshalAs(UnmanagedType.BStr)] ref string lpszUserName);
        /// <summary>
        /// Same as GetUserName with the name as a ref BSTR.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x55)]
        bool GetUserNameWithString(int DeviceKind, int dwMachineNumber, int dwEnrollNumber, int dwEMachineNumber, [MarshalAs(UnmanagedType.BStr)] ref string lpszUserName);
        [DispId(0x56), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool SetUserNameWithString(int DeviceKind, int dwMachineNumber, int dwEnrollNumber, int dwEMachineNumber, [MarshalAs(UnmanagedType.BStr)] ref string lpszUserName);
        /// <summary>
        /// Single int, no machine number; no unit is stated here.
        /// </summary>
        [DispId(0x57), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool SetTCPTimeout(int dwTimeout);
        /// <summary>
        /// The file name goes in as LPWStr, followed by an int index; no machine number.
        /// </summary>
        [DispId(0x58), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool SetFlashBMP([MarshalAs(UnmanagedType.LPWStr)] string LPSZFileName, int index);
        /// <summary>
        /// dwIndex selects the entry. The name comes back as a VARIANT, and nSday, nEday, nShift
        /// and nDayzone come back as ints.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x59)]
        bool GetHoliday(int dwMachineNumber, int dwIndex, [MarshalAs(UnmanagedType.Struct)] ref object dwHolidayName, ref int nSday, ref int nEday, ref int nShift, ref int nDayzone);
        /// <summary>
        /// Same fields as GetHoliday; the name is still a ref VARIANT, the rest are by value.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(90)]
        bool SetHoliday(int dwMachineNumber, int dwIndex, [MarshalAs(UnmanagedType.Struct)] ref object dwHolidayName, int nSday, int nEday, int nShift, int nDayzone);
        /// <summary>
        /// DeleteHoliday removes one index; CleanHoliday after it takes only the machine number.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x5b)]
        bool DeleteHoliday(int dwMachineNumber, int dwIndex);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x5c)]
        bool CleanHoliday(int dwMachineNumber);
        /// <summary>
        /// Machine number only, like ReadGeneralLogData; the WithTemp Get members below return the
        /// fields.
        /// </summary>
        [DispId(0x5d), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool ReadGeneralLogDataWithTemp(int dwMachineNumber);
        [DispId(0x5e), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool ReadAllGLogDataWithTemp(int dwMachineNumber);
        /// <summary>
        /// Fourteen parameters: the WithSecond layout plus dwTemp as the last ref int.
        /// </summary>
        [DispId(0x5f), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool GetGeneralLogDataWithTemp(int dwMachineNumber, ref int dwTMachineNumber, ref int dwEnrollNumber, ref int dwEMachineNumber, ref int dwVerifyMode, ref int dwInout, ref int dwEvent, ref int dwYear, ref int dwMonth, ref int dwDay, ref int dwHour, ref int dwMinute, ref int dwSecond, ref int dwTemp);
        /// <summary>
        /// Same signature as GetGeneralLogDataWithTemp.
        /// </summary>
        [DispId(0x60), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool GetAllGLogDataWithTemp(int dwMachineNumber, ref int dwTMachineNumber, ref int dwEnrollNumber, ref int dwEMachineNumber, ref int dwVerifyMode, ref int dwInout, ref int dwEvent, ref int dwYear, ref int dwMonth, ref int dwDay, ref int dwHour, ref int dwMinute, ref int dwSecond, ref int dwTemp);
        /// <summary>
        /// dwPhotoSize is an IntPtr here, not a ref int as in GetEnrollPhoto. The caller must pass
        /// a pointer to writable memory for the size value, and the marshaler will not manage that
        /// memory.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x61)]
        bool GetEnrollPhotoSize(int dwMachineNumber, int dwEnrollNumber, IntPtr dwPhotoSize);
        /// <summary>
        /// dwPhotoSize is ref, so it is sent in and may come back changed. dwEnrollPhoto is a
        /// caller-owned buffer passed untouched, which must stay valid for the whole call.
        /// </summary>
        [DispId(0x62), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool GetEnrollPhoto(int dwMachineNumber, int dwEnrollNumber, ref int dwPhotoSize, IntPtr dwEnrollPhoto);
        /// <summary>
        /// Size by value and a pointer to caller memory holding the photo bytes.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x63)]
        bool SetEnrollPhoto(int dwMachineNumber, int dwEnrollNumber, int dwPhotoSize, IntPtr dwEnrollPhoto);
        /// <summary>
        /// Same signature and pointer rules as GetEnrollPhoto; SetEnrollPhotoCS below matches
        /// SetEnrollPhoto.
        /// </summary>
        [DispId(100), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool GetEnrollPhotoCS(int dwMachineNumber, int dwEnrollNumber, ref int dwPhotoSize, IntPtr dwEnrollPhoto);
        [DispId(0x65), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool SetEnrollPhotoCS(int dwMachineNumber, int dwEnrollNumber, int dwPhotoSize, IntPtr dwEnrollPhoto);
        /// <summary>
        /// Same leading parameters as GetUserName, with the profile returned as a ref VARIANT.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x66)]
        bool GetUserProfile(int DeviceKind, int dwMachineNumber, int dwEnrollNumber, int dwEMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object lpszUserProfile);
        [DispId(0x67), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool SetUserProfile(int DeviceKind, int dwMachineNumber, int dwEnrollNumber, int dwEMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object lpszUserProfile);
        /// <summary>
        /// Eighteen parameters: the machine number, three ref VARIANTs (Aliasid, lpszUserName,
        /// Card) and fourteen ref ints. Aliasid is both the key sent in and a slot the callee can
        /// rewrite. StartTime, EndTime and BirthDay are single ints, not split into year, month and
        /// day.
        /// </summary>
        [DispId(0x68), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool GetUserInfoLongID(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid, [MarshalAs(UnmanagedType.Struct)] ref object lpszUserName, ref int Password, [MarshalAs(UnmanagedType.Struct)] ref object Card, ref int FaceFlag, ref int FPFlag, ref int PalmFlag, ref int PostID, ref int Privilege, ref int Enabled, ref int ShiftID, ref int ZoneID, ref int GroupID, ref int UserCtrl, ref int StartTime, ref int EndTime, ref int BirthDay);
        /// <summary>
        /// Fifteen parameters, all by value except the three VARIANTs. FaceFlag, FPFlag and
        /// PalmFlag from GetUserInfoLongID have no parameter here, so those fields cannot be sent
        /// through this call.
        /// </summary>
        [DispId(0x69), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool SetUserInfoLongID(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid, [MarshalAs(UnmanagedType.Struct)] ref object lpszUserName, int Password, [MarshalAs(UnmanagedType.Struct)] ref object Card, int PostID, int Privilege, int Enabled, int ShiftID, int ZoneID, int GroupID, int UserCtrl, int StartTime, int EndTime, int BirthDay);
        /// <summary>
        /// Aliasid is passed as a ref VARIANT even for a delete, so the caller's object may be
        /// changed by the call.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6a)]
        bool DeleteUserInfoLongID(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid);
        /// <summary>
        /// Keyed by the VARIANT Aliasid plus dwBackupNumber by value; the data comes back in
        /// another ref VARIANT.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6b)]
        bool GetFPDataLongID(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid, int dwBackupNumber, [MarshalAs(UnmanagedType.Struct)] ref object dwEnrollData);
        [DispId(0x6c), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool SetFPDataLongID(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid, int dwBackupNumber, [MarshalAs(UnmanagedType.Struct)] ref object dwEnrollData);
        [DispId(0x6d), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool DeleteFPDataLongID(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid, int dwBackupNumber);
        /// <summary>
        /// Same raw-buffer rules as GetEnrollPhoto, with Aliasid replacing the int enroll number.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(110)]
        bool GetEnrollPhotoLongID(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid, ref int dwPhotoSize, IntPtr dwEnrollPhoto);
        [DispId(0x6f), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool SetEnrollPhotoLongID(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid, int dwPhotoSize, IntPtr dwEnrollPhoto);
        [DispId(0x70), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool DeleteEnrollPhotoLongID(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x71)]
        bool GetUserProfileLongID(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid, [MarshalAs(UnmanagedType.Struct)] ref object lpszUserProfile);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x72)]
        bool SetUserProfileLongID(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid, [MarshalAs(UnmanagedType.Struct)] ref object lpszUserProfile);
        /// <summary>
        /// Machine number only; the users come back through GetAllUserIDLongID below.
        /// </summary>
        [DispId(0x73), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool ReadAllUserIDLongID(int dwMachineNumber);
        /// <summary>
        /// Compared with GetAllUserID, the enroll number and dwEMachineNumber are replaced by the
        /// single VARIANT Aliasid.
        /// </summary>
        [DispId(0x74), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool GetAllUserIDLongID(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid, ref int dwBackupNumber, ref int dwMachinePrivilege, ref int dwEnable);
        /// <summary>
        /// Takes the machine number and an isnew int; its meaning is not defined by this interface.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x75)]
        bool ReadGLogDataLongID(int dwMachineNumber, int isnew);
        /// <summary>
        /// Unlike GetGeneralLogDataWithSecond, there is no dwTMachineNumber or dwEMachineNumber;
        /// the VARIANT Aliasid stands in for the enroll number.
        /// </summary>
        [DispId(0x76), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool GetGLogDataLongID(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid, ref int dwVerifyMode, ref int dwInout, ref int dwEvent, ref int dwYear, ref int dwMonth, ref int dwDay, ref int dwHour, ref int dwMinute, ref int dwSecond);
        /// <summary>
        /// AddUserAuto below has an identical parameter list; only the DispId tells them apart.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x77)]
        bool AddUser(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid, int dwBackupNumber, int dwMachinePrivilege, [MarshalAs(UnmanagedType.Struct)] ref object lpszUserName);
        [DispId(120), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool GetEnrollPhotoCSLongID(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid, ref int dwPhotoSize, IntPtr dwEnrollPhoto);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x79)]
        bool SetEnrollPhotoCSLongID(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid, int dwPhotoSize, IntPtr dwEnrollPhoto);
        /// <summary>
        /// Like GetUserCtrl, but adds dwVerifyMode, and the start and end each carry hour and
        /// minute as well as the date.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x7a)]
        bool GetUserCtrlAI(int dwMachineNumber, int dwEnrollNumber, ref int dwWeekTimeID, ref int dwGroupID, ref int dwVerifyMode, ref int nSyear, ref int nSmonth, ref int nSday, ref int nSHour, ref int nSMinute, ref int nEyear, ref int nEmonth, ref int nEday, ref int nEHour, ref int nEMinute);
        /// <summary>
        /// Fifteen ints by value keyed by machine and enroll number; arguments bind by position, so
        /// the order must follow this declaration.
        /// </summary>
        [DispId(0x7b), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool SetUserCtrlAI(int dwMachineNumber, int dwEnrollNumber, int dwWeekTimeID, int dwGroupID, int dwVerifyMode, int nSyear, int nSmonth, int nSHour, int nSMinute, int nSday, int nEyear, int nEmonth, int nEday, int nEHour, int nEMinute);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x7c)]
        bool AddUserAuto(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid, int dwBackupNumber, int dwMachinePrivilege, [MarshalAs(UnmanagedType.Struct)] ref object lpszUserName);
        /// <summary>
        /// Returns both an int through dwValue and a VARIANT through lpszValue for the dwInfo
        /// selector.
        /// </summary>
        [DispId(0x7d), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool GetDeviceInfoEx(int dwMachineNumber, int dwInfo, ref int dwValue, [MarshalAs(UnmanagedType.Struct)] ref object lpszValue);
        /// <summary>
        /// dwValue goes in by value, while lpszValue stays a ref VARIANT that the callee can
        /// rewrite.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x7e)]
        bool SetDeviceInfoEx(int dwMachineNumber, int dwInfo, int dwValue, [MarshalAs(UnmanagedType.Struct)] ref object lpszValue);
        /// <summary>
        /// The start and end dates are single ints; their encoding is not defined by this
        /// interface. ReadGLogDataLongIDByDateRange below takes the same three ints.
        /// </summary>
        [DispId(0x7f), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool ReadGLogDataByDateRange(int dwMachineNumber, int dwStartDate, int dwEndDate);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x80)]
        bool ReadGLogDataLongIDByDateRange(int dwMachineNumber, int dwStartDate, int dwEndDate);
        /// <summary>
        /// Aliasid key plus the same int-typed bFlag used by EnableUser.
        /// </summary>
        [DispId(0x81), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool EnableUserLongID(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid, int bFlag);
        [DispId(130), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool ModifyPrivilegeLongID(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid, int dwMachinePrivilege);
        /// <summary>
        /// Unlike GetEnrollData, dwBackupNumber is by value and the one VARIANT Aliasid replaces
        /// dwEnrollNumber and dwEMachineNumber.
        /// </summary>
        [DispId(0x83), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool GetEnrollDataLongID(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid, int dwBackupNumber, ref int dwMachinePrivilege, [MarshalAs(UnmanagedType.Struct)] ref object dwEnrollData, ref int dwPassWord);
        /// <summary>
        /// Setter counterpart with privilege and password by value; Aliasid and dwEnrollData remain
        /// ref VARIANTs.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x84)]
        bool SetEnrollDataLongID(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid, int dwBackupNumber, int dwMachinePrivilege, [MarshalAs(UnmanagedType.Struct)] ref object dwEnrollData, int dwPassWord);
        /// <summary>
        /// The only member with a negative dispatch id; it takes no arguments and returns void.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(-552)]
        void AboutBox();
    }
}
