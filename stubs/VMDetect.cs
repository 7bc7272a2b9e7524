// Stand-in for the VMDetect tool, which no registry serves: it tells a virtual machine by the
// vendor and product strings of the machine's DMI table, read from /sys/class/dmi/id or from the
// folder that VMDETECT_DMI_DIR names. A missing file counts as a physical machine.
using System;
using System.IO;

namespace COM.Tools.VMDetect
{
    public static class VMDetect
    {
        public static bool IsInsideVMWare
        {
            get { return Dmi("sys_vendor").StartsWith("VMware", StringComparison.OrdinalIgnoreCase); }
        }

        /// <summary>A Microsoft virtual machine: Virtual PC, Virtual Server or Hyper-V.</summary>
        public static bool IsInsideVPC
        {
            get { return Dmi("sys_vendor").StartsWith("Microsoft", StringComparison.OrdinalIgnoreCase) && Dmi("product_name").StartsWith("Virtual Machine", StringComparison.OrdinalIgnoreCase); }
        }

        private static string Dmi(string name)
        {
            string file = Path.Combine(Environment.GetEnvironmentVariable("VMDETECT_DMI_DIR") ?? "/sys/class/dmi/id", name);
            return File.Exists(file) ? File.ReadAllText(file).Trim() : "";
        }
    }
}
