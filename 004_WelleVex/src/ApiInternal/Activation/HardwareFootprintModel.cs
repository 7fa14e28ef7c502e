/*
 * Holds three hardware description strings together; nothing checks or requires any of them.
 */
namespace WelleVex.ApiInternal.Activation
{
    public class HardwareFootprintModel
    {
        public string ProcessorID { get; set; }
        public string BIOSVersion { get; set; }
        public string VolumeSerialNumber { get; set; }
    }
}
