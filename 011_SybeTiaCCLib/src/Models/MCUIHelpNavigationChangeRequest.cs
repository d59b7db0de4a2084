/*
 * Help navigation request held in public fields: a required relative link and a string-to-string
 * parameter dictionary that starts empty rather than null.
 */
using System;
using System.Collections.Generic;

namespace SybeTia.CCLib.Models
{
    public class MCUIHelpNavigationChangeRequest
    {
        public required String RelativeLink;
        public Dictionary<string, string> GetParameters = new Dictionary<string,string>();
    }
}
