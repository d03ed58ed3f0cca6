using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Imaging;

public partial class uEye
{
    /// <summary>
    /// The field order and sizes set the memory layout used in interop, so fields must not be
    /// reordered, added or removed.
    /// </summary>
    public struct UEYE_CAMERA_INFO
    {
        public Int64 dwCameraID;       //!< Camera ID
        public Int64 dwDeviceID;       //!< OBSOLETE - not used
        public Int64 dwSensorID;       //!< Sensor ID
        public Int64 dwInUse;          //!< OBSOLETE - not used
        /// <summary>
        /// Fixed 16-character fields are kept inline in the struct; changing SizeConst shifts every
        /// field that follows.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 16)]
        public string SerNo;    //!< Serial No.
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 16)]
        public string Model;    //!< Model name
        /// <summary>
        /// The meaning of this value is read against IS_CAMERA_AVAILABLE and IS_CAMERA_IN_USE, as
        /// the comment on the field notes.
        /// </summary>
        public Int64 dwStatus;         //!< Used to retrieve the current camera status:
                                       //   \n - IS_CAMERA_AVAILABLE - Camera not open
                                       //   \n - IS_CAMERA_IN_USE - Camera already open
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 16)]
        public string dwReserved;       //!< Reserved
    }

    ///<summary>
    ///The UEYE_CAMERA_LIST structure contains information about several cameras.
    ///Use the  <see cref="uEye.SafeNative.is_GetCameraList">is_GetCameraList</see> function to check 
    ///how many cameras are attached to the system.
    ///</summary>
    public struct UEYE_CAMERA_LIST
    {
        /// <summary>
        /// This is 64 bits wide here, as are the other dw fields in these camera structures, so
        /// these layouts depend on that width being kept.
        /// </summary>
        public Int64 dwCount;                  //!< Number of cameras

        //[Optional] Stores the information for individual cameras.
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 10)]
        public UEYE_CAMERA_INFO[] uci;  //!< Array containing the information of each camera
    }

    ///<summary>
    ///Returns information about auto features' capabilites and current status.
    ///</summary>
    public struct UEYE_AUTO_INFO
    {
        /// <summary>
        /// This is a bit mask, so test single IS_SET_ENABLE_* flags with a bitwise AND rather than
        /// comparing for equality.
        /// </summary>
        public Int64 AutoAbility;               //+++Reports which auto controls are supported (IS_SET_ENABLE_* flags)
        public AUTO_BRIGHT_STATUS sBrightCtrlStatus;  //+++Status of the brightness control effort report
        public AUTO_WB_STATUS sWBCtrlStatus;     //+++Status of the white balance effort report
        public Int64 AShutterPhotomCaps;        //+++Photometric capabilities vor auto shutter feature
        public Int64 AGainPhotomCaps;           //+++Photometric capabilities vor auto gain feature
        /// <summary>
        /// Also a bit mask, of IS_AAF_xxx flags.
        /// </summary>
        public Int64 AAntiFlickerCaps;          //+++Anti-flicker capabilities (IS_AAF_xxx flags)
        public Int64 SensorWBModeCaps;          //+++Sensor supports the selected manual WB mode (IS_WB_MODE_XXX flags)
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 16)]
        public string reserved;   //+++Reserved for future use, set to 0
    }

    ///<summary>
    ///Status report of the brightness control.
    ///</summary>
    public struct AUTO_BRIGHT_STATUS
    {
        public Int64 curValue;                  //+++Brightness the control measured last
        public Int64 curState;                  //+++State of the control: running or finished
        public Int64 curCtrlStatus;             //+++Which of shutter and gain the control is adjusting
    }

    ///<summary>
    ///Status report of the white balance control.
    ///</summary>
    public struct AUTO_WB_STATUS
    {
        public Int64 curController;             //+++Which of the channel gains the control is adjusting
        public Int64 curState;                  //+++State of the control: running or finished
    }

    #region Event capture / GetCaptureErrorInfo / GetCaptureStatusInfo enumerations

    /// <summary>
    /// capture status code enumeration
    /// </summary>
    private enum UEYE_CAPTURE_STATUS : int
    {
        /// <summary>
        /// No destination memory available for current transfer
        /// </summary>
        IS_CAP_STATUS_API_NO_DEST_MEM = 0xa2,
        /// <summary>
        /// Conversion failed  (bad input or output data, internal conversion error)
        /// </summary>
        IS_CAP_STATUS_API_CONVERSION_FAILED = 0xa3,
        /// <summary>
        /// Image locked for current transfer
        /// </summary>
        IS_CAP_STATUS_API_IMAGE_LOCKED = 0xa5,
        /// <summary>
        /// Out of buffers
        /// </summary>
        IS_CAP_STATUS_DRV_OUT_OF_BUFFERS = 0xb2,
        /// <summary>
        /// Camera device is unavailable (no connection or in standby)
        /// </summary>
        IS_CAP_STATUS_DRV_DEVICE_NOT_READY = 0xb4,
        /// <summary>
        /// USB transfer failed
        /// </summary>
        IS_CAP_STATUS_USB_TRANSFER_FAILED = 0xc7,
        /// <summary>
        /// Camera did not send an image within a period of time
        /// </summary>
        IS_CAP_STATUS_DEV_TIMEOUT = 0xd6,
        /// <summary>
        /// The mem for the image was not big enough for the transferred data
        /// </summary>
        IS_CAP_STATUS_ETH_BUFFER_OVERRUN = 0xe4,
        /// <summary>
        /// Reserved future use
        /// </summary>
        IS_CAP_STATUS_ETH_MISSED_IMAGES = 0xe5,
    }

    /// <summary>
    /// capture status information structure
    /// </summary>
    public struct UEYE_CAPTURE_STATUS_INFO
    {

        /// <summary>
        /// Total number of capture status events
        /// </summary>
        public Int64 dwCapStatusCnt_Total;

        /// <summary>
        /// Reserved
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 60)]
        public byte[] reserved;

        /// <summary>
        /// Array with event counters for the different capture status types
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 256)]
        public Int64[] adwCapStatusCnt_Detail;
    }

    /// <summary>
    /// capture error code enumeration
    /// </summary>
    private enum UEYE_CAPTURE_ERROR : int
    {
        /// <summary>
        /// No destination memory available for current transfer
        /// </summary>
        IS_CAPERR_API_NO_DEST_MEM = 0xa2,
        /// <summary>
        /// Conversion failed  (bad input or output data, internal conversion error)
        /// </summary>
        IS_CAPERR_API_CONVERSION_FAILED = 0xa3,
        /// <summary>
        /// Image locked for current transfer
        /// </summary>
        IS_CAPERR_API_IMAGE_LOCKED = 0xa5,
        /// <summary>
        /// Out of buffers
        /// </summary>
        IS_CAPERR_DRV_OUT_OF_BUFFERS = 0xb2,
        /// <summary>
        /// Camera device is unavailable (no connection or in standby)
        /// </summary>
        IS_CAPERR_DRV_DEVICE_NOT_READY = 0xb4,
        /// <summary>
        /// USB transfer failed
        /// </summary>
        IS_CAPERR_USB_TRANSFER_FAILED = 0xc7,
        /// <summary>
        /// Camera did not send an image within a period of time
        /// </summary>
        IS_CAPERR_DEV_TIMEOUT = 0xd6,
        /// <summary>
        /// The mem for the image was not big enough for the transferred data
        /// </summary>
        IS_CAPERR_ETH_BUFFER_OVERRUN = 0xe4,
        /// <summary>
        /// A missing picture was detected by means of the image number             
        /// </summary>
        IS_CAPERR_ETH_MISSED_IMAGES = 0xe5,        
    }

    /// <summary>
    /// capture error information structure
    /// </summary>
    public struct UEYE_CAPTURE_ERROR_INFO
    {
        /// <summary>
        /// Total number of capture error events
        /// </summary>
        public Int64 dwCapErrCnt_Total;

        /// <summary>
        /// Reserved
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 60)]
        public byte[] reserved;

        /// <summary>
        /// Array with event counters for the different capture error types
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 256)]
        public Int64[] adwCapErrCnt_Detail;
    }

    #endregion

    #region Ethernet

    /// <summary>
    /// Type to handle MAC addresses.
    /// </summary>
    public struct UEYE_ETH_ADDR_MAC
    {
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 6)]
        public byte[] abyOctet;
    }

    /// <summary>
    /// Type to handle IPv4 addresses.
    /// </summary>
    [StructLayout(LayoutKind.Explicit)]
    public struct UEYE_ETH_ADDR_IPV4
    {
        /// <summary>
        /// All four bytes and dwAddr share offset 0, so by1..by4 are the bytes of dwAddr in memory
        /// order; on little-endian Windows by1 is the lowest byte of dwAddr, and writing either
        /// view changes the other.
        /// </summary>
        [FieldOffset(0)]
        public byte by1;
        [FieldOffset(1)]
        public byte by2;
        [FieldOffset(2)]
        public byte by3;
        [FieldOffset(3)]
        public byte by4;
        /// <summary>
        /// The uint overlays the same four bytes as by1..by4, which gives the struct a total size
        /// of 4 with no padding.
        /// </summary>
        [FieldOffset(0)]
        public uint dwAddr;
    }


    /// <summary>
    /// Type to handle IP configurations.
    /// </summary>
    public struct UEYE_ETH_IP_CONFIGURATION
    {
        /// <summary>
        /// The address comes before the subnet mask, and both are 4-byte values, so this struct
        /// takes 8 bytes.
        /// </summary>
        public UEYE_ETH_ADDR_IPV4 ipAddress;
        public UEYE_ETH_ADDR_IPV4 ipSubnetmask;
    }

    public struct UEYE_ETH_ETHERNET_CONFIGURATION
    {
        public UEYE_ETH_IP_CONFIGURATION ipcfg;
        /// <summary>
        /// The MAC comes after the IP configuration, so its size affects the offset of everything
        /// that follows in the adapter info.
        /// </summary>
        public UEYE_ETH_ADDR_MAC mac;

    }

    /// <summary>
    /// Type to store the IP configuration of a NIC adapter.
    /// </summary>
    public struct UEYE_ETH_AUTOCFG_IP_SETUP
    {
        public UEYE_ETH_ADDR_IPV4 ipAutoCfgIpRangeBegin;
        public UEYE_ETH_ADDR_IPV4 ipAutoCfgIpRangeEnd;
    }

    /// <summary>
    /// COM port configuration.
    /// </summary>
    public struct UEYE_COMPORT_CONFIGURATION
    {
        /// <summary>
        /// This is a 32-bit field even though the name suggests a 16-bit word.
        /// </summary>
        public Int32 wComportNumber;
    }

    /// <summary>
    /// Status information of the device.
    /// </summary>
    public struct UEYE_ETH_DEVICE_INFO_HEARTBEAT
    {
        /// <summary>
        /// Twelve characters of fixed storage; a serial number that fills all twelve leaves no room
        /// for a terminating zero.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 12)]
        public string abySerialNumber;     //!< Serial number as C string
        public byte byDeviceType;         //!< type of device: uEye camera models
        public byte byCameraID;           //!< CameraID of camera
        public ushort wSensorID;           //!< Sensor ID of camera head
        public ushort wSizeImgMem_MB;      //!< Memory [MB] on device (typ. total memory)
        /// <summary>
        /// In 0xMMmmbbbb the top byte is major, the next byte minor and the low 16 bits the build;
        /// for example 0x0302000A is version 3.2, build 10.
        /// </summary>
        public uint dwVerStarterFirmware; //!< Firmware version of starter firmware (bootloader), format 0xMMmmbbbb
        /// <summary>
        /// Same 0xMMmmbbbb layout as the starter firmware version.
        /// </summary>
        public uint dwVerRuntimeFirmware; //!< Firmware version of runtime firmware (kernel), format 0xMMmmbbbb
        public uint dwStatus;            //!< Capture status
        /// <summary>
        /// The value is in 1/256 degree steps, so divide by 256; for example a raw value of 10240
        /// is 40 degrees.
        /// </summary>
        public ushort wTemperature;        //!< Device temperature in units of [1/256 C]
        public ushort wLinkSpeed_Mb;       //!< Link speed [Mbit/s]
        public UEYE_ETH_ADDR_MAC macDevice;          //!< MAC address of device
        public ushort wComportOffset;      //!< ComPort offset of device
        public UEYE_ETH_IP_CONFIGURATION ipcfgPersistentIpCfg;    //!< Peristent IP config   (only for uEye XS)
        public UEYE_ETH_IP_CONFIGURATION ipcfgCurrentIpCfg;       //!< Current IP config   (only for uEye XS)
        public UEYE_ETH_ADDR_MAC macPairedHost;      //!< MAC address of paired host   (only for uEye XS)
        public UEYE_ETH_ADDR_IPV4 ipPairedHostIp;       //!< IP address of paired host    (only for uEye XS)

        /// <summary>
        /// The start and end of the range are stored here as two separate IPv4 values, with no
        /// check that the start is not above the end.
        /// </summary>
        public UEYE_ETH_ADDR_IPV4 ipAutoCfgIpRangeBegin;      //!< Auto IP configuration first IP address     (only for uEye XS)
        public UEYE_ETH_ADDR_IPV4 ipAutoCfgIpRangeEnd;        //!< Auto IP configuration end     (only for uEye XS)
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 20)]
        public byte[] abyUserSpace;       //!< User space    (only for uEye XS)
    }


    /// <summary>
    /// Status information of the device for control purposes.
    /// </summary>
    public struct UEYE_ETH_DEVICE_INFO_CONTROL
    {
        public uint dwDeviceID;     //!< user defined device ID (user specific system wide unique identification of the device)               (only for uEye XS)
        public uint dwControlStatus;     //!< Device control status (see \ref CONTROL_STATUS) (only for uEye XS)         
    }


    /// <summary>
    /// Structure for inquiry data of a NIC driver / firmware. 
    /// </summary>
    public struct UEYE_ETH_DRIVER_INFO
    {
        /// <summary>
        /// This uses the same 0xMMmmbbbb format as dwVerStarterFirmware, so the values can be
        /// compared directly against a device's starter version.
        /// </summary>
        public uint dwMinVerStarterFirmware;      //!< Minimum supported camera starter firmware version
        /// <summary>
        /// Upper bound of the same range; a device whose starter version falls outside this range
        /// and the previous one is outside what the driver reports as supported.
        /// </summary>
        public uint dwMaxVerStarterFirmware;      //!< Maximum supported camera starter firmware version
    }

    /// <summary>
    /// NIC adapter info.
    /// </summary>
    public struct UEYE_ETH_ADAPTER_INFO
    {
        public uint dwAdapterID;                             // [out] Index of adapter.
        public UEYE_ETH_ETHERNET_CONFIGURATION ethcfg;         // [out] Ethernet configuration of associated NIC adapter
        /// <summary>
        /// UnmanagedType.Bool marshals as a 4-byte value, not one byte, which keeps the offsets of
        /// the following fields in step with the native layout.
        /// </summary>
        [MarshalAs(UnmanagedType.Bool)]
        public bool bIsEnabledDHCP;                                  // [out] DHCP enabled?
        public UEYE_ETH_AUTOCFG_IP_SETUP autoCfgIp;             // [out] Automatic IP address configuration
        /// <summary>
        /// This is 4 bytes, for the same reason as bIsEnabledDHCP.
        /// </summary>
        [MarshalAs(UnmanagedType.Bool)]
        public bool bIsValidAutoCfgIpRange;                          // [out] Autp CFG IP range is valid?
        public uint dwCntDevicesKnown;                       // [out] Counter of known uEye ETH devices.
        public uint dwCntDevicesPaired;                      // [out] Counter of paired uEye ETH devices.
        public ushort wPacketFilter;                          // [out] Filter for received multicast packets. 
    }

    /// <summary>
    /// Ethernet device information type.
    /// </summary>
    public struct UEYE_ETH_DEVICE_INFO
    {
        /// <summary>
        /// Heartbeat, control, adapter and driver info are nested by value in this order, so a size
        /// change in any one of them moves all the later ones.
        /// </summary>
        public UEYE_ETH_DEVICE_INFO_HEARTBEAT infoDevHeartbeat;    //!< Device info of the heartbeat
        public UEYE_ETH_DEVICE_INFO_CONTROL infoDevControl;      //!< Device info of the control, valid only for uEye XS
        public UEYE_ETH_ADAPTER_INFO infoAdapter;          //!< Information of associated NIC adapter
        public UEYE_ETH_DRIVER_INFO infoDriver;           //!< Information of associated NIC adapter driver

    }

    #endregion
}
