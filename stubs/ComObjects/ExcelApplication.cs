// Stand-in for the spreadsheet program's automation object (ProgId "Excel.Application"). The
// executer only creates it, to learn that a spreadsheet program is there; it calls none of its members.
using System.Runtime.InteropServices;

namespace ComObjects
{
    [ProgId("Excel.Application")]
    public class ExcelApplication
    {
    }
}
