// Stand-in for System.Management's ManagementObject (WMI), which Mono does not implement.
// Compiled into the program only off Windows. It answers the one query License makes, the
// serial code of the system drive, with a real value of this machine: the serial of its first
// disk that reports one under /sys, else /etc/machine-id.
using System;
using System.IO;

namespace System.Management
{
    public class ManagementObject
    {
        private string _strSerial;

        public ManagementObject(string path)
        {
        }

        public void Get()
        {
            foreach (string strDisk in Directory.GetDirectories("/sys/block"))
            {
                foreach (string strFile in new string[] { "serial", "device/serial" })
                {
                    string strPath = Path.Combine(strDisk, strFile);
                    if (File.Exists(strPath) && (_strSerial = File.ReadAllText(strPath).Trim()) != "")
                        return;
                }
            }
            _strSerial = File.ReadAllText("/etc/machine-id").Trim();
        }

        public object this[string propertyName]
        {
            get { return _strSerial; }
        }
    }
}
