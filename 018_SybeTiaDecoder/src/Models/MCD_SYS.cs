/*
 * Supplies system values for paths under SYS. TODAY reads the clock on every property access, and
 * USER queries WINSystemInfo on every access, so nothing is cached between codes.
 */
using SybeTia.CCLib.Helpers;
using System;
using System.Text;

namespace SybeTia.Decoder.Models
{
    public class MCD_SYS
    {
        public MCD_SYS()
        {
            TODAY = new MCDSysToday();
            USER = new MCDSysUser();
        }

        public MCDSysToday TODAY { get; private set; }
        public MCDSysUser USER { get; private set; }
    }
    public class MCDSysToday
    {
        public int YYYY
        {
            get { return DateTime.Now.Year; }
        } 
        public int YY
        {
            // Parsing the two-digit text drops a leading zero, so a year ending in 05 gives 5.
            // Like MM and DD, the value is not zero-padded when converted to text.
            get { return int.Parse(DateTime.Now.ToString("yy")); }
        }
        public int MM
        {
            get { return DateTime.Now.Month; }
            
        }
        public int DD
        {
            get { return DateTime.Now.Day; }
            
        }
        public int HH
        {
            get { return DateTime.Now.Hour; }
            
        }
        public int Minute
        {
            get { return DateTime.Now.Minute; }
        }
        public int Second
        {
            get { return DateTime.Now.Second; }
        }
        public int Millisecond
        {
            get { return DateTime.Now.Millisecond; }
        }
    }
    public class MCDSysUser()
    {
        public string Username
        {
            get { return WINSystemInfo.GetUserName(); }

        }
        public string ComputerName
        {
            get { return WINSystemInfo.GetComputerName(); }
        }
        public string FullName
        {
            get { return WINSystemInfo.GetFullUserName(); }

        }
    }
}
