/*
 * Static readers of machine and user identity. Names come from Environment, the Windows ID from
 * the registry MachineGuid value, model, processor and disk serial from WMI queries, and the MAC
 * from the network adapters. Each hardware reader returns one fixed four-letter placeholder when
 * its query yields nothing and another when it throws, so callers always get a string instead of
 * an exception. GetFullUserName falls back to GetUserName on any failure.
 */
using System;
using System.Management;
using Microsoft.Win32;
using System.Net.NetworkInformation;

namespace SybeTia.CCLib.Helpers
{
    public static class WINSystemInfo
    {
        public static string GetComputerName()
        {
            return Environment.MachineName;
        }

        public static string GetComputerModel()
        {
            String retValue = "NCMD";

            try
            {
                ManagementObjectSearcher searcher = new ManagementObjectSearcher("SELECT * FROM Win32_ComputerSystem");

                // Only the first Win32_ComputerSystem row is read. A null model makes ToString
                // throw, which gives the error placeholder.
                foreach (ManagementObject queryObj in searcher.Get())
                {
                    retValue = queryObj["model"].ToString();
                    break;
                }
            }
            catch
            {
                retValue = "ECMD";
            }

            return retValue;
        }

        public static string GetWindowsID()
        {
            String retValue = "NWDS";
            try
            {
                // A missing key makes OpenSubKey return null, and the GetValue call then throws
                // into the catch. A missing value makes GetValue return null, so this method can
                // return null.
                retValue = (string)Registry.LocalMachine.OpenSubKey(@"SOFTWARE\Microsoft\Cryptography").GetValue("MachineGuid");
            }
            catch
            {
                retValue = "EWDS";
            }
            return retValue;
        }

        public static string GetUserDomainName()
        {
            return Environment.UserDomainName;
        }

        public static string GetProcessor()
        {
            String retValue = "NPRC";

            try
            {
                ManagementObjectSearcher searcher = new ManagementObjectSearcher("SELECT * FROM Win32_Processor");
                foreach (ManagementObject queryObj in searcher.Get())
                {
                    // The loop walks every property of every processor row and returns the first
                    // non-empty ProcessorId. On a machine with several processors, the first row
                    // that has one wins.
                    foreach (PropertyData PC in queryObj.Properties)
                    {
                        if (PC.Value != null && !String.IsNullOrEmpty(PC.Value.ToString()))
                        {
                            if (PC.Name == "ProcessorId")
                            {
                                return PC.Value.ToString();
                            }
                        }
                    }
                }
            }
            catch
            {
                retValue = "ERPC";
            }
            return retValue;
        }

        public static string GetHardDisk()
        {
            String retValue = "NDSK";
            try
            {
                var wmiQuery = $"SELECT * FROM Win32_PhysicalMedia";
                var wmiSearcher = new ManagementObjectSearcher(wmiQuery);

                foreach (ManagementObject volume in wmiSearcher.Get())
                {
                    // The first physical media row decides the result. A null SerialNumber throws
                    // and yields the error placeholder.
                    retValue = volume["SerialNumber"].ToString();
                    return retValue;
                }
            }
            catch
            {
                retValue = "EDSK";
            }
            return retValue;
        }

        public static string GetMacAddress()
        {
            String retValue = "NMCD";

            try
            {
                NetworkInterface[] networkInterfaces = NetworkInterface.GetAllNetworkInterfaces();

                foreach (NetworkInterface networkInterface in networkInterfaces)
                {
                    // The first adapter in enumeration order that is Up and not loopback is used.
                    // PhysicalAddress.ToString gives bare hex digits, for example 001122334455,
                    // and can be empty for adapters without an address.
                    if (networkInterface.NetworkInterfaceType != NetworkInterfaceType.Loopback &&
                        networkInterface.OperationalStatus == OperationalStatus.Up)
                    {
                        retValue = networkInterface.GetPhysicalAddress().ToString();
                        break;
                    }
                }
            }
            catch
            {
                retValue = "EMCD";
            }

            return retValue;
        }

        public static string GetUserName()
        {
            return Environment.UserName;
        }

        /// <summary>
        /// The account's full name; the user name when it can't be read.
        /// </summary>
        public static string GetFullUserName()
        {
            try
            {
                // The query filters accounts by the current user name. The first non-empty
                // FullName is returned, and any WMI failure is swallowed so control falls through
                // to the user name.
                using var searcher = new ManagementObjectSearcher($"SELECT FullName FROM Win32_UserAccount WHERE Name='{GetUserName()}'");
                foreach (var account in searcher.Get())
                    if (account["FullName"] is string fullName && fullName.Length > 0) return fullName;
            }
            catch
            {
            }
            return GetUserName();
        }


    }
}
