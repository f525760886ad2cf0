using System;
using System.Management;

namespace RenveTec
{
    public class License
    {
        /// <summary>
        /// Reads the serial code of this machine's hard disk, the code the license file lists
        /// </summary>
        /// <returns>Serial code of the system drive</returns>
        public static string GetSerialCode()
        {
            ManagementObject disk = new ManagementObject("win32_logicaldisk.deviceid=\"c:\"");
            disk.Get();
            return disk["VolumeSerialNumber"].ToString();
        }
    }
}
