/*
 * These xUnit tests round-trip camera structures through unmanaged memory and check that the
 * fields they set, including nested ones, come back unchanged. They also check that an IPv4
 * address's four byte fields and its dwAddr share the same four bytes. RoundTrip follows the same
 * allocate, StructureToPtr, PtrToStructure and free sequence as the example program.
 */
using System;
using System.Runtime.InteropServices;
using Xunit;

public class MarshalTests
{
    static T RoundTrip<T>(T value)
    {
        IntPtr p = Marshal.AllocHGlobal(Marshal.SizeOf(typeof(T)));
        try
        {
            Marshal.StructureToPtr(value, p, false);
            return (T)Marshal.PtrToStructure(p, typeof(T));
        }
        finally
        {
            Marshal.FreeHGlobal(p);
        }
    }

    [Fact]
    public void StructuresComeBackFromUnmanagedMemory()
    {
        var dev = new uEye.UEYE_ETH_DEVICE_INFO();
        dev.infoDevHeartbeat.abySerialNumber = "4002712345";
        dev.infoDevHeartbeat.macDevice.abyOctet = new byte[] { 0x00, 0x1A, 0x2B, 0x00, 0xC8, 0xFF };
        dev.infoDevHeartbeat.abyUserSpace = new byte[20];
        // Setting the last of the 20 bytes checks that the far end of the buffer survives the
        // copy, not just its start.
        dev.infoDevHeartbeat.abyUserSpace[19] = 0x80;
        // Only dwAddr is set, and by1 is read back below. The value 0xC0 = 192 comes out as by1
        // only if it is the low byte, which holds on a little-endian machine.
        dev.infoDevHeartbeat.ipcfgCurrentIpCfg.ipAddress.dwAddr = 0x0700A8C0;
        dev.infoAdapter.bIsEnabledDHCP = true;
        dev.infoAdapter.wPacketFilter = 3;
        dev.infoDriver.dwMaxVerStarterFirmware = 0x0302000A;
        dev = RoundTrip(dev);
        Assert.Equal("4002712345", dev.infoDevHeartbeat.abySerialNumber);
        Assert.Equal(new byte[] { 0x00, 0x1A, 0x2B, 0x00, 0xC8, 0xFF }, dev.infoDevHeartbeat.macDevice.abyOctet);
        Assert.Equal(0x80, dev.infoDevHeartbeat.abyUserSpace[19]);
        Assert.Equal(192, dev.infoDevHeartbeat.ipcfgCurrentIpCfg.ipAddress.by1);
        Assert.True(dev.infoAdapter.bIsEnabledDHCP);
        Assert.Equal(3, dev.infoAdapter.wPacketFilter);
        Assert.Equal(0x0302000Au, dev.infoDriver.dwMaxVerStarterFirmware);

        var list = new uEye.UEYE_CAMERA_LIST { dwCount = 2, uci = new uEye.UEYE_CAMERA_INFO[10] };
        // Only the second entry is filled, so this checks that an entry keeps its position behind
        // a default one.
        list.uci[1] = new uEye.UEYE_CAMERA_INFO { dwCameraID = 2, SerNo = "4002700002", dwStatus = 1 };
        list = RoundTrip(list);
        Assert.Equal(2, list.dwCount);
        Assert.Equal("4002700002", list.uci[1].SerNo);
        Assert.Equal(1, list.uci[1].dwStatus);

        // Checks top-level fields and one inside the nested sWBCtrlStatus.
        var auto = new uEye.UEYE_AUTO_INFO { AutoAbility = 5, SensorWBModeCaps = 9 };
        auto.sWBCtrlStatus.curState = 2;
        auto = RoundTrip(auto);
        Assert.Equal(5, auto.AutoAbility);
        Assert.Equal(2, auto.sWBCtrlStatus.curState);
        Assert.Equal(9, auto.SensorWBModeCaps);
    }

    [Fact]
    public void Ipv4BytesAndDwAddrOverlay()
    {
        var ip = new uEye.UEYE_ETH_ADDR_IPV4 { by1 = 10, by2 = 1, by3 = 2, by4 = 3 };
        // BitConverter reads the bytes in memory order. So this holds when by1 to by4 sit at
        // successive addresses under dwAddr, whatever the machine's byte order.
        Assert.Equal(BitConverter.ToUInt32(new byte[] { 10, 1, 2, 3 }, 0), ip.dwAddr);
        ip.dwAddr = BitConverter.ToUInt32(new byte[] { 192, 168, 0, 7 }, 0);
        Assert.Equal(new byte[] { 192, 168, 0, 7 }, new[] { ip.by1, ip.by2, ip.by3, ip.by4 });
        // A total size of four bytes confirms that the byte fields and dwAddr overlap rather than
        // being laid out one after another.
        Assert.Equal(4, Marshal.SizeOf(typeof(uEye.UEYE_ETH_ADDR_IPV4)));
    }
}
