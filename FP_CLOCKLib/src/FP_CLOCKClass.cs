/*
 * Wraps a registered COM control so that managed code can call it. Most of its methods take a
 * dwMachineNumber and return a bool. FP_CLOCKClass has no managed bodies: the runtime forwards
 * each extern method to the COM object behind the instance. Results come back through the return
 * value or through ref ints, VARIANTs, BSTRs, or raw buffers the caller supplies. Many features
 * come as a Read method that takes only a machine number, next to a Get method that hands back one
 * record's fields through refs. Events go the other way, from the control's source interface to
 * .NET handlers.
 */
namespace FP_CLOCKLib
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Because of ComImport and this Guid, new FP_CLOCKClass() asks COM for the class registered
    /// under that identifier, so construction throws a COMException if the control is not
    /// registered. The ComSourceInterfaces string is a null-separated list ended by a doubled null,
    /// and it names _DFP_CLOCKEvents as the event interface. FCanCreate and FControl mark the type
    /// as creatable and as a control. ClassInterfaceType.None means no class interface is
    /// generated, so callers reach the object only through the interfaces it implements.
    /// </summary>
    [ComImport, Guid("87733EE1-D095-442B-A200-6DE90C5C8318"), ComSourceInterfaces("FP_CLOCKLib._DFP_CLOCKEvents\0\0")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FControl), ClassInterface(ClassInterfaceType.None)]
    public class FP_CLOCKClass : _DFP_CLOCK, FP_CLOCK, _DFP_CLOCKEvents_Event
    {
        /// <summary>
        /// Every method in this class is extern with InternalCall, so there is no managed body and
        /// the runtime routes each call to the COM object. PreserveSig hands the control's own
        /// return value straight back instead of turning an HRESULT into an exception, so a false
        /// result is the signal to check. Privilege, data and password come back through ref. C#
        /// requires ref arguments to be assigned before the call, and those starting values are
        /// also passed into the control.
        /// </summary>
        [DispId(4), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetEnrollData(int dwMachineNumber, int dwEnrollNumber, int dwEMachineNumber, int dwBackupNumber, ref int dwMachinePrivilege, [MarshalAs(UnmanagedType.Struct)] ref object dwEnrollData, ref int dwPassWord);
        /// <summary>
        /// This mirrors GetEnrollData, except that privilege and password go in by value.
        /// dwEnrollData is still a ref VARIANT, so whatever the control leaves in it is visible to
        /// the caller afterwards.
        /// </summary>
        [DispId(5), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SetEnrollData(int dwMachineNumber, int dwEnrollNumber, int dwEMachineNumber, int dwBackupNumber, int dwMachinePrivilege, [MarshalAs(UnmanagedType.Struct)] ref object dwEnrollData, int dwPassWord);
        /// <summary>
        /// Identifies the record by the same four values, in the same order, that GetEnrollData and
        /// SetEnrollData take: machine, enroll number, dwEMachineNumber and backup number.
        /// </summary>
        [DispId(6), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool DeleteEnrollData(int dwMachineNumber, int dwEnrollNumber, int dwEMachineNumber, int dwBackupNumber);
        /// <summary>
        /// Returns no record data itself. The fields of a super-log record come back only through
        /// the ref parameters of GetSuperLogData, one record per call.
        /// </summary>
        [DispId(7), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool ReadSuperLogData(int dwMachineNumber);
        /// <summary>
        /// Fills twelve ref ints: two enroll/machine pairs (prefixed S and G), dwManipulation, the
        /// backup number, and a time split into year, month, day, hour and minute. There is no
        /// seconds field.
        /// </summary>
        [DispId(8), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetSuperLogData(int dwMachineNumber, ref int dwTMachineNumber, ref int dwSEnrollNumber, ref int dwSMachineNumber, ref int dwGEnrollNumber, ref int dwGMachineNumber, ref int dwManipulation, ref int dwBackupNumber, ref int dwYear, ref int dwMonth, ref int dwDay, ref int dwHour, ref int dwMinute);
        /// <summary>
        /// Pairs with GetGeneralLogData in the same way that ReadSuperLogData pairs with
        /// GetSuperLogData. The All, WithTemp, LongID and ByDateRange readers further down have Get
        /// methods that return wider records.
        /// </summary>
        [DispId(9), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool ReadGeneralLogData(int dwMachineNumber);
        /// <summary>
        /// Returns nine ref ints: terminal machine, enroll number, dwEMachineNumber, verify mode,
        /// and a time from year to minute. GetGeneralLogDataWithSecond inserts dwInout and dwEvent
        /// after dwVerifyMode and appends dwSecond. Because arguments are positional, switching to
        /// that variant shifts every later argument.
        /// </summary>
        [DispId(10), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetGeneralLogData(int dwMachineNumber, ref int dwTMachineNumber, ref int dwEnrollNumber, ref int dwEMachineNumber, ref int dwVerifyMode, ref int dwYear, ref int dwMonth, ref int dwDay, ref int dwHour, ref int dwMinute);
        /// <summary>
        /// Has the same signature as ReadSuperLogData. GetAllSLogData uses the same twelve-ref
        /// layout as GetSuperLogData, so code that reads one kind of record can read the other by
        /// swapping the pair of calls.
        /// </summary>
        [DispId(11), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool ReadAllSLogData(int dwMachineNumber);
        [DispId(12), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetAllSLogData(int dwMachineNumber, ref int dwTMachineNumber, ref int dwSEnrollNumber, ref int dwSMachineNumber, ref int dwGEnrollNumber, ref int dwGMachineNumber, ref int dwManipulation, ref int dwBackupNumber, ref int dwYear, ref int dwMonth, ref int dwDay, ref int dwHour, ref int dwMinute);
        /// <summary>
        /// Matches ReadGeneralLogData. GetAllGLogData returns the same nine-ref layout as
        /// GetGeneralLogData.
        /// </summary>
        [DispId(13), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool ReadAllGLogData(int dwMachineNumber);
        [DispId(14), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetAllGLogData(int dwMachineNumber, ref int dwTMachineNumber, ref int dwEnrollNumber, ref int dwEMachineNumber, ref int dwVerifyMode, ref int dwYear, ref int dwMonth, ref int dwDay, ref int dwHour, ref int dwMinute);
        /// <summary>
        /// dwStatus selects which value to query and the answer arrives in dwValue. This class
        /// defines no selector codes. GetDeviceInfo has the same shape, and SetDeviceInfo takes a
        /// selector with the value passed in.
        /// </summary>
        [DispId(15), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetDeviceStatus(int dwMachineNumber, int dwStatus, ref int dwValue);
        [DispId(16), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetDeviceInfo(int dwMachineNumber, int dwInfo, ref int dwValue);
        [DispId(17), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SetDeviceInfo(int dwMachineNumber, int dwInfo, int dwValue);
        /// <summary>
        /// bFlag is an int rather than a bool, so the flag crosses as a 32-bit integer. EnableUser
        /// takes the same kind of flag plus the four identifying values used by the enrollment
        /// methods.
        /// </summary>
        [DispId(18), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool EnableDevice(int dwMachineNumber, int bFlag);
        [DispId(19), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool EnableUser(int dwMachineNumber, int dwEnrollNumber, int dwEMachineNumber, int dwBackupNumber, int bFlag);
        /// <summary>
        /// Takes no time arguments, so the caller does not supply the value written. GetDeviceTime
        /// returns the time as separate ints, including dwDayOfWeek, with no seconds field.
        /// </summary>
        [DispId(20), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SetDeviceTime(int dwMachineNumber);
        [DispId(21), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetDeviceTime(int dwMachineNumber, ref int dwYear, ref int dwMonth, ref int dwDay, ref int dwHour, ref int dwMinute, ref int dwDayOfWeek);
        /// <summary>
        /// Takes no machine number, unlike PowerOffDevice, which addresses one machine.
        /// </summary>
        [DispId(22), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool PowerOnAllDevice();
        [DispId(23), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool PowerOffDevice(int dwMachineNumber);
        [DispId(24), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool ModifyPrivilege(int dwMachineNumber, int dwEnrollNumber, int dwEMachineNumber, int dwBackupNumber, int dwMachinePrivilege);
        [DispId(25), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool ReadAllUserID(int dwMachineNumber);
        [DispId(26), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetAllUserID(int dwMachineNumber, ref int dwEnrollNumber, ref int dwEMachineNumber, ref int dwBackupNumber, ref int dwMachinePrivilege, ref int dwEnable);
        /// <summary>
        /// A ref BStr lets the control return a newly allocated string. The marshaller converts it
        /// to a .NET string, frees the native copy and replaces the caller's reference.
        /// GetProductCode and GetMacCode return text the same way.
        /// </summary>
        [DispId(27), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetSerialNumber(int dwMachineNumber, [MarshalAs(UnmanagedType.BStr)] ref string lpszSerialNumber);
        [DispId(28), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool ClearKeeperData(int dwMachineNumber);
        /// <summary>
        /// The bool and the code are separate results: the return says whether this query itself
        /// worked, and the code arrives in dwErrorCode. This class gives no meaning for any code
        /// value.
        /// </summary>
        [DispId(29), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetLastError(ref int dwErrorCode);
        /// <summary>
        /// The only member here that returns an int. PreserveSig hands the value back directly,
        /// with no separate success flag.
        /// </summary>
        [DispId(30), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int GetBackupNumber(int dwMachineNumber);
        [DispId(31), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetProductCode(int dwMachineNumber, [MarshalAs(UnmanagedType.BStr)] ref string lpszProductCode);
        /// <summary>
        /// EmptyEnrollData, EmptyGeneralLogData and EmptySuperLogData take no record identifiers,
        /// so the caller cannot narrow what they clear beyond choosing the machine.
        /// </summary>
        [DispId(32), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool EmptyEnrollData(int dwMachineNumber);
        [DispId(33), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool EmptyGeneralLogData(int dwMachineNumber);
        [DispId(34), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool EmptySuperLogData(int dwMachineNumber);
        /// <summary>
        /// DeviceKind comes before the machine number here, unlike most methods. The name returns
        /// as a VARIANT (object marshalled as Struct), so check its runtime type before casting.
        /// GetUserNameWithString takes the same arguments but returns a string directly.
        /// </summary>
        [DispId(35), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetUserName(int DeviceKind, int dwMachineNumber, int dwEnrollNumber, int dwEMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object lpszUserName);
        [DispId(36), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SetUserName(int DeviceKind, int dwMachineNumber, int dwEnrollNumber, int dwEMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object lpszUserName);
        [DispId(37), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetCompanyName(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object dwCompanyName);
        /// <summary>
        /// Takes a vKind argument that GetCompanyName lacks, so the getter and setter parameter
        /// lists do not line up one-to-one.
        /// </summary>
        [DispId(38), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SetCompanyName(int dwMachineNumber, int vKind, [MarshalAs(UnmanagedType.Struct)] ref object dwCompanyName);
        [DispId(39), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetDoorStatus(int dwMachineNumber, ref int dwValue);
        [DispId(40), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SetDoorStatus(int dwMachineNumber, int dwValue);
        /// <summary>
        /// The IntPtr is passed as a bare address, as with every IntPtr parameter in this class.
        /// The marshaller neither allocates, copies nor checks size, so the caller must provide
        /// memory large enough for what the control writes and keep it alive until the call
        /// returns, for example memory from Marshal.AllocHGlobal or a pinned array. dwValue returns
        /// separately through ref.
        /// </summary>
        [DispId(41), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetBellTime(int dwMachineNumber, ref int dwValue, IntPtr dwBellInfo);
        /// <summary>
        /// The buffer here is an input the control reads, so the same sizing and lifetime rules
        /// apply. The Turkey variants use identical shapes under other dispatch IDs.
        /// </summary>
        [DispId(42), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SetBellTime(int dwMachineNumber, int dwValue, IntPtr dwBellInfo);
        /// <summary>
        /// Takes no machine number. The address is a ref BSTR, so the control may replace the
        /// caller's string, while the port and password go in as plain ints.
        /// </summary>
        [DispId(43), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SetIPAddress([MarshalAs(UnmanagedType.BStr)] ref string lpszIPAddress, int dwPortNumber, int dwPassWord);
        /// <summary>
        /// OpenCommPort returns a bool but CloseCommPort returns nothing, so closing gives the
        /// caller no success indication.
        /// </summary>
        [DispId(44), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool OpenCommPort(int dwMachineNumber);
        [DispId(45), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void CloseCommPort();
        [DispId(46), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void ConvertPassword(int dwSrcPSW, int dwDestPSW, int dwLength);
        /// <summary>
        /// No machine number is passed, so this call does not address any particular machine.
        /// </summary>
        [DispId(47), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool IsAllow(int dwPrivilege, int dwWhich);
        [DispId(48), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetModel(int dwMachineNumber, ref int dwdeviceKind, ref int dwDeviceVer);
        /// <summary>
        /// Void and argument-free. SetUsbEnrollData and GetUsbEnrollData also take no machine
        /// number, and each carries enroll number, backup number, privilege, data, password and
        /// user name together in one call.
        /// </summary>
        [DispId(50), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void UsbEnrollDataStart();
        [DispId(51), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SetUsbEnrollData(int dwEnrollNumber, int dwBackupNumber, int dwMachinePrivilege, [MarshalAs(UnmanagedType.Struct)] ref object dwEnrollData, int dwPassWord, [MarshalAs(UnmanagedType.Struct)] ref object lpszUserName);
        /// <summary>
        /// Every parameter is ref, so the enroll number is an output here along with the rest. In
        /// GetEnrollData, by contrast, the enroll number is an input.
        /// </summary>
        [DispId(52), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetUsbEnrollData(ref int dwEnrollNumber, ref int dwBackupNumber, ref int dwMachinePrivilege, [MarshalAs(UnmanagedType.Struct)] ref object dwEnrollData, ref int dwPassWord, [MarshalAs(UnmanagedType.Struct)] ref object lpszUserName);
        /// <summary>
        /// LPWStr passes the path as a null-terminated UTF-16 pointer that is valid only for the
        /// call. Unlike the BStr parameters it is not ref, so nothing comes back through it.
        /// EnrollDataReadFromFile, USBReadGeneralLogData, USBReadSuperLogData and SetFlashBMP pass
        /// file names the same way.
        /// </summary>
        [DispId(53), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool EnrollDataSaveTOFile([MarshalAs(UnmanagedType.LPWStr)] string LPSZFileName);
        [DispId(54), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool EnrollDataReadFromFile([MarshalAs(UnmanagedType.LPWStr)] string LPSZFileName);
        [DispId(55), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool BenumbAllManager(int dwMachineNumber);
        /// <summary>
        /// Returns a week time ID, a group ID, and start and end dates as separate year, month and
        /// day ints. GetUserCtrlEx widens this to four week time IDs. GetUserCtrlAI adds a verify
        /// mode plus start and end hour and minute.
        /// </summary>
        [DispId(56), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetUserCtrl(int dwMachineNumber, int dwEnrollNumber, ref int dwWeekTimeID, ref int dwGroupID, ref int nSyear, ref int nSmonth, ref int nSday, ref int nEyear, ref int nEmonth, ref int nEday);
        /// <summary>
        /// Takes the same fields as GetUserCtrl, passed by value in the same order. DeleteUserCtrl
        /// acts on a machine and enroll number alone, and ClearUserCtrl takes only the machine
        /// number.
        /// </summary>
        [DispId(57), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SetUserCtrl(int dwMachineNumber, int dwEnrollNumber, int dwWeekTimeID, int dwGroupID, int nSyear, int nSmonth, int nSday, int nEyear, int nEmonth, int nEday);
        [DispId(58), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool DeleteUserCtrl(int dwMachineNumber, int dwEnrollNumber);
        [DispId(59), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool ClearUserCtrl(int dwMachineNumber);
        /// <summary>
        /// dwIndex picks the entry, and the data goes through the caller-owned buffer at dwTimeInfo
        /// under the same rules as the GetBellTime pointer. The Set and DayPassTime members share
        /// this shape.
        /// </summary>
        [DispId(60), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetWeekPassTime(int dwMachineNumber, int dwIndex, IntPtr dwTimeInfo);
        [DispId(61), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SetWeekPassTime(int dwMachineNumber, int dwIndex, IntPtr dwTimeInfo);
        [DispId(62), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetDayPassTime(int dwMachineNumber, int dwIndex, IntPtr dwTimeInfo);
        [DispId(63), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SetDayPassTime(int dwMachineNumber, int dwIndex, IntPtr dwTimeInfo);
        /// <summary>
        /// Indexed like the pass-time calls, but the group comes back as a single ref int instead
        /// of through a buffer.
        /// </summary>
        [DispId(64), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetLockGroup(int dwMachineNumber, int dwIndex, ref int dwGroup);
        [DispId(65), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SetLockGroup(int dwMachineNumber, int dwIndex, int dwGroup);
        /// <summary>
        /// Takes a port and a timeout with no machine number. SetTCPTimeout takes a timeout on its
        /// own.
        /// </summary>
        [DispId(66), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SetServerPortandtick(int dwPortNumber, int Timeout);
        [DispId(67), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool USBReadGeneralLogData([MarshalAs(UnmanagedType.LPWStr)] string LPSZFileName);
        [DispId(68), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool USBReadSuperLogData([MarshalAs(UnmanagedType.LPWStr)] string LPSZFileName);
        /// <summary>
        /// The name is a ref BSTR even on this setter, so the control can hand a different string
        /// back through it. GetInoutchar reads by the same index.
        /// </summary>
        [DispId(69), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SetInoutchar(int dwMachineNumber, int index, [MarshalAs(UnmanagedType.BStr)] ref string dwInOoutName);
        [DispId(70), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetInoutchar(int dwMachineNumber, int index, [MarshalAs(UnmanagedType.BStr)] ref string dwInOoutName);
        [DispId(71), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetGeneralLogDataWithSecond(int dwMachineNumber, ref int dwTMachineNumber, ref int dwEnrollNumber, ref int dwEMachineNumber, ref int dwVerifyMode, ref int dwInout, ref int dwEvent, ref int dwYear, ref int dwMonth, ref int dwDay, ref int dwHour, ref int dwMinute, ref int dwSecond);
        /// <summary>
        /// Has exactly the parameter layout of GetGeneralLogDataWithSecond: twelve ref ints after
        /// the machine number.
        /// </summary>
        [DispId(72), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetAllGLogDataWithSecond(int dwMachineNumber, ref int dwTMachineNumber, ref int dwEnrollNumber, ref int dwEMachineNumber, ref int dwVerifyMode, ref int dwInout, ref int dwEvent, ref int dwYear, ref int dwMonth, ref int dwDay, ref int dwHour, ref int dwMinute, ref int dwSecond);
        /// <summary>
        /// Unlike SetDoorStatus, takes a door argument. Both pass their values by value and return
        /// only a bool.
        /// </summary>
        [DispId(73), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool OpendoorEx(int dwMachineNumber, int door);
        [DispId(74), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetUserCtrlEx(int dwMachineNumber, int dwEnrollNumber, ref int dwWeekTimeID, ref int dwWeekTimeID2, ref int dwWeekTimeID3, ref int dwWeekTimeID4, ref int dwGroupID, ref int nSyear, ref int nSmonth, ref int nSday, ref int nEyear, ref int nEmonth, ref int nEday);
        [DispId(75), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SetUserCtrlEx(int dwMachineNumber, int dwEnrollNumber, int dwWeekTimeID, int dwWeekTimeID2, int dwWeekTimeID3, int dwWeekTimeID4, int dwGroupID, int nSyear, int nSmonth, int nSday, int nEyear, int nEmonth, int nEday);
        [DispId(76), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetMacCode(int dwMachineNumber, [MarshalAs(UnmanagedType.BStr)] ref string lpszMacCode);
        /// <summary>
        /// Has the same signature as GetUserName, and only the dispatch ID differs. The caller
        /// chooses between them by which method it calls, not by any argument.
        /// </summary>
        [DispId(77), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetUserNameUTF8(int DeviceKind, int dwMachineNumber, int dwEnrollNumber, int dwEMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object lpszUserName);
        [DispId(78), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SetUserNameUTF8(int DeviceKind, int dwMachineNumber, int dwEnrollNumber, int dwEMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object lpszUserName);
        [DispId(79), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetBellTimeTurkey(int dwMachineNumber, ref int dwValue, IntPtr dwBellInfo);
        [DispId(80), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SetBellTimeTurkey(int dwMachineNumber, int dwValue, IntPtr dwBellInfo);
        /// <summary>
        /// Matches GetEnrollData except that the enrollment data is a ref BSTR instead of a
        /// VARIANT, so no object needs unpacking on the managed side. The other WithString members
        /// make the same swap for their data or user-name parameters.
        /// </summary>
        [DispId(81), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetEnrollDataWithString(int dwMachineNumber, int dwEnrollNumber, int dwEMachineNumber, int dwBackupNumber, ref int dwMachinePrivilege, [MarshalAs(UnmanagedType.BStr)] ref string dwEnrollData, ref int dwPassWord);
        [DispId(82), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SetEnrollDataWithString(int dwMachineNumber, int dwEnrollNumber, int dwEMachineNumber, int dwBackupNumber, int dwMachinePrivilege, [MarshalAs(UnmanagedType.BStr)] ref string dwEnrollData, int dwPassWord);
        [DispId(83), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SetUsbEnrollDataWithString(int dwEnrollNumber, int dwBackupNumber, int dwMachinePrivilege, [MarshalAs(UnmanagedType.BStr)] ref string dwEnrollData, int dwPassWord, [MarshalAs(UnmanagedType.BStr)] ref string lpszUserName);
        [DispId(84), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetUsbEnrollDataWithString(ref int dwEnrollNumber, ref int dwBackupNumber, ref int dwMachinePrivilege, [MarshalAs(UnmanagedType.BStr)] ref string dwEnrollData, ref int dwPassWord, [MarshalAs(UnmanagedType.BStr)] ref string lpszUserName);
        [DispId(85), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetUserNameWithString(int DeviceKind, int dwMachineNumber, int dwEnrollNumber, int dwEMachineNumber, [MarshalAs(UnmanagedType.BStr)] ref string lpszUserName);
        [DispId(86), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SetUserNameWithString(int DeviceKind, int dwMachineNumber, int dwEnrollNumber, int dwEMachineNumber, [MarshalAs(UnmanagedType.BStr)] ref string lpszUserName);
        [DispId(87), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SetTCPTimeout(int dwTimeout);
        [DispId(88), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SetFlashBMP([MarshalAs(UnmanagedType.LPWStr)] string LPSZFileName, int index);
        /// <summary>
        /// The name travels as a ref VARIANT while day, shift and zone are ref ints. SetHoliday
        /// takes those ints by value but still takes the name by ref. DeleteHoliday needs only the
        /// index, and CleanHoliday only the machine number.
        /// </summary>
        [DispId(89), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetHoliday(int dwMachineNumber, int dwIndex, [MarshalAs(UnmanagedType.Struct)] ref object dwHolidayName, ref int nSday, ref int nEday, ref int nShift, ref int nDayzone);
        [DispId(90), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SetHoliday(int dwMachineNumber, int dwIndex, [MarshalAs(UnmanagedType.Struct)] ref object dwHolidayName, int nSday, int nEday, int nShift, int nDayzone);
        [DispId(91), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool DeleteHoliday(int dwMachineNumber, int dwIndex);
        [DispId(92), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool CleanHoliday(int dwMachineNumber);
        /// <summary>
        /// Pairs with GetGeneralLogDataWithTemp, whose layout equals the WithSecond variant with
        /// dwTemp appended last.
        /// </summary>
        [DispId(93), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool ReadGeneralLogDataWithTemp(int dwMachineNumber);
        [DispId(94), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool ReadAllGLogDataWithTemp(int dwMachineNumber);
        [DispId(95), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetGeneralLogDataWithTemp(int dwMachineNumber, ref int dwTMachineNumber, ref int dwEnrollNumber, ref int dwEMachineNumber, ref int dwVerifyMode, ref int dwInout, ref int dwEvent, ref int dwYear, ref int dwMonth, ref int dwDay, ref int dwHour, ref int dwMinute, ref int dwSecond, ref int dwTemp);
        [DispId(96), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetAllGLogDataWithTemp(int dwMachineNumber, ref int dwTMachineNumber, ref int dwEnrollNumber, ref int dwEMachineNumber, ref int dwVerifyMode, ref int dwInout, ref int dwEvent, ref int dwYear, ref int dwMonth, ref int dwDay, ref int dwHour, ref int dwMinute, ref int dwSecond, ref int dwTemp);
        /// <summary>
        /// The size itself is written through a raw pointer rather than a ref int, so dwPhotoSize
        /// must point at caller memory for that value that stays valid during the call.
        /// GetEnrollPhoto then takes the size as a ref int next to a buffer pointer, so a buffer
        /// can be allocated between the two calls.
        /// </summary>
        [DispId(97), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetEnrollPhotoSize(int dwMachineNumber, int dwEnrollNumber, IntPtr dwPhotoSize);
        /// <summary>
        /// Because dwPhotoSize is ref, the caller's value goes in and the control's value comes out
        /// in the same variable. dwEnrollPhoto must point at a buffer the caller owns. The CS and
        /// LongID photo members share this pairing.
        /// </summary>
        [DispId(98), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetEnrollPhoto(int dwMachineNumber, int dwEnrollNumber, ref int dwPhotoSize, IntPtr dwEnrollPhoto);
        [DispId(99), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SetEnrollPhoto(int dwMachineNumber, int dwEnrollNumber, int dwPhotoSize, IntPtr dwEnrollPhoto);
        [DispId(100), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetEnrollPhotoCS(int dwMachineNumber, int dwEnrollNumber, ref int dwPhotoSize, IntPtr dwEnrollPhoto);
        [DispId(101), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SetEnrollPhotoCS(int dwMachineNumber, int dwEnrollNumber, int dwPhotoSize, IntPtr dwEnrollPhoto);
        [DispId(102), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetUserProfile(int DeviceKind, int dwMachineNumber, int dwEnrollNumber, int dwEMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object lpszUserProfile);
        [DispId(103), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SetUserProfile(int DeviceKind, int dwMachineNumber, int dwEnrollNumber, int dwEMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object lpszUserProfile);
        /// <summary>
        /// Aliasid, the name and Card are VARIANTs, and the rest are ref ints. SetUserInfoLongID
        /// takes the same values except FaceFlag, FPFlag and PalmFlag, which appear only on this
        /// getter. Copying a record from Get to Set therefore drops those three.
        /// </summary>
        [DispId(104), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetUserInfoLongID(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid, [MarshalAs(UnmanagedType.Struct)] ref object lpszUserName, ref int Password, [MarshalAs(UnmanagedType.Struct)] ref object Card, ref int FaceFlag, ref int FPFlag, ref int PalmFlag, ref int PostID, ref int Privilege, ref int Enabled, ref int ShiftID, ref int ZoneID, ref int GroupID, ref int UserCtrl, ref int StartTime, ref int EndTime, ref int BirthDay);
        [DispId(105), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SetUserInfoLongID(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid, [MarshalAs(UnmanagedType.Struct)] ref object lpszUserName, int Password, [MarshalAs(UnmanagedType.Struct)] ref object Card, int PostID, int Privilege, int Enabled, int ShiftID, int ZoneID, int GroupID, int UserCtrl, int StartTime, int EndTime, int BirthDay);
        /// <summary>
        /// The LongID members that address a user take Aliasid as a ref VARIANT in place of the int
        /// enroll number and dwEMachineNumber used by the older methods, even when deleting.
        /// </summary>
        [DispId(106), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool DeleteUserInfoLongID(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid);
        [DispId(107), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetFPDataLongID(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid, int dwBackupNumber, [MarshalAs(UnmanagedType.Struct)] ref object dwEnrollData);
        [DispId(108), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SetFPDataLongID(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid, int dwBackupNumber, [MarshalAs(UnmanagedType.Struct)] ref object dwEnrollData);
        [DispId(109), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool DeleteFPDataLongID(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid, int dwBackupNumber);
        [DispId(110), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetEnrollPhotoLongID(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid, ref int dwPhotoSize, IntPtr dwEnrollPhoto);
        [DispId(111), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SetEnrollPhotoLongID(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid, int dwPhotoSize, IntPtr dwEnrollPhoto);
        [DispId(112), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool DeleteEnrollPhotoLongID(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid);
        [DispId(113), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetUserProfileLongID(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid, [MarshalAs(UnmanagedType.Struct)] ref object lpszUserProfile);
        [DispId(114), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SetUserProfileLongID(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid, [MarshalAs(UnmanagedType.Struct)] ref object lpszUserProfile);
        /// <summary>
        /// Pairs by signature with GetAllUserIDLongID. That method returns the ID in Aliasid plus
        /// backup number, privilege and enable flag, whereas GetAllUserID returns the enroll number
        /// and dwEMachineNumber as ints.
        /// </summary>
        [DispId(115), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool ReadAllUserIDLongID(int dwMachineNumber);
        [DispId(116), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetAllUserIDLongID(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid, ref int dwBackupNumber, ref int dwMachinePrivilege, ref int dwEnable);
        /// <summary>
        /// Takes an extra isnew int beside the machine number. GetGLogDataLongID then yields
        /// records with the ID in Aliasid and no terminal or dwEMachineNumber fields, unlike
        /// GetGeneralLogDataWithSecond.
        /// </summary>
        [DispId(117), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool ReadGLogDataLongID(int dwMachineNumber, int isnew);
        [DispId(118), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetGLogDataLongID(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid, ref int dwVerifyMode, ref int dwInout, ref int dwEvent, ref int dwYear, ref int dwMonth, ref int dwDay, ref int dwHour, ref int dwMinute, ref int dwSecond);
        /// <summary>
        /// AddUser and AddUserAuto have identical parameter lists, so the method chosen, not any
        /// argument, decides which runs.
        /// </summary>
        [DispId(119), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool AddUser(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid, int dwBackupNumber, int dwMachinePrivilege, [MarshalAs(UnmanagedType.Struct)] ref object lpszUserName);
        [DispId(120), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetEnrollPhotoCSLongID(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid, ref int dwPhotoSize, IntPtr dwEnrollPhoto);
        [DispId(121), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SetEnrollPhotoCSLongID(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid, int dwPhotoSize, IntPtr dwEnrollPhoto);
        [DispId(122), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetUserCtrlAI(int dwMachineNumber, int dwEnrollNumber, ref int dwWeekTimeID, ref int dwGroupID, ref int dwVerifyMode, ref int nSyear, ref int nSmonth, ref int nSday, ref int nSHour, ref int nSMinute, ref int nEyear, ref int nEmonth, ref int nEday, ref int nEHour, ref int nEMinute);
        [DispId(123), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SetUserCtrlAI(int dwMachineNumber, int dwEnrollNumber, int dwWeekTimeID, int dwGroupID, int dwVerifyMode, int nSyear, int nSmonth, int nSHour, int nSMinute, int nSday, int nEyear, int nEmonth, int nEday, int nEHour, int nEMinute);
        [DispId(124), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool AddUserAuto(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid, int dwBackupNumber, int dwMachinePrivilege, [MarshalAs(UnmanagedType.Struct)] ref object lpszUserName);
        /// <summary>
        /// Extends GetDeviceInfo with a ref VARIANT next to dwValue, so a query can return
        /// non-integer data alongside the int.
        /// </summary>
        [DispId(125), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetDeviceInfoEx(int dwMachineNumber, int dwInfo, ref int dwValue, [MarshalAs(UnmanagedType.Struct)] ref object lpszValue);
        [DispId(126), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SetDeviceInfoEx(int dwMachineNumber, int dwInfo, int dwValue, [MarshalAs(UnmanagedType.Struct)] ref object lpszValue);
        /// <summary>
        /// The start and end dates are each a single int, and this class defines no packing for
        /// them. ReadGLogDataLongIDByDateRange takes the same three arguments.
        /// </summary>
        [DispId(127), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool ReadGLogDataByDateRange(int dwMachineNumber, int dwStartDate, int dwEndDate);
        [DispId(128), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool ReadGLogDataLongIDByDateRange(int dwMachineNumber, int dwStartDate, int dwEndDate);
        [DispId(129), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool EnableUserLongID(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid, int bFlag);
        [DispId(130), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool ModifyPrivilegeLongID(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid, int dwMachinePrivilege);
        /// <summary>
        /// The LongID form of GetEnrollData. Aliasid replaces enroll number and dwEMachineNumber,
        /// the backup number stays an int input, and privilege, data and password come back through
        /// ref.
        /// </summary>
        [DispId(131), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool GetEnrollDataLongID(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid, int dwBackupNumber, ref int dwMachinePrivilege, [MarshalAs(UnmanagedType.Struct)] ref object dwEnrollData, ref int dwPassWord);
        [DispId(132), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SetEnrollDataLongID(int dwMachineNumber, [MarshalAs(UnmanagedType.Struct)] ref object Aliasid, int dwBackupNumber, int dwMachinePrivilege, [MarshalAs(UnmanagedType.Struct)] ref object dwEnrollData, int dwPassWord);
        /// <summary>
        /// Dispatch ID -552 is the standard automation ID reserved for a control's About box. The
        /// method returns nothing.
        /// </summary>
        [DispId(-552), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void AboutBox();
    }
}
