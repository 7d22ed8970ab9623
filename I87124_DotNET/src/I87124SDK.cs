/*
 * Declares managed entry points for functions exported by the native I87124_eVC.dll, so .NET code
 * can call them through platform invoke. Every method is static extern and runs no managed logic:
 * the runtime loads the DLL when one is first called, marshals the arguments and hands back the
 * native return value. All methods but the handle getter return a uint. Arrays go to native code
 * as pointers with no length attached and are marked [In, Out], so whatever the native side writes
 * is copied back into the caller's array. No state is kept here, so the order of calls is left to
 * callers and the native library.
 */
using System;
using System.Runtime.InteropServices;

namespace I87124_DotNET
{
	/// <summary>
	/// Every member is a static extern declaration, so callers use the type name and never need an
	/// instance.
	/// </summary>
	public class I87124SDK
    {
        /// <summary>
        /// An IntPtr keeps the returned value at full pointer width in both 32-bit and 64-bit
        /// processes.
        /// </summary>
        [DllImport("I87124_eVC.dll")]
        public static extern IntPtr I87124_GetBackplaneHandle();

        /// <summary>
        /// Passing TotalModules by ref lets the native side write a count into the caller's
        /// variable. SlotNoList must be allocated by the caller beforehand, because no length
        /// travels with it.
        /// </summary>
        [DllImport("I87124_eVC.dll")]
        public static extern uint I87124_TotalI87124Module(ref byte TotalModules, [In, Out]byte[] SlotNoList);

        [DllImport("I87124_eVC.dll")]
        public static extern uint I87124_ActiveModule();

        [DllImport("I87124_eVC.dll")]
        public static extern uint I87124_CloseModule();

        [DllImport("I87124_eVC.dll")]
        public static extern uint I87124_GetDLLVersion();

        [DllImport("I87124_eVC.dll")]
        public static extern uint I87124_GetFirmwareVersion(byte cSlot);

        [DllImport("I87124_eVC.dll")]
        public static extern uint I87124_ResetFirmware(byte cSlot);

        [DllImport("I87124_eVC.dll")]
        public static extern uint I87124_GetMasterMACID(byte cSlot);

        [DllImport("I87124_eVC.dll")]
        public static extern uint I87124_SetMasterMACID(byte cSlot, byte MasterMACID);

        [DllImport("I87124_eVC.dll")]
        public static extern uint I87124_GetBaudRate(byte cSlot);

        [DllImport("I87124_eVC.dll")]
        public static extern uint I87124_SetBaudRate(byte cSlot, byte BaudRate);

        [DllImport("I87124_eVC.dll")]
        public static extern uint I87124_GetMasterStatus(byte cSlot);

        [DllImport("I87124_eVC.dll")]
        public static extern uint I87124_GetSlaveStatus(byte cSlot, byte DesMACID);

        [DllImport("I87124_eVC.dll")]
        public static extern uint I87124_StartDevice(byte cSlot, byte DesMACID);

        [DllImport("I87124_eVC.dll")]
        public static extern uint I87124_StopDevice(byte cSlot, byte DesMACID);

        [DllImport("I87124_eVC.dll")]
        public static extern uint I87124_StartAllDevice(byte cSlot);

        [DllImport("I87124_eVC.dll")]
        public static extern uint I87124_StopAllDevice(byte cSlot);

        [DllImport("I87124_eVC.dll")]
        public static extern uint I87124_AddDevice(byte cSlot, byte DesMACID, ushort Explicit_EPR);

        [DllImport("I87124_eVC.dll")]
        public static extern uint I87124_RemoveDevice(byte cSlot, byte DesMACID);

        [DllImport("I87124_eVC.dll")]
        public static extern uint I87124_AddIOConnection(byte cSlot, byte DesMACID, byte ConType, ushort DeviceInputLen, ushort DeviceOutputLen, ushort EPR);

        [DllImport("I87124_eVC.dll")]
        public static extern uint I87124_RemoveIOConnection(byte cSlot, byte DesMACID, byte ConType);

        [DllImport("I87124_eVC.dll")]
        public static extern uint I87124_GetAttribute(byte cSlot, byte DesMACID, byte ClassID, byte InstanceID, byte AttributeID);

        [DllImport("I87124_eVC.dll")]
        public static extern uint I87124_IsGetAttributeOK(byte cSlot, byte DesMACID);

        /// <summary>
        /// DataLen is passed by ref, so the native side can read the caller's value and write a new
        /// one back. DATA must already be allocated large enough by the caller.
        /// </summary>
        [DllImport("I87124_eVC.dll")]
        public static extern uint I87124_GetAttributeValue(byte cSlot, byte DesMACID, ref ushort DataLen, [In, Out]byte[] DATA);

        /// <summary>
        /// Here DataLen is passed by value, so it is the only size the native side receives for
        /// DATA.
        /// </summary>
        [DllImport("I87124_eVC.dll")]
        public static extern uint I87124_SetAttribute(byte cSlot, byte DesMACID, byte ClassID, byte InstanceID, byte AttributeID, ushort DataLen, [In, Out]byte[] DATA);

        [DllImport("I87124_eVC.dll")]
        public static extern uint I87124_IsSetAttributeOK(byte cSlot, byte DesMACID);

        [DllImport("I87124_eVC.dll")]
        public static extern uint I87124_ClearAllConfig(byte cSlot);

        [DllImport("I87124_eVC.dll")]
        public static extern uint I87124_SearchAllDevices(byte cSlot);

        /// <summary>
        /// ListCount is passed separately because the marshaled array carries no length of its own.
        /// </summary>
        [DllImport("I87124_eVC.dll")]
        public static extern uint I87124_SearchSpecificDevice(byte cSlot, ushort ListCount, [In, Out]byte[] DesMACIDList);

        [DllImport("I87124_eVC.dll")]
        public static extern uint I87124_IsSearchOK(byte cSlot);

        /// <summary>
        /// The four arrays are parallel outputs. Each must be allocated by the caller before the
        /// call, since the native side cannot grow them. TotalDevices is passed by ref so a value
        /// can be written back.
        /// </summary>
        [DllImport("I87124_eVC.dll")]
        public static extern uint I87124_GetSearchedDevices(byte cSlot, ref ushort TotalDevices, [In, Out]byte[] DesMACID, [In, Out]byte[] Type, [In, Out]ushort[] DeviceInputLen, [In, Out]ushort[] DeviceOutputLen);

        /// <summary>
        /// ListCount by ref and four caller-allocated parallel arrays follow the same pattern as
        /// the searched-device call above.
        /// </summary>
        [DllImport("I87124_eVC.dll")]
        public static extern uint I87124_GetDeviceInfoFromScanList(byte cSlot, byte DesMACID, ref ushort ListCount, [In, Out]byte[] ConnectionTypeList, [In, Out]ushort[] InputDataLenList, [In, Out]ushort[] OutputDataLenList, [In, Out]ushort[] EPRList);

        [DllImport("I87124_eVC.dll")]
        public static extern uint I87124_GetScanList(byte cSlot, ref ushort TotalDevices, [In, Out]byte[] DesMACIDList, [In, Out]byte[] ConnectionTypeList, [In, Out]ushort[] InputDataLenList, [In, Out]ushort[] OutputDataLenList, [In, Out]ushort[] EPR_List);

        [DllImport("I87124_eVC.dll")]
        public static extern uint I87124_ImportEEPROM(byte cSlot, ushort ListCount, [In, Out]byte[] DesMACIDList, [In, Out]byte[] ConnectionTypeList, [In, Out]ushort[] InputDataLenList, [In, Out]ushort[] OutputDataLenList, [In, Out]ushort[] EPR_List);

        /// <summary>
        /// IOLen by ref lets the read report a length back, unlike the by-value length in the write
        /// below.
        /// </summary>
        [DllImport("I87124_eVC.dll")]
        public static extern uint I87124_ReadInputData(byte cSlot, byte DesMACID, byte ConType, ref ushort IOLen, [In, Out]byte[] IODATA);

        /// <summary>
        /// IOLen is passed by value, so the native side is given the length of IODATA but cannot
        /// change it.
        /// </summary>
        [DllImport("I87124_eVC.dll")]
        public static extern uint I87124_WriteOutputData(byte cSlot, byte DesMACID, byte ConType, ushort IOLen, [In, Out]byte[] IODATA);

        [DllImport("I87124_eVC.dll")]
        public static extern uint I87124_SendExplicitMSG(byte cSlot, byte DesMACID, byte ServiceID, byte ClassID, byte InstanceID, ushort DataLen, [In, Out]byte[] DATA);

        [DllImport("I87124_eVC.dll")]
        public static extern uint I87124_IsExplicitMSGRespOK(byte cSlot, byte DesMACID);

        /// <summary>
        /// The response buffer and its by-ref length follow the same pattern as GetAttributeValue.
        /// </summary>
        [DllImport("I87124_eVC.dll")]
        public static extern uint I87124_GetExplicitMSGRespValue(byte cSlot, byte DesMACID, ref ushort DataLen, [In, Out]byte[] DATA);

        [DllImport("I87124_eVC.dll")]
        public static extern uint I87124_ReadbackOutputData(byte cSlot, byte DesMACID, byte ConType, ref ushort IOLen, [In, Out]byte[] IODATA);

    }
}
