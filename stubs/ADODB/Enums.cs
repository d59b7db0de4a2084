// Stand-in for the ADODB COM interop: the enums and members its callers use, with ADO's values.
namespace Interop.ADODB
{
    public enum AffectEnum { adAffectCurrent = 1, adAffectAll = 3 }
    public enum CursorTypeEnum { adOpenUnspecified = -1 }
    public enum LockTypeEnum { adLockUnspecified = -1 }
    public enum SearchDirectionEnum { adSearchForward = 1 }
    public enum PersistFormatEnum { adPersistADTG = 0 }
    public enum StringFormatEnum { adClipString = 2 }
    public enum ResyncEnum { adResyncAllValues = 2 }
    public enum SeekEnum { adSeekFirstEQ = 1 }
    public enum MarshalOptionsEnum { }
    public enum EditModeEnum { }
    public enum CursorOptionEnum { }
    public enum CursorLocationEnum { }
    public enum CompareEnum { }
    public enum CommandTypeEnum { adCmdText = 1 }
    public enum ParameterDirectionEnum { adParamInput = 1 }
    public enum ObjectStateEnum { adStateClosed = 0, adStateOpen = 1 }

    public enum DataTypeEnum
    {
        adEmpty = 0, adSmallInt = 2, adInteger = 3, adSingle = 4, adDouble = 5, adCurrency = 6, adDate = 7,
        adBSTR = 8, adBoolean = 11, adVariant = 12, adDecimal = 14, adTinyInt = 16, adUnsignedTinyInt = 17,
        adUnsignedSmallInt = 18, adUnsignedInt = 19, adBigInt = 20, adUnsignedBigInt = 21, adGuid = 72,
        adBinary = 128, adChar = 129, adWChar = 130, adNumeric = 131, adDBDate = 133, adDBTime = 134,
        adDBTimeStamp = 135, adVarChar = 200, adLongVarChar = 201, adVarWChar = 202, adLongVarWChar = 203,
        adVarBinary = 204, adLongVarBinary = 205
    }
}
