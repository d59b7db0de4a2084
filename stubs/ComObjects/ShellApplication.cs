// Stand-in for the Windows shell's automation object (ProgId "Shell.Application"). The code only
// creates it; it calls none of its members.
using System.Runtime.InteropServices;

namespace ComObjects
{
    [ProgId("Shell.Application")]
    public class ShellApplication
    {
    }
}
