/*
 * Startup payload of license strings keyed by product and hardware key/value pairs, both empty by
 * default.
 */
using System.Collections.Generic;

namespace SybeTia.CLib.Models;

public class LoadMessage
{
    public KeyValuePair<Const.Products_e, string>[] LicenseData { get; set; } = [];
    public KeyValuePair<string, string>[] HardwareData { get; set; } = [];
}
