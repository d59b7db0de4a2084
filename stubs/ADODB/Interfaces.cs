// Stand-in for the ADODB COM interop: the interfaces the Recordset interfaces of Interop.ADODB name; no member is referenced.
namespace Interop.ADODB
{
    public interface _ADO { }
    public interface Properties { }
    public interface Fields_Deprecated { }
}
