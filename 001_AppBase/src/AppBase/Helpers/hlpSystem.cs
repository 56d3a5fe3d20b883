using System;
using System.IO;
using System.Linq;
using System.Management;

namespace APPBASE.Helpers
{
    public class hlpSystem
    {
        /// <summary>
        /// Processor bits 0-31 of the CPUID leaf 1 EDX register, named as /proc/cpuinfo names them.
        /// </summary>
        private static readonly string[] EDX_FLAGS = ("fpu vme de pse tsc msr pae mce cx8 apic - sep mtrr pge mca cmov " +
            "pat pse36 pn clflush - dts acpi mmx fxsr sse sse2 ss ht tm ia64 pbe").Split(' ');

        /// <summary>
        /// The processor id of this machine (Win32_Processor.ProcessorId: CPUID leaf 1 EDX and EAX in
        /// hex). Where WMI cannot run (Mono on Linux) the same id is worked out from /proc/cpuinfo.
        /// </summary>
        public static string getCPUID()
        {
            try
            {
                foreach (ManagementObject mo in new ManagementClass("win32_processor").GetInstances())
                {
                    return mo.Properties["processorID"].Value.ToString();
                }
            }
            catch (Exception)
            {
            }
            return getCPUID_cpuinfo();
        }

        private static string getCPUID_cpuinfo()
        {
            string[] laLines = File.ReadAllLines("/proc/cpuinfo");
            Func<string, string> lsValue = psKey => laLines.Where(l => l.Split(':')[0].Trim() == psKey)
                .Select(l => l.Substring(l.IndexOf(':') + 1).Trim()).FirstOrDefault() ?? "";
            int lnFamily, lnModel, lnStepping;
            int.TryParse(lsValue("cpu family"), out lnFamily);
            int.TryParse(lsValue("model"), out lnModel);
            int.TryParse(lsValue("stepping"), out lnStepping);
            // Signature: stepping, model, family, extended model, extended family.
            uint lnEAX = (uint)((lnStepping & 0xF) | (lnModel & 0xF) << 4 | Math.Min(lnFamily, 15) << 8
                | (lnModel >> 4) << 16 | Math.Max(lnFamily - 15, 0) << 20);
            string[] laFlags = lsValue("flags").Split(' ');
            uint lnEDX = 0;
            for (int i = 0; i < 32; i++)
            {
                if (laFlags.Contains(EDX_FLAGS[i])) lnEDX |= 1u << i;
            }
            return lnEDX.ToString("X8") + lnEAX.ToString("X8");
        }
    }
}
