/*
 * Fills two camera structures, copies each into unmanaged memory and back through RoundTrip, and
 * prints the copies, so what is printed shows what survived marshaling. The device info carries a
 * serial, an IPv4 address set byte by byte, a MAC and a user-space buffer, and the camera list
 * carries two filled entries.
 */
using System;
using System.Runtime.InteropServices;

// Marshals an Ethernet device info and a camera list through unmanaged memory and prints what comes back.
class Program
{
    /// <summary>
    /// Allocates exactly Marshal.SizeOf(T) bytes, so T must be a type the marshaler can size. The
    /// value returned is a new managed copy read back from that block.
    /// </summary>
    static T RoundTrip<T>(T value)
    {
        IntPtr p = Marshal.AllocHGlobal(Marshal.SizeOf(typeof(T)));
        try
        {
            // The false argument fits here because the block was just allocated and holds no
            // earlier structure whose references would need freeing.
            Marshal.StructureToPtr(value, p, false);
            return (T)Marshal.PtrToStructure(p, typeof(T));
        }
        finally
        {
            // The block is released whether or not marshaling throws.
            Marshal.FreeHGlobal(p);
        }
    }

    static void Main()
    {
        var dev = new uEye.UEYE_ETH_DEVICE_INFO();
        dev.infoDevHeartbeat.abySerialNumber = "4002712345";
        dev.infoDevHeartbeat.ipcfgCurrentIpCfg.ipAddress.by1 = 192;
        dev.infoDevHeartbeat.ipcfgCurrentIpCfg.ipAddress.by2 = 168;
        dev.infoDevHeartbeat.ipcfgCurrentIpCfg.ipAddress.by3 = 0;
        dev.infoDevHeartbeat.ipcfgCurrentIpCfg.ipAddress.by4 = 7;
        dev.infoDevHeartbeat.macDevice.abyOctet = new byte[] { 0x00, 0x1A, 0x2B, 0x00, 0xC8, 0xFF };
        dev.infoDevHeartbeat.abyUserSpace = new byte[20];
        dev.infoDevHeartbeat.abyUserSpace[0] = 2;
        dev = RoundTrip(dev);
        var ip = dev.infoDevHeartbeat.ipcfgCurrentIpCfg.ipAddress;
        Console.WriteLine("UEYE_ETH_DEVICE_INFO ({0} bytes): serial {1}, IP {2}.{3}.{4}.{5} (dwAddr 0x{6:X8}), MAC {7}, user space {8}",
            Marshal.SizeOf(typeof(uEye.UEYE_ETH_DEVICE_INFO)), dev.infoDevHeartbeat.abySerialNumber,
            ip.by1, ip.by2, ip.by3, ip.by4, ip.dwAddr,
            BitConverter.ToString(dev.infoDevHeartbeat.macDevice.abyOctet), BitConverter.ToString(dev.infoDevHeartbeat.abyUserSpace, 0, 4));

        var list = new uEye.UEYE_CAMERA_LIST { dwCount = 2, uci = new uEye.UEYE_CAMERA_INFO[10] };
        list.uci[0] = new uEye.UEYE_CAMERA_INFO { dwCameraID = 1, SerNo = "4002700001", Model = "colour 1280x960" };
        list.uci[1] = new uEye.UEYE_CAMERA_INFO { dwCameraID = 2, SerNo = "4002700002", Model = "mono 1280x1024" };
        list = RoundTrip(list);
        Console.WriteLine("UEYE_CAMERA_LIST ({0} bytes): {1} cameras", Marshal.SizeOf(typeof(uEye.UEYE_CAMERA_LIST)), list.dwCount);
        // Only the first dwCount entries are read, because only those were filled.
        for (int i = 0; i < list.dwCount; i++)
            Console.WriteLine("  camera {0}: serial {1}, model {2}", list.uci[i].dwCameraID, list.uci[i].SerNo, list.uci[i].Model);
    }
}
