/*
 * Exposes the entry points of the native I87124_VCPP.dll to managed code as static extern methods,
 * with no managed logic in between. Each call marshals its arguments straight to the named entry
 * point and hands back the native uint unchanged, so callers must interpret every result
 * themselves. Most functions take a byte slot number. Those that exchange data use arrays that the
 * caller allocates, with a separate count, so sizing every buffer is the caller's job.
 */
using System;
using System.Runtime.InteropServices;

namespace I87124_CSharp_CE6
{
    /// <summary>
    /// Holds no state. The only value returned other than a uint is the IntPtr from
    /// GetBackplaneHandle, and nothing here stores it or passes it to another call.
    /// </summary>
    public class I87124SDK
    {
        /// <summary>
        /// The library name has no path, so the platform loader's search order picks the DLL. A
        /// missing DLL surfaces as DllNotFoundException and a missing export as
        /// EntryPointNotFoundException, both on the first call.
        /// </summary>
        [DllImport("I87124_VCPP.dll", EntryPoint = "I87124_GetBackplaneHandle")]
        public static extern IntPtr I87124_GetBackplaneHandle();

        /// <summary>
        /// TotalModules is passed by address, so the native side can read and overwrite it.
        /// SlotNoList reaches native code as a bare pointer with no length, so the caller must
        /// allocate it large enough for whatever count the native side writes.
        /// </summary>
        [DllImport("I87124_VCPP.dll", EntryPoint = "I87124_TotalI87124Module")]
        public static extern uint I87124_TotalI87124Module(ref byte TotalModules, [In, Out] byte[] SlotNoList);

        [DllImport("I87124_VCPP.dll", EntryPoint = "I87124_ActiveModule")]
        public static extern uint I87124_ActiveModule();

        [DllImport("I87124_VCPP.dll", EntryPoint = "I87124_CloseModule")]
        public static extern uint I87124_CloseModule();

        [DllImport("I87124_VCPP.dll", EntryPoint = "I87124_GetDLLVersion")]
        public static extern uint I87124_GetDLLVersion();

        [DllImport("I87124_VCPP.dll", EntryPoint = "I87124_GetFirmwareVersion")]
        public static extern uint I87124_GetFirmwareVersion(byte cSlot);

        [DllImport("I87124_VCPP.dll", EntryPoint = "I87124_ResetFirmware")]
        public static extern uint I87124_ResetFirmware(byte cSlot);

        [DllImport("I87124_VCPP.dll", EntryPoint = "I87124_GetMasterMACID")]
        public static extern uint I87124_GetMasterMACID(byte cSlot);

        [DllImport("I87124_VCPP.dll", EntryPoint = "I87124_SetMasterMACID")]
        public static extern uint I87124_SetMasterMACID(byte cSlot, byte MasterMACID);

        [DllImport("I87124_VCPP.dll", EntryPoint = "I87124_GetBaudRate")]
        public static extern uint I87124_GetBaudRate(byte cSlot);

        [DllImport("I87124_VCPP.dll", EntryPoint = "I87124_SetBaudRate")]
        public static extern uint I87124_SetBaudRate(byte cSlot, byte BaudRate);

        [DllImport("I87124_VCPP.dll", EntryPoint = "I87124_GetMasterStatus")]
        public static extern uint I87124_GetMasterStatus(byte cSlot);

        [DllImport("I87124_VCPP.dll", EntryPoint = "I87124_GetSlaveStatus")]
        public static extern uint I87124_GetSlaveStatus(byte cSlot, byte DesMACID);

        [DllImport("I87124_VCPP.dll", EntryPoint = "I87124_StartDevice")]
        public static extern uint I87124_StartDevice(byte cSlot, byte DesMACID);

        [DllImport("I87124_VCPP.dll", EntryPoint = "I87124_StopDevice")]
        public static extern uint I87124_StopDevice(byte cSlot, byte DesMACID);

        [DllImport("I87124_VCPP.dll", EntryPoint = "I87124_StartAllDevice")]
        public static extern uint I87124_StartAllDevice(byte cSlot);

        [DllImport("I87124_VCPP.dll", EntryPoint = "I87124_StopAllDevice")]
        public static extern uint I87124_StopAllDevice(byte cSlot);

        /// <summary>
        /// ushort and byte parameters marshal as 16-bit and 8-bit unsigned values, so a value
        /// outside those ranges must be rejected or truncated by the caller before the call.
        /// </summary>
        [DllImport("I87124_VCPP.dll", EntryPoint = "I87124_AddDevice")]
        public static extern uint I87124_AddDevice(byte cSlot, byte DesMACID, ushort Explicit_EPR);

        [DllImport("I87124_VCPP.dll", EntryPoint = "I87124_RemoveDevice")]
        public static extern uint I87124_RemoveDevice(byte cSlot, byte DesMACID);

        /// <summary>
        /// Every argument here is passed by value, so nothing comes back to the caller except the
        /// uint result.
        /// </summary>
        [DllImport("I87124_VCPP.dll", EntryPoint = "I87124_AddIOConnection")]
        public static extern uint I87124_AddIOConnection(byte cSlot, byte DesMACID, byte ConType,
                                                         ushort DeviceInputLen, ushort DeviceOutputLen, ushort EPR);

        [DllImport("I87124_VCPP.dll", EntryPoint = "I87124_RemoveIOConnection")]
        public static extern uint I87124_RemoveIOConnection(byte cSlot, byte DesMACID, byte ConType);

        [DllImport("I87124_VCPP.dll", EntryPoint = "I87124_GetAttribute")]
        public static extern uint I87124_GetAttribute(byte cSlot, byte DesMACID, byte ClassID, byte InstanceID, byte AttributeID);

        [DllImport("I87124_VCPP.dll", EntryPoint = "I87124_IsGetAttributeOK")]
        public static extern uint I87124_IsGetAttributeOK(byte cSlot, byte DesMACID);

        /// <summary>
        /// DataLen travels by reference: the value set before the call is visible to the native
        /// code, and any value it writes back replaces it. DATA carries no length of its own, so it
        /// must hold at least as many bytes as the native side may write.
        /// </summary>
        [DllImport("I87124_VCPP.dll", EntryPoint = "I87124_GetAttributeValue")]
        public static extern uint I87124_GetAttributeValue(byte cSlot, byte DesMACID, ref ushort DataLen, [In, Out] byte[] DATA);

        /// <summary>
        /// DATA is marked [In, Out] even though it carries outgoing data. Any changes the native
        /// code makes to the buffer therefore show up in the caller's array after the call.
        /// </summary>
        [DllImport("I87124_VCPP.dll", EntryPoint = "I87124_SetAttribute")]
        public static extern uint I87124_SetAttribute(byte cSlot, byte DesMACID, byte ClassID, byte InstanceID,
                                                      byte AttributeID, ushort DataLen, [In, Out] byte[] DATA);

        [DllImport("I87124_VCPP.dll", EntryPoint = "I87124_IsSetAttributeOK")]
        public static extern uint I87124_IsSetAttributeOK(byte cSlot, byte DesMACID);

        [DllImport("I87124_VCPP.dll", EntryPoint = "I87124_ClearAllConfig")]
        public static extern uint I87124_ClearAllConfig(byte cSlot);

        [DllImport("I87124_VCPP.dll", EntryPoint = "I87124_SearchAllDevices")]
        public static extern uint I87124_SearchAllDevices(byte cSlot);

        /// <summary>
        /// ListCount is the only size the native side receives for DesMACIDList, so it must not
        /// exceed the array's length.
        /// </summary>
        [DllImport("I87124_VCPP.dll", EntryPoint = "I87124_SearchSpecificDevice")]
        public static extern uint I87124_SearchSpecificDevice(byte cSlot, ushort ListCount, [In, Out] byte[] DesMACIDList);

        [DllImport("I87124_VCPP.dll", EntryPoint = "I87124_IsSearchOK")]
        public static extern uint I87124_IsSearchOK(byte cSlot);

        /// <summary>
        /// The four arrays are parallel outputs indexed together, and TotalDevices comes back
        /// through its reference. All four arrays must be sized for the largest count the caller
        /// expects.
        /// </summary>
        [DllImport("I87124_VCPP.dll", EntryPoint = "I87124_GetSearchedDevices")]
        public static extern uint I87124_GetSearchedDevices(byte cSlot, ref ushort TotalDevices,
                                                            [In, Out] byte[] DesMACID, [In, Out] byte[] Type,
                                                            [In, Out] ushort[] DeviceInputLen,
                                                            [In, Out] ushort[] DeviceOutputLen);

        /// <summary>
        /// ListCount is by reference and the four lists are parallel buffers. Each list must have
        /// room for as many entries as ListCount can reach.
        /// </summary>
        [DllImport("I87124_VCPP.dll", EntryPoint = "I87124_GetDeviceInfoFromScanList")]
        public static extern uint I87124_GetDeviceInfoFromScanList(byte cSlot, byte DesMACID, ref ushort ListCount,
                                                                   [In, Out] byte[] ConnectionTypeList,
                                                                   [In, Out] ushort[] InputDataLenList,
                                                                   [In, Out] ushort[] OutputDataLenList,
                                                                   [In, Out] ushort[] EPRList);

        /// <summary>
        /// Same shape as GetSearchedDevices, with five parallel buffers and a count returned by
        /// reference. An entry at index i in one list belongs with index i in the others.
        /// </summary>
        [DllImport("I87124_VCPP.dll", EntryPoint = "I87124_GetScanList")]
        public static extern uint I87124_GetScanList(byte cSlot, ref ushort TotalDevices, [In, Out] byte[] DesMACIDList,
                                              [In, Out] byte[] ConnectionTypeList, [In, Out] ushort[] InputDataLenList,
                                              [In, Out] ushort[] OutputDataLenList, [In, Out] ushort[] EPR_List);

        /// <summary>
        /// The count here is passed by value and the five lists are inputs laid out in parallel.
        /// Each array needs at least ListCount elements, or the native side reads past its end.
        /// </summary>
        [DllImport("I87124_VCPP.dll", EntryPoint = "I87124_ImportEEPROM")]
        public static extern uint I87124_ImportEEPROM(byte cSlot, ushort ListCount, [In, Out] byte[] DesMACIDList,
                                               [In, Out] byte[] ConnectionTypeList, [In, Out] ushort[] InputDataLenList,
                                               [In, Out] ushort[] OutputDataLenList, [In, Out] ushort[] EPR_List);

        /// <summary>
        /// IOLen is by reference, so any length the native side stores is visible after the call.
        /// IODATA must be at least as long as the largest length that can come back.
        /// </summary>
        [DllImport("I87124_VCPP.dll", EntryPoint = "I87124_ReadInputData")]
        public static extern uint I87124_ReadInputData(byte cSlot, byte DesMACID, byte ConType, ref ushort IOLen,
                                                [In, Out] byte[] IODATA);

        /// <summary>
        /// Unlike ReadInputData, IOLen is passed by value here, so the caller fixes the length and
        /// no new length is returned. IODATA needs at least IOLen bytes.
        /// </summary>
        [DllImport("I87124_VCPP.dll", EntryPoint = "I87124_WriteOutputData")]
        public static extern uint I87124_WriteOutputData(byte cSlot, byte DesMACID, byte ConType, ushort IOLen,
                                                  [In, Out] byte[] IODATA);

        /// <summary>
        /// DataLen by value gives the native side the only length it has for DATA.
        /// </summary>
        [DllImport("I87124_VCPP.dll", EntryPoint = "I87124_SendExplicitMSG")]
        public static extern uint I87124_SendExplicitMSG(byte cSlot, byte DesMACID, byte ServiceID, byte ClassID,
                                                  byte InstanceID, ushort DataLen, [In, Out] byte[] DATA);

        [DllImport("I87124_VCPP.dll", EntryPoint = "I87124_IsExplicitMSGRespOK")]
        public static extern uint I87124_IsExplicitMSGRespOK(byte cSlot, byte DesMACID);

        /// <summary>
        /// Follows the same pattern as GetAttributeValue: the length goes both ways by reference,
        /// and DATA must be pre-allocated by the caller.
        /// </summary>
        [DllImport("I87124_VCPP.dll", EntryPoint = "I87124_GetExplicitMSGRespValue")]
        public static extern uint I87124_GetExplicitMSGRespValue(byte cSlot, byte DesMACID,
                                                          ref ushort DataLen, [In, Out] byte[] DATA);

        /// <summary>
        /// Has the same signature shape as ReadInputData, with a reference length and a
        /// caller-sized buffer.
        /// </summary>
        [DllImport("I87124_VCPP.dll", EntryPoint = "I87124_ReadbackOutputData")]
        public static extern uint I87124_ReadbackOutputData(byte cSlot, byte DesMACID, byte ConType,
                                                     ref ushort IOLen, [In, Out] byte[] IODATA);
    }
}
