using System;
using System.Linq;
using Xunit;
#if CE6
using I87124_CSharp_CE6;
#else
using I87124_DotNET;
#endif

namespace I87124SDK_Tests
{
    /// <summary>
    /// Every job of I87124SDK against the card's stand-in (stubs/) and its sample bus file
    /// stubs/bus.txt: a card in slot 0 with slaves 5 (Poll, in 8, out 4), 10 (Explicit),
    /// 12 (COS, 2/2) and 13 (Strobe, 4/1), a card in slot 3, and no card in slot 1.
    /// </summary>
    public class I87124SDKTests : IDisposable
    {
        const byte Slot = 0, EmptySlot = 1, OffBus = 40;
        const byte Explicit = 0, Poll = 1, Strobe = 2, COS = 3;

        public I87124SDKTests()
        {
            Assert.Equal(0u, I87124SDK.I87124_ActiveModule());
        }

        public void Dispose()
        {
            I87124SDK.I87124_CloseModule();
        }

        [Fact]
        public void OpensAndClosesTheCards()
        {
            byte total = 0;
            byte[] slots = new byte[8];

            Assert.NotEqual(IntPtr.Zero, I87124SDK.I87124_GetBackplaneHandle());
            Assert.Equal(0u, I87124SDK.I87124_TotalI87124Module(ref total, slots));
            Assert.Equal(new byte[] { 0, 3 }, slots.Take(total));
            Assert.NotEqual(0u, I87124SDK.I87124_GetDLLVersion());

            Assert.Equal(0u, I87124SDK.I87124_CloseModule());
            Assert.NotEqual(0u, I87124SDK.I87124_ClearAllConfig(Slot));
        }

        [Fact]
        public void ResetFirmwareStopsDevicesAndForgetsTheSearchButKeepsTheSettings()
        {
            Assert.Equal(0x110u, I87124SDK.I87124_GetFirmwareVersion(Slot));
            I87124SDK.I87124_SetMasterMACID(Slot, 9);
            I87124SDK.I87124_AddDevice(Slot, 5, 100);
            I87124SDK.I87124_StartDevice(Slot, 5);
            I87124SDK.I87124_SearchAllDevices(Slot);

            Assert.Equal(0u, I87124SDK.I87124_ResetFirmware(Slot));

            Assert.NotEqual(0u, I87124SDK.I87124_GetSlaveStatus(Slot, 5));
            Assert.NotEqual(0u, I87124SDK.I87124_IsSearchOK(Slot));
            Assert.Equal(9u, I87124SDK.I87124_GetMasterMACID(Slot));
            Assert.Equal(0u, I87124SDK.I87124_StartDevice(Slot, 5));
        }

        [Fact]
        public void MasterSettingsAreKeptAndTheStatusFollowsTheDevices()
        {
            Assert.Equal(0u, I87124SDK.I87124_SetMasterMACID(Slot, 63));
            Assert.Equal(63u, I87124SDK.I87124_GetMasterMACID(Slot));
            Assert.Equal(0u, I87124SDK.I87124_SetBaudRate(Slot, 2));
            Assert.Equal(2u, I87124SDK.I87124_GetBaudRate(Slot));

            uint idle = I87124SDK.I87124_GetMasterStatus(Slot);
            I87124SDK.I87124_AddDevice(Slot, 5, 100);
            I87124SDK.I87124_StartDevice(Slot, 5);
            uint running = I87124SDK.I87124_GetMasterStatus(Slot);
            I87124SDK.I87124_AddDevice(Slot, OffBus, 100);
            I87124SDK.I87124_StartDevice(Slot, OffBus);

            Assert.Equal(0u, idle);
            Assert.NotEqual(idle, running);
            Assert.NotEqual(running, I87124SDK.I87124_GetMasterStatus(Slot));
        }

        [Fact]
        public void ScanListListsRemovesClearsAndImports()
        {
            ushort total = 0, count = 0;
            byte[] macs = new byte[16], types = new byte[16];
            ushort[] inputs = new ushort[16], outputs = new ushort[16], eprs = new ushort[16];

            Assert.Equal(0u, I87124SDK.I87124_AddDevice(Slot, 5, 100));
            Assert.Equal(0u, I87124SDK.I87124_AddIOConnection(Slot, 5, Poll, 8, 4, 20));
            Assert.Equal(0u, I87124SDK.I87124_AddDevice(Slot, 12, 110));
            Assert.Equal(0u, I87124SDK.I87124_AddIOConnection(Slot, 12, COS, 2, 2, 50));

            Assert.Equal(0u, I87124SDK.I87124_GetScanList(Slot, ref total, macs, types, inputs, outputs, eprs));
            Assert.Equal(4, total);
            Assert.Equal(new byte[] { 5, 5, 12, 12 }, macs.Take(total));
            Assert.Equal(new byte[] { Explicit, Poll, Explicit, COS }, types.Take(total));
            Assert.Equal(new ushort[] { 0, 8, 0, 2 }, inputs.Take(total));
            Assert.Equal(new ushort[] { 0, 4, 0, 2 }, outputs.Take(total));
            Assert.Equal(new ushort[] { 100, 20, 110, 50 }, eprs.Take(total));

            byte[] deviceTypes = new byte[5];
            ushort[] deviceInputs = new ushort[5], deviceOutputs = new ushort[5], deviceEprs = new ushort[5];
            Assert.Equal(0u, I87124SDK.I87124_GetDeviceInfoFromScanList(Slot, 12, ref count, deviceTypes, deviceInputs, deviceOutputs, deviceEprs));
            Assert.Equal(new byte[] { Explicit, COS }, deviceTypes.Take(count));
            Assert.Equal(new ushort[] { 110, 50 }, deviceEprs.Take(count));

            Assert.Equal(0u, I87124SDK.I87124_RemoveIOConnection(Slot, 5, Poll));
            I87124SDK.I87124_GetDeviceInfoFromScanList(Slot, 5, ref count, deviceTypes, deviceInputs, deviceOutputs, deviceEprs);
            Assert.Equal(1, count);
            Assert.Equal(0u, I87124SDK.I87124_RemoveDevice(Slot, 12));
            Assert.NotEqual(0u, I87124SDK.I87124_GetDeviceInfoFromScanList(Slot, 12, ref count, deviceTypes, deviceInputs, deviceOutputs, deviceEprs));

            Assert.Equal(0u, I87124SDK.I87124_ClearAllConfig(Slot));
            ushort cleared = 9;
            I87124SDK.I87124_GetScanList(Slot, ref cleared, new byte[16], new byte[16], new ushort[16], new ushort[16], new ushort[16]);
            Assert.Equal(0, cleared);

            Assert.Equal(0u, I87124SDK.I87124_ImportEEPROM(Slot, total, macs, types, inputs, outputs, eprs));
            ushort imported = 0;
            byte[] importedTypes = new byte[16];
            ushort[] importedEprs = new ushort[16];
            I87124SDK.I87124_GetScanList(Slot, ref imported, new byte[16], importedTypes, new ushort[16], new ushort[16], importedEprs);
            Assert.Equal(types.Take(total), importedTypes.Take(imported));
            Assert.Equal(eprs.Take(total), importedEprs.Take(imported));
        }

        [Fact]
        public void StartedDevicesOnTheBusAreRunning()
        {
            I87124SDK.I87124_AddDevice(Slot, 5, 100);
            I87124SDK.I87124_AddDevice(Slot, OffBus, 100);
            uint stopped = I87124SDK.I87124_GetSlaveStatus(Slot, 5);

            Assert.NotEqual(0u, stopped);
            Assert.Equal(0u, I87124SDK.I87124_StartDevice(Slot, 5));
            Assert.Equal(0u, I87124SDK.I87124_GetSlaveStatus(Slot, 5));
            Assert.Equal(stopped, I87124SDK.I87124_GetSlaveStatus(Slot, OffBus));

            Assert.Equal(0u, I87124SDK.I87124_StartAllDevice(Slot));
            uint offBus = I87124SDK.I87124_GetSlaveStatus(Slot, OffBus);
            Assert.NotEqual(0u, offBus);
            Assert.NotEqual(stopped, offBus);

            Assert.Equal(0u, I87124SDK.I87124_StopDevice(Slot, 5));
            Assert.Equal(stopped, I87124SDK.I87124_GetSlaveStatus(Slot, 5));
            Assert.Equal(0u, I87124SDK.I87124_StopAllDevice(Slot));
            Assert.Equal(stopped, I87124SDK.I87124_GetSlaveStatus(Slot, OffBus));
        }

        [Fact]
        public void SearchFindsTheSlavesOnTheBus()
        {
            ushort total = 0;
            byte[] macs = new byte[64], types = new byte[64];
            ushort[] inputs = new ushort[64], outputs = new ushort[64];

            Assert.NotEqual(0u, I87124SDK.I87124_IsSearchOK(Slot));
            Assert.Equal(0u, I87124SDK.I87124_SearchAllDevices(Slot));
            Assert.Equal(0u, I87124SDK.I87124_IsSearchOK(Slot));
            Assert.Equal(0u, I87124SDK.I87124_GetSearchedDevices(Slot, ref total, macs, types, inputs, outputs));
            Assert.Equal(new byte[] { 5, 10, 12, 13 }, macs.Take(total));
            Assert.Equal(new byte[] { Poll, Explicit, COS, Strobe }, types.Take(total));
            Assert.Equal(new ushort[] { 8, 0, 2, 4 }, inputs.Take(total));
            Assert.Equal(new ushort[] { 4, 0, 2, 1 }, outputs.Take(total));

            Assert.Equal(0u, I87124SDK.I87124_SearchSpecificDevice(Slot, 2, new byte[] { 12, OffBus }));
            Assert.Equal(0u, I87124SDK.I87124_IsSearchOK(Slot));
            Assert.Equal(0u, I87124SDK.I87124_GetSearchedDevices(Slot, ref total, macs, types, inputs, outputs));
            Assert.Equal(new byte[] { 12 }, macs.Take(total));
        }

        [Fact]
        public void AttributeIsSetAndReadBack()
        {
            ushort length = 0;
            byte[] value = new byte[64];

            Assert.Equal(0u, I87124SDK.I87124_SetAttribute(Slot, 12, 1, 1, 7, 3, new byte[] { 1, 2, 3 }));
            Assert.Equal(0u, I87124SDK.I87124_IsSetAttributeOK(Slot, 12));
            Assert.Equal(0u, I87124SDK.I87124_GetAttribute(Slot, 12, 1, 1, 7));
            Assert.Equal(0u, I87124SDK.I87124_IsGetAttributeOK(Slot, 12));
            Assert.Equal(0u, I87124SDK.I87124_GetAttributeValue(Slot, 12, ref length, value));
            Assert.Equal(new byte[] { 1, 2, 3 }, value.Take(length));
        }

        [Fact]
        public void OutputIsWrittenReadBackAndEchoedAsInput()
        {
            ushort length = 0;
            byte[] data = new byte[16];

            I87124SDK.I87124_AddDevice(Slot, 5, 100);
            I87124SDK.I87124_AddIOConnection(Slot, 5, Poll, 8, 4, 20);
            I87124SDK.I87124_StartDevice(Slot, 5);

            Assert.Equal(0u, I87124SDK.I87124_WriteOutputData(Slot, 5, Poll, 3, new byte[] { 7, 8, 9 }));
            Assert.Equal(0u, I87124SDK.I87124_ReadbackOutputData(Slot, 5, Poll, ref length, data));
            Assert.Equal(new byte[] { 7, 8, 9 }, data.Take(length));
            Assert.Equal(0u, I87124SDK.I87124_ReadInputData(Slot, 5, Poll, ref length, data));
            Assert.Equal(new byte[] { 7, 8, 9, 0, 0, 0, 0, 0 }, data.Take(length));
        }

        [Fact]
        public void ExplicitMessagesSetAndGetAnAttribute()
        {
            ushort length = 0;
            byte[] response = new byte[64];

            Assert.Equal(0u, I87124SDK.I87124_SendExplicitMSG(Slot, 10, 0x10, 1, 1, 3, new byte[] { 7, 0xAA, 0xBB }));
            Assert.Equal(0u, I87124SDK.I87124_IsExplicitMSGRespOK(Slot, 10));
            Assert.Equal(0u, I87124SDK.I87124_SendExplicitMSG(Slot, 10, 0x0E, 1, 1, 1, new byte[] { 7 }));
            Assert.Equal(0u, I87124SDK.I87124_IsExplicitMSGRespOK(Slot, 10));
            Assert.Equal(0u, I87124SDK.I87124_GetExplicitMSGRespValue(Slot, 10, ref length, response));
            Assert.Equal(new byte[] { 0xAA, 0xBB }, response.Take(length));
        }

        [Fact]
        public void SlotWithoutCardAnswersAnError()
        {
            // The demo tells a value from an error by its size: a firmware version, an ID or a rate
            // is small, an error is not.
            Assert.True(I87124SDK.I87124_GetFirmwareVersion(EmptySlot) >= 1000);
            Assert.True(I87124SDK.I87124_GetMasterMACID(EmptySlot) >= 64);
            Assert.True(I87124SDK.I87124_GetBaudRate(EmptySlot) >= 3);
            Assert.NotEqual(0u, I87124SDK.I87124_SearchAllDevices(EmptySlot));
            Assert.NotEqual(0u, I87124SDK.I87124_AddDevice(EmptySlot, 5, 100));
        }

        [Fact]
        public void ValuesOutOfRangeAreRefused()
        {
            I87124SDK.I87124_SetMasterMACID(Slot, 3);
            I87124SDK.I87124_SetBaudRate(Slot, 1);
            I87124SDK.I87124_AddDevice(Slot, 5, 100);
            I87124SDK.I87124_AddIOConnection(Slot, 5, Poll, 8, 4, 20);
            I87124SDK.I87124_StartDevice(Slot, 5);

            Assert.NotEqual(0u, I87124SDK.I87124_SetMasterMACID(Slot, 64));
            Assert.NotEqual(0u, I87124SDK.I87124_SetBaudRate(Slot, 3));
            Assert.Equal(3u, I87124SDK.I87124_GetMasterMACID(Slot));
            Assert.Equal(1u, I87124SDK.I87124_GetBaudRate(Slot));
            Assert.NotEqual(0u, I87124SDK.I87124_AddIOConnection(Slot, 5, 5, 1, 1, 20));
            Assert.NotEqual(0u, I87124SDK.I87124_WriteOutputData(Slot, 5, Poll, 5, new byte[5]));
        }

        [Fact]
        public void DeviceNotInTheScanListOrStoppedIsRefused()
        {
            ushort length = 0;
            byte[] data = new byte[16];

            Assert.NotEqual(0u, I87124SDK.I87124_StartDevice(Slot, 5));
            Assert.NotEqual(0u, I87124SDK.I87124_AddIOConnection(Slot, 5, Poll, 8, 4, 20));
            Assert.NotEqual(0u, I87124SDK.I87124_GetSlaveStatus(Slot, 5));
            Assert.NotEqual(0u, I87124SDK.I87124_RemoveDevice(Slot, 5));

            I87124SDK.I87124_AddDevice(Slot, 5, 100);
            I87124SDK.I87124_AddIOConnection(Slot, 5, Poll, 8, 4, 20);
            Assert.NotEqual(0u, I87124SDK.I87124_WriteOutputData(Slot, 5, Poll, 1, new byte[] { 1 }));
            Assert.NotEqual(0u, I87124SDK.I87124_ReadInputData(Slot, 5, Poll, ref length, data));
        }

        [Fact]
        public void RequestsThatCannotBeAnsweredGiveAnError()
        {
            Assert.NotEqual(0u, I87124SDK.I87124_IsGetAttributeOK(Slot, 12));

            I87124SDK.I87124_GetAttribute(Slot, 12, 1, 1, 99);
            Assert.NotEqual(0u, I87124SDK.I87124_IsGetAttributeOK(Slot, 12));
            I87124SDK.I87124_SetAttribute(Slot, OffBus, 1, 1, 7, 1, new byte[] { 1 });
            Assert.NotEqual(0u, I87124SDK.I87124_IsSetAttributeOK(Slot, OffBus));
            I87124SDK.I87124_SendExplicitMSG(Slot, 12, 0x05, 1, 1, 0, new byte[1]);
            Assert.NotEqual(0u, I87124SDK.I87124_IsExplicitMSGRespOK(Slot, 12));
        }
    }
}
