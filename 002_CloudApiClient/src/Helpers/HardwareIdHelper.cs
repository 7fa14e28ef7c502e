/*
 * Builds a hardware id for this machine. Three identifying strings are gathered into a
 * HardwareFootprintModel, from WMI on Windows NT and from system files elsewhere. The model is
 * then serialised to JSON and hashed with SHA-256. The id changes whenever any of the three
 * values, or the model's JSON shape, changes.
 */
using System;
using System.IO;
using System.Linq;
using System.Management;
using System.Security.Cryptography;
using System.Text;
using Newtonsoft.Json;
using WelleVex.ApiInternal.Activation;

namespace CloudApiClient.Helpers
{
    /// <summary>
    /// This machine's hardware id: a hash of the processor, BIOS and system volume identifiers, read
    /// through WMI on Windows and from /proc, /sys and the machine id elsewhere (Mono on Linux).
    /// </summary>
    public static class HardwareIdHelper
    {
        public static string Value()
        {
            // Any platform other than Win32NT takes the file branch. A missing file gives an empty
            // string, and a cpuinfo with no line starting "model name" leaves ProcessorID null.
            var footprint = Environment.OSVersion.Platform == PlatformID.Win32NT
                ? new HardwareFootprintModel
                {
                    ProcessorID = Wmi("Win32_Processor", "ProcessorId"),
                    BIOSVersion = Wmi("Win32_BIOS", "SMBIOSBIOSVersion"),
                    VolumeSerialNumber = Wmi("Win32_LogicalDisk", "VolumeSerialNumber")
                }
                : new HardwareFootprintModel
                {
                    ProcessorID = FileText("/proc/cpuinfo").Split('\n').FirstOrDefault(line => line.StartsWith("model name")),
                    BIOSVersion = FileText("/sys/class/dmi/id/bios_version"),
                    VolumeSerialNumber = FileText("/etc/machine-id")
                };

            using (var sha = SHA256.Create())
            {
                var hash = sha.ComputeHash(Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(footprint)));
                // BitConverter writes dash-separated pairs, so removing the dashes leaves 64
                // uppercase hex digits.
                return BitConverter.ToString(hash).Replace("-", string.Empty);
            }
        }

        private static string Wmi(string wmiClass, string property)
        {
            using (var searcher = new ManagementObjectSearcher("SELECT " + property + " FROM " + wmiClass))
            {
                foreach (var item in searcher.Get())
                {
                    // Only the first WMI instance counts, such as the first logical disk found. No
                    // instances gives an empty string.
                    return Convert.ToString(item[property]);
                }
            }
            return string.Empty;
        }

        private static string FileText(string path)
        {
            return File.Exists(path) ? File.ReadAllText(path).Trim() : string.Empty;
        }
    }
}
