/*
 * Holds one device's network settings as public fields: addresses, MAC, server address, four
 * ports, device type, password and hardware and software versions.
 */
namespace DrameZa
{
    class DeviceNetworkInfo
    {
        public byte[] byteIP;
        public byte[] byteGateway;
        public byte[] byteSubnet;
        public byte[] byteMACAdd;
        public byte[] byteServerIP;
        public ushort ushotPort1;
        public ushort ushotPort2;
        public ushort ushotPort3;
        public ushort ushotPort4;
        public byte[] byteDeviceType;
        public byte[] bytePassword;
        public ushort ushortHardwareVersion;
        public ushort ushortSoftwareVersion;

        /// <summary>
        /// Gives each array a fixed size so callers can fill it by index: 4 bytes for addresses and
        /// device type, 7 for the MAC field and 8 for the password. The ushort fields stay 0 until
        /// set.
        /// </summary>
        public DeviceNetworkInfo()
        {
            byteIP = new byte[4];
            byteGateway = new byte[4];
            byteSubnet = new byte[4];
            byteMACAdd = new byte[7];
            byteServerIP = new byte[4];
            byteDeviceType = new byte[4];
            bytePassword = new byte[8];
        }
    }

}
