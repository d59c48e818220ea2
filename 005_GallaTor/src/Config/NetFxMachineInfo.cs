/*
 * Builds a snapshot of the host machine and formats it as text. The constructor does all the
 * collecting: OS details from OSVersionInfo, the CPU name and total memory from WMI queries,
 * screen size and scaling from MonitorInfo, and .NET Framework status from the registry. Framework
 * detection runs in two passes, and their order matters. DetectNetFx first sets the pre-4.5
 * statuses from install flags. DetectNetFx45 then ranks the v4 Release value and may raise the 4.0
 * Client and Full statuses left by the first pass. BuildAllPropertiesMessage appends every
 * collected value after the base class text.
 */
using RegistreWindows = GallaTor.Common.RegistreWindows;
using GallaTor.Extensions;
using Microsoft.Win32;
using System;
using System.Globalization;
using System.Management;
using System.Text;

namespace GallaTor.Config
{
    /// <summary>
    /// Every property has a private setter and is assigned only in the constructor or in the
    /// detection methods it calls. Any NetFx status that no detection step assigns keeps the enum's
    /// default value.
    /// </summary>
    public class NetFxMachineInfo : MachineInfo
    {

        public string OSName { get; private set; }

        public string OSEdition { get; private set; }

        public string OSServicePack { get; private set; }

        public string OSVersion { get; private set; }

        public SoftwareArchitecture OSArchitecture { get; private set; }

        public string CpuName { get; private set; }

        /// <summary>
        /// Holds a formatted size string produced by ToByteSizeToString, not a raw byte count.
        /// </summary>
        public string PhysicalMemory { get; private set; }

        /// <summary>
        /// Holds the physical screen size as "WIDTHxHEIGHT", formatted with the invariant culture.
        /// </summary>
        public string ScreenResolution { get; private set; }

        public float ScreenScaling { get; private set; }

        public NetFxStatus NetFx10 { get; private set; }

        public NetFxStatus NetFx11 { get; private set; }

        public NetFxStatus NetFx20 { get; private set; }

        public NetFxStatus NetFx30 { get; private set; }

        public NetFxStatus NetFx35 { get; private set; }

        public NetFxStatus NetFx40Client { get; private set; }

        public NetFxStatus NetFx40Full { get; private set; }

        public NetFxStatus NetFx45 { get; private set; }

        public NetFxStatus NetFx451 { get; private set; }

        public NetFxStatus NetFx452 { get; private set; }

        public NetFxStatus NetFx46 { get; private set; }

        public NetFxStatus NetFx461 { get; private set; }

        public NetFxStatus NetFx462 { get; private set; }

        public NetFxStatus NetFx47 { get; private set; }

        public NetFxStatus NetFx471 { get; private set; }

        public NetFxStatus NetFx472 { get; private set; }

        public NetFxStatus NetFx48 { get; private set; }

        /// <summary>
        /// Set only when the v4 Full Release value is greater than the last 4.8 release number that
        /// CheckNetFx45Next is given.
        /// </summary>
        public NetFxStatus NetFxVNext { get; private set; }

        public NetFxMachineInfo()
        {
            // Collect OS Info
            this.OSName = GallaTor.Common.OSVersionInfo.Name;
            this.OSEdition = GallaTor.Common.OSVersionInfo.Edition;
            this.OSServicePack = GallaTor.Common.OSVersionInfo.ServicePack;
            this.OSVersion = GallaTor.Common.OSVersionInfo.VersionString;
            // OSBits is stored as a SoftwareArchitecture value; the other OS fields are copied as
            // strings.
            this.OSArchitecture = GallaTor.Common.OSVersionInfo.OSBits;

            using (ManagementObjectSearcher worker = new ManagementObjectSearcher("select Name from Win32_Processor"))
            {
                // On a machine that reports several processors, each pass overwrites CpuName, so
                // the last one returned wins. If the query returns nothing, CpuName stays null.
                foreach (ManagementObject info in worker.Get())
                {
                    this.CpuName = info["Name"].ToString();
                }
            }
            using (ManagementObjectSearcher worker2 = new ManagementObjectSearcher("select Capacity from Win32_PhysicalMemory"))
            {
                // The running total is in bytes, summed over every memory module WMI reports. With
                // no modules it stays 0.
                ulong temp = 0;
                foreach (ManagementObject info in worker2.Get())
                {
                    temp += Convert.ToUInt64(info["Capacity"], CultureInfo.InvariantCulture);
                }
                // The unsigned total is converted to long before formatting. Convert.ToInt64
                // throws OverflowException for totals above long.MaxValue.
                this.PhysicalMemory = Convert.ToInt64(temp, CultureInfo.InvariantCulture).ToByteSizeToString(1);
            }

            this.ScreenResolution = "{0}x{1}".ToFormatInvariant(GallaTor.Config.MonitorInfo.PhysicalScreenSize.Width, GallaTor.Config.MonitorInfo.PhysicalScreenSize.Height);
            this.ScreenScaling = GallaTor.Config.MonitorInfo.ScreenScalingFactor;

            // DetectNetFx45 compares NetFx40Client and NetFx40Full against NotInstalled, so it
            // must run after DetectNetFx has set them.
            DetectNetFx();
            DetectNetFx45();
        }

        /// <summary>
        /// The base class text comes first, followed by three blank-line-separated groups: OS,
        /// hardware, and framework statuses.
        /// </summary>
        protected override string BuildAllPropertiesMessage()
        {
            var message = new StringBuilder();

            message.Append(base.BuildAllPropertiesMessage());

            message.AppendLine("OSName : {0}".ToFormatInvariant(this.OSName));
            message.AppendLine("OSEdition : {0}".ToFormatInvariant(this.OSEdition));
            message.AppendLine("OSServicePack : {0}".ToFormatInvariant(this.OSServicePack));
            message.AppendLine("OSVersion : {0}".ToFormatInvariant(this.OSVersion));
            message.AppendLine("OSArchitecture : {0}".ToFormatInvariant(this.OSArchitecture));
            message.AppendLine();
            message.AppendLine("CpuName : {0}".ToFormatInvariant(this.CpuName));
            message.AppendLine("PhysicalMemory : {0}".ToFormatInvariant(this.PhysicalMemory));
            message.AppendLine("ScreenResolution : {0}".ToFormatInvariant(this.ScreenResolution));
            message.AppendLine("ScreenScaling : {0}".ToFormatInvariant(this.ScreenScaling));
            message.AppendLine();
            message.AppendLine("NetFx10 : {0}".ToFormatInvariant(this.NetFx10));
            message.AppendLine("NetFx11 : {0}".ToFormatInvariant(this.NetFx11));
            message.AppendLine("NetFx20 : {0}".ToFormatInvariant(this.NetFx20));
            message.AppendLine("NetFx30 : {0}".ToFormatInvariant(this.NetFx30));
            message.AppendLine("NetFx35 : {0}".ToFormatInvariant(this.NetFx35));
            message.AppendLine("NetFx40Client : {0}".ToFormatInvariant(this.NetFx40Client));
            message.AppendLine("NetFx40Full : {0}".ToFormatInvariant(this.NetFx40Full));
            message.AppendLine("NetFx45 : {0}".ToFormatInvariant(this.NetFx45));
            message.AppendLine("NetFx451 : {0}".ToFormatInvariant(this.NetFx451));
            message.AppendLine("NetFx452 : {0}".ToFormatInvariant(this.NetFx452));
            message.AppendLine("NetFx46 : {0}".ToFormatInvariant(this.NetFx46));
            message.AppendLine("NetFx461 : {0}".ToFormatInvariant(this.NetFx461));
            message.AppendLine("NetFx462 : {0}".ToFormatInvariant(this.NetFx462));
            message.AppendLine("NetFx47 : {0}".ToFormatInvariant(this.NetFx47));
            message.AppendLine("NetFx471 : {0}".ToFormatInvariant(this.NetFx471));
            message.AppendLine("NetFx472 : {0}".ToFormatInvariant(this.NetFx472));
            message.AppendLine("NetFx48 : {0}".ToFormatInvariant(this.NetFx48));
            message.AppendLine("NetFxVNext : {0}".ToFormatInvariant(this.NetFxVNext));

            message.AppendLine();

            return message.ToString();
        }

        /// <summary>
        /// All seven registry flags are read up front. They are then applied from newest to oldest,
        /// so an older version's block runs last and overrides what a newer block wrote. For
        /// example, with 4.0 Full and 2.0 both present, the Full block sets NetFx20 to
        /// NotInstalled. The later Net20 block then sets it to Installed.
        /// </summary>
        private void DetectNetFx()
        {
            // Version 1.0 is detected by whether a value named "3705" exists under the policy key.
            // The others compare their Install value with 1.
            bool Net10 = GallaTor.Common.RegistreWindows.RegistryValueExists(Microsoft.Win32.RegistryHive.LocalMachine, @"Software\Microsoft\.NET Framework\Policy\v1.0", "3705");
            bool Net11 = GallaTor.Common.RegistreWindows.RegistryCheckValue(RegistryHive.LocalMachine, @"SOFTWARE\Microsoft\NET Framework Setup\NDP\v1.1.4322", "Install", 1);
            bool Net20 = GallaTor.Common.RegistreWindows.RegistryCheckValue(RegistryHive.LocalMachine, @"SOFTWARE\Microsoft\NET Framework Setup\NDP\v2.0.50727", "Install", 1);
            bool Net30 = GallaTor.Common.RegistreWindows.RegistryCheckValue(RegistryHive.LocalMachine, @"SOFTWARE\Microsoft\NET Framework Setup\NDP\v3.0", "Install", 1);
            bool Net35 = GallaTor.Common.RegistreWindows.RegistryCheckValue(RegistryHive.LocalMachine, @"SOFTWARE\Microsoft\NET Framework Setup\NDP\v3.5", "Install", 1);
            bool Net40Client = GallaTor.Common.RegistreWindows.RegistryCheckValue(RegistryHive.LocalMachine, @"SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Client", "Install", 1);
            bool Net40Full = GallaTor.Common.RegistreWindows.RegistryCheckValue(RegistryHive.LocalMachine, @"SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Full", "Install", 1);

            // Full marks Client as Compatible. If the Client flag is also set, the next block
            // changes Client to Installed.
            if (Net40Full)
            {
                this.NetFx10 = NetFxStatus.NotInstalled;
                this.NetFx11 = NetFxStatus.NotInstalled;
                this.NetFx20 = NetFxStatus.NotInstalled;
                this.NetFx30 = NetFxStatus.NotInstalled;
                this.NetFx35 = NetFxStatus.NotInstalled;
                this.NetFx40Client = NetFxStatus.Compatible;
                this.NetFx40Full = NetFxStatus.Installed;
            }
            // Client alone never touches NetFx40Full, so Full keeps whatever value it had before
            // this method.
            if (Net40Client)
            {
                this.NetFx10 = NetFxStatus.NotInstalled;
                this.NetFx11 = NetFxStatus.NotInstalled;
                this.NetFx20 = NetFxStatus.NotInstalled;
                this.NetFx30 = NetFxStatus.NotInstalled;
                this.NetFx35 = NetFxStatus.NotInstalled;
                this.NetFx40Client = NetFxStatus.Installed;
            }
            // A 3.5 install marks 2.0 and 3.0 as Compatible. If their own flags are set, the Net30
            // and Net20 blocks below raise them to Installed.
            if (Net35)
            {
                this.NetFx10 = NetFxStatus.NotInstalled;
                this.NetFx11 = NetFxStatus.NotInstalled;
                this.NetFx20 = NetFxStatus.Compatible;
                this.NetFx30 = NetFxStatus.Compatible;
                this.NetFx35 = NetFxStatus.Installed;
            }
            if (Net30)
            {
                this.NetFx10 = NetFxStatus.NotInstalled;
                this.NetFx11 = NetFxStatus.NotInstalled;
                this.NetFx20 = NetFxStatus.Compatible;
                this.NetFx30 = NetFxStatus.Installed;
            }
            if (Net20)
            {
                this.NetFx10 = NetFxStatus.NotInstalled;
                this.NetFx11 = NetFxStatus.NotInstalled;
                this.NetFx20 = NetFxStatus.Installed;
            }
            if (Net11)
            {
                this.NetFx10 = NetFxStatus.NotInstalled;
                this.NetFx11 = NetFxStatus.Installed;
            }
            // Net10 runs last, so a present 1.0 value always ends as Installed, even after newer
            // blocks set it to NotInstalled.
            if (Net10)
            {
                this.NetFx10 = NetFxStatus.Installed;
            }

        }

        /// <summary>
        /// reference : https://msdn.microsoft.com/en-us/library/hh925568.aspx#net_b
        /// </summary>
        private void DetectNetFx45()
        {

            // Default Version 
            int release = 0;
            //bool check1 : test net45 release is exist
            bool check1 = CheckNetFx45(378389);
            // Each check that matches overwrites release, so the highest matching rank wins. Zero
            // means no known 4.5+ Release value was found. For example, a Release of 461814
            // matches only check9, so release becomes 9.
            if (check1) { release = 1; }
            //bool check2 : test net451 release is exist
            bool check2 = CheckNetFx45(378675, 378758);
            if (check2) { release = 2; }
            //bool check3 : test net452 release is exist
            bool check3 = CheckNetFx45(379893);
            if (check3) { release = 3; }
            //bool check4 : test net46 release is exist
            bool check4 = CheckNetFx45(393295, 393297);
            if (check4) { release = 4; }
            //bool check5 : test net461 release is exist
            bool check5 = CheckNetFx45(394254,
                                       394271);
            // Ranks 1 to 10 follow the order of the checks, each a list of candidate Release
            // values passed to CheckNetFx45.
            if (check5) { release = 5; }
            //bool check6 : test net462 release is exist
            bool check6 = CheckNetFx45(394802, 394806);
            if (check6) { release = 6; }
            //bool check7 : test net47 release is exist
            bool check7 = CheckNetFx45(460798, 460805);
            if (check7) { release = 7; }
            //bool check8 : test net471 release is exist
            bool check8 = CheckNetFx45(461308, 461310);
            if (check8) { release = 8; }
            //bool check9 : test net472 release is exist
            bool check9 = CheckNetFx45(461814, 461808, 461814);
            if (check9) { release = 9; }
            //bool check10 : test net48 release is exist
            bool check10 = CheckNetFx45(528040, 528049, 528372, 528449);
            if (check10) { release = 10; }
            //bool check11 : test net5 release is exist
            bool check11 = CheckNetFx45Next(528449);
            // The special rank 100 stands for any Full Release value greater than 528449. Because
            // 100 is above every other rank, all 4.5 to 4.8 statuses become Compatible as well. A
            // Release of exactly 528449 matches check10 and stays at rank 10.
            if (check11) { release = 100; }

            //Net Client Installed
            if (this.NetFx40Client == NetFxStatus.NotInstalled && release >= 1) { this.NetFx40Client = NetFxStatus.Compatible; }
            //Net Full Installed
            if (this.NetFx40Full == NetFxStatus.NotInstalled && release >= 1) { this.NetFx40Full = NetFxStatus.Compatible; }

            //Net Version 4.5
            if (release == 1) { this.NetFx45 = NetFxStatus.Installed; }
            // Each version from 4.5 up becomes Installed when release equals its rank and
            // Compatible when release is higher. Lower ranks leave it unchanged. Before this, any
            // 4.0 status still NotInstalled is raised to Compatible once release is 1 or more.
            // With release 9, statuses 4.5 through 4.7.1 are Compatible, 4.7.2 is Installed, and
            // 4.8 and VNext are untouched.
            if (release > 1) { this.NetFx45 = NetFxStatus.Compatible; }

            //Net Version 4.5.1
            if (release == 2) { this.NetFx451 = NetFxStatus.Installed; }
            if (release > 2) { this.NetFx451 = NetFxStatus.Compatible; }

            //Net Version 4.5.2
            if (release == 3) { this.NetFx452 = NetFxStatus.Installed; }
            if (release > 3) { this.NetFx452 = NetFxStatus.Compatible; }

            //Net Version 4.6
            if (release == 4) { this.NetFx46 = NetFxStatus.Installed; }
            if (release > 4) { this.NetFx46 = NetFxStatus.Compatible; }

            //Net Version 4.6.1
            if (release == 5) { this.NetFx461 = NetFxStatus.Installed; }
            if (release > 5) { this.NetFx461 = NetFxStatus.Compatible; }

            //Net Version 4.6.2
            if (release == 6) { this.NetFx462 = NetFxStatus.Installed; }
            if (release > 6) { this.NetFx462 = NetFxStatus.Compatible; }

            //Net Version 4.7
            if (release == 7) { this.NetFx47 = NetFxStatus.Installed; }
            if (release > 7) { this.NetFx47 = NetFxStatus.Compatible; }

            //Net Version 4.7.1
            if (release == 8) { this.NetFx471 = NetFxStatus.Installed; }
            if (release > 8) { this.NetFx471 = NetFxStatus.Compatible; }

            //Net Version 4.7.2
            if (release == 9) { this.NetFx472 = NetFxStatus.Installed; }
            if (release > 9) { this.NetFx472 = NetFxStatus.Compatible; }

            //Net Version 4.8
            if (release == 10) { this.NetFx48 = NetFxStatus.Installed; }
            if (release > 10) { this.NetFx48 = NetFxStatus.Compatible; }

            //Net Version 5
            if (release == 100) { this.NetFxVNext = NetFxStatus.Installed; }
        }

        /// <summary>
        /// Intégration de versions NET 4.5+
        /// </summary>
        /// <param name="releaseNumber"></param>
        /// <returns></returns>
        private static bool CheckNetFx45(params int[] releaseNumber)
        {
            // For each candidate in order, the Full key is tried before the Client key, and the
            // first match returns true. An empty argument list returns false.
            foreach (int numver in releaseNumber)
            {
                if (RegistreWindows.RegistryCheckValue(RegistryHive.LocalMachine, @"SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Full", "Release", numver))
                {
                    return true;
                }

                // The Client key is checked too, so a Release value under either v4 subkey counts.
                if (RegistreWindows.RegistryCheckValue(RegistryHive.LocalMachine, @"SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Client", "Release", numver))
                {
                    return true;
                }
            }

            // Reached only when no candidate matched under either key.
            return false;
        }


        /// <summary>
        /// Intégration de .Net5 (version .net5= dernière version Net 4.8)
        /// </summary>
        /// <param name="lastReleaseNumber"></param>
        /// <returns></returns>
        private static bool CheckNetFx45Next(int lastReleaseNumber)
        {
            // Unlike CheckNetFx45, only the Full key is read here, and its raw value is fetched
            // rather than compared against fixed numbers.
            object newRelease = RegistreWindows.RegistryGetValue(RegistryHive.LocalMachine, @"SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Full", "Release");
            if (newRelease == null)
            {
                // A missing Release value returns false, so NetFxVNext is never set in that case.
                return false;
            }
            else
            {
                // The value is converted through its string form with ToInt, then compared
                // strictly. With a limit of 528449, a value of 528449 returns false and 528500
                // returns true.
                int releasenumber = newRelease.ToString().ToInt();
                return (releasenumber > lastReleaseNumber);
            }
        }


    }
}
