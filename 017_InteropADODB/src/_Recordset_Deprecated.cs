/*
 * Declares a COM-imported dual interface over an ADO Recordset object, so managed code can open,
 * navigate, edit, filter, page, batch-update and persist rows through a runtime callable wrapper.
 * No member has a managed body: each is an InternalCall stub that the runtime forwards to the COM
 * object, and each member's DispId names it for IDispatch callers. Values that cross as VARIANTs
 * are typed object and marshaled as Struct, so their concrete runtime type depends on what the COM
 * object returns. Clone, _xClone and NextRecordset return this same interface, so chained calls
 * stay on one contract.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Interop.ADODB
{
    /// <summary>
    /// ComImport and the GUID tie this interface to the COM interface identifier that the wrapper
    /// queries for. Because FDual allows direct vtable calls, the order of the member declarations
    /// below sets the slot order, and reordering, inserting or removing a member would send every
    /// later call to the wrong slot.
    /// </summary>
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.GuidAttribute("00000556-0000-0010-8000-00AA006D2EA4")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _Recordset_Deprecated : Recordset21_Deprecated
    {
        [DispId(500)]
        Properties Properties { [DispId(500), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)] get; }
        /// <summary>
        /// ComAliasName only records the type library's alias name for tools and does not change
        /// marshaling, so managed callers see a plain long here.
        /// </summary>
        [ComAliasName("Interop.ADODB.PositionEnum_Param")]
        [DispId(1000)]
        long AbsolutePosition { [DispId(1000), MethodImpl(MethodImplOptions.InternalCall)] [return: ComAliasName("Interop.ADODB.PositionEnum_Param")] get; [DispId(1000), MethodImpl(MethodImplOptions.InternalCall)] [param: In, ComAliasName("Interop.ADODB.PositionEnum_Param")] set; }
        /// <summary>
        /// The property carries no DispId of its own, but both accessors use 1001. The setter
        /// marshals its value as an IDispatch object reference, so it only accepts a COM object.
        /// </summary>
        object ActiveConnection { [DispId(1001), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Struct)] get; [DispId(1001), MethodImpl(MethodImplOptions.InternalCall)] [param: In, MarshalAs(UnmanagedType.IDispatch)] set; }
        /// <summary>
        /// This shares DispId 1001 with the ActiveConnection setter but takes a VARIANT. A value
        /// that is not a dispatch object, such as a string, is assigned through this method instead
        /// of the property setter.
        /// </summary>
        [DispId(1001)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        void let_ActiveConnection([In, MarshalAs(UnmanagedType.Struct)] object pvar);
        [DispId(1002)]
        bool BOF { [DispId(1002), MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1003)]
        object Bookmark { [DispId(1003), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Struct)] get; [DispId(1003), MethodImpl(MethodImplOptions.InternalCall)] [param: In, MarshalAs(UnmanagedType.Struct)] set; }
        [DispId(1004)]
        int CacheSize { [DispId(1004), MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(1004), MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
        [DispId(1005)]
        CursorTypeEnum CursorType { [DispId(1005), MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(1005), MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
        [DispId(1006)]
        bool EOF { [DispId(1006), MethodImpl(MethodImplOptions.InternalCall)] get; }
        /// <summary>
        /// DispId 0 is the standard default-member id, so a late-bound caller that invokes the
        /// recordset with no member name reaches Fields.
        /// </summary>
        [DispId(0)]
        Fields_Deprecated Fields { [DispId(0), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)] get; }
        [DispId(1008)]
        LockTypeEnum LockType { [DispId(1008), MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(1008), MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
        /// <summary>
        /// The managed type is long and the alias attribute is informational only, so no narrowing
        /// happens on the managed side.
        /// </summary>
        [ComAliasName("Interop.ADODB.ADO_LONGPTR")]
        [DispId(1009)]
        long MaxRecords { [DispId(1009), MethodImpl(MethodImplOptions.InternalCall)] [return: ComAliasName("Interop.ADODB.ADO_LONGPTR")] get; [DispId(1009), MethodImpl(MethodImplOptions.InternalCall)] [param: In, ComAliasName("Interop.ADODB.ADO_LONGPTR")] set; }
        [DispId(1010)]
        [ComAliasName("Interop.ADODB.ADO_LONGPTR")]
        long RecordCount { [DispId(1010), MethodImpl(MethodImplOptions.InternalCall)] [return: ComAliasName("Interop.ADODB.ADO_LONGPTR")] get; }
        /// <summary>
        /// As with ActiveConnection, the setter passes an IDispatch reference. A plain text source
        /// goes through let_Source, which shares DispId 1011 and marshals a BSTR.
        /// </summary>
        object Source { [DispId(1011), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Struct)] get; [DispId(1011), MethodImpl(MethodImplOptions.InternalCall)] [param: In, MarshalAs(UnmanagedType.IDispatch)] set; }
        [DispId(1011)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        void let_Source([In, MarshalAs(UnmanagedType.BStr)] string pvSource);
        /// <summary>
        /// Both parameters are optional VARIANTs. When a C# caller omits them, interop passes
        /// Type.Missing, which reaches COM as the standard "parameter not found" VARIANT rather
        /// than as null.
        /// </summary>
        [DispId(1012)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void AddNew([In, Optional, MarshalAs(UnmanagedType.Struct)] object FieldList, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Values);
        [DispId(1013)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void CancelUpdate();
        [DispId(1014)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Close();
        /// <summary>
        /// The default here is adAffectCurrent, so a bare Delete() affects only the current record.
        /// UpdateBatch, CancelBatch and Resync default to adAffectAll instead.
        /// </summary>
        [DispId(1015)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Delete([In] AffectEnum AffectRecords = AffectEnum.adAffectCurrent);
        /// <summary>
        /// The result comes back as an untyped VARIANT, so callers must cast it. If Rows is
        /// omitted, DefaultParameterValue supplies -1, while the omitted Start and Fields arrive as
        /// missing VARIANTs.
        /// </summary>
        [DispId(1016)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object GetRows([In, Optional, DefaultParameterValue(-1)] int Rows, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Start, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Fields);
        /// <summary>
        /// NumRecords is a signed long, so a negative count is passed through unchanged. The
        /// optional Start VARIANT is sent as missing when a caller leaves it out.
        /// </summary>
        [DispId(1017)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Move([In, ComAliasName("Interop.ADODB.ADO_LONGPTR")] long NumRecords, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Start);
        [DispId(1018)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void MoveNext();
        [DispId(1019)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void MovePrevious();
        [DispId(1020)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void MoveFirst();
        [DispId(1021)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void MoveLast();
        /// <summary>
        /// Omitted arguments become a missing VARIANT for Source and ActiveConnection, the two
        /// Unspecified enum members for cursor and lock type, and -1 for Options. Supplying
        /// ActiveConnection here is separate from the ActiveConnection property and its let_ form.
        /// </summary>
        [DispId(1022)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Open([In, Optional, MarshalAs(UnmanagedType.Struct)] object Source, [In, Optional, MarshalAs(UnmanagedType.Struct)] object ActiveConnection, [In] CursorTypeEnum CursorType = CursorTypeEnum.adOpenUnspecified, [In] LockTypeEnum LockType = LockTypeEnum.adLockUnspecified, [In] int Options = -1);
        [DispId(1023)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Requery([In] int Options = -1);
        /// <summary>
        /// FHidden hides this member from type-library browsers. The call still dispatches normally
        /// through its vtable slot or its DispId.
        /// </summary>
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [DispId(1610809378)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void _xResync([In] AffectEnum AffectRecords = AffectEnum.adAffectAll);
        [DispId(1025)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Update([In, Optional, MarshalAs(UnmanagedType.Struct)] object Fields, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Values);
        [ComAliasName("Interop.ADODB.PositionEnum_Param")]
        [DispId(1047)]
        long AbsolutePage { [DispId(1047), MethodImpl(MethodImplOptions.InternalCall)] [return: ComAliasName("Interop.ADODB.PositionEnum_Param")] get; [DispId(1047), MethodImpl(MethodImplOptions.InternalCall)] [param: In, ComAliasName("Interop.ADODB.PositionEnum_Param")] set; }
        [DispId(1026)]
        EditModeEnum EditMode { [DispId(1026), MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1030)]
        object Filter { [DispId(1030), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Struct)] get; [DispId(1030), MethodImpl(MethodImplOptions.InternalCall)] [param: In, MarshalAs(UnmanagedType.Struct)] set; }
        [DispId(1050)]
        [ComAliasName("Interop.ADODB.ADO_LONGPTR")]
        long PageCount { [DispId(1050), MethodImpl(MethodImplOptions.InternalCall)] [return: ComAliasName("Interop.ADODB.ADO_LONGPTR")] get; }
        [DispId(1048)]
        int PageSize { [DispId(1048), MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(1048), MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
        [DispId(1031)]
        string Sort { [DispId(1031), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1031), MethodImpl(MethodImplOptions.InternalCall)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(1029)]
        int Status { [DispId(1029), MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1054)]
        int State { [DispId(1054), MethodImpl(MethodImplOptions.InternalCall)] get; }
        /// <summary>
        /// This hidden clone takes no lock-type argument, unlike Clone further down, and returns
        /// the same interface type.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809392)]
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [return: MarshalAs(UnmanagedType.Interface)]
        _Recordset_Deprecated _xClone();
        /// <summary>
        /// UpdateBatch and CancelBatch both default to adAffectAll. A call with no arguments
        /// therefore covers every pending record rather than only the current one.
        /// </summary>
        [DispId(1035)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void UpdateBatch([In] AffectEnum AffectRecords = AffectEnum.adAffectAll);
        [DispId(1049)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void CancelBatch([In] AffectEnum AffectRecords = AffectEnum.adAffectAll);
        [DispId(1051)]
        CursorLocationEnum CursorLocation { [DispId(1051), MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(1051), MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
        /// <summary>
        /// RecordsAffected is an optional out VARIANT that receives the count. The returned wrapper
        /// is a separate COM object that the caller now holds.
        /// </summary>
        [DispId(1052)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        _Recordset_Deprecated NextRecordset([Optional, MarshalAs(UnmanagedType.Struct)] out object RecordsAffected);
        [DispId(1036)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool Supports([In] CursorOptionEnum CursorOptions);
        /// <summary>
        /// IndexerName renames the emitted indexer to Collect, and DispId -8 is the standard
        /// collect id. Index is a VARIANT, so both a name and a position pass through the same
        /// accessor.
        /// </summary>
        [IndexerName("Collect")]
        [DispId(-8)]
        object this[[In, MarshalAs(UnmanagedType.Struct)] object Index]
        {
            [DispId(-8)]
            [TypeLibFunc(TypeLibFuncFlags.FHidden)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Struct)]
            get;
            [DispId(-8)]
            [TypeLibFunc(TypeLibFuncFlags.FHidden)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            [param: MarshalAs(UnmanagedType.Struct)]
            set;
        }
        [DispId(1053)]
        MarshalOptionsEnum MarshalOptions { [DispId(1053), MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(1053), MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
        /// <summary>
        /// Omitted trailing arguments become SkipRecords 0, a forward search and a missing Start
        /// VARIANT. Only Criteria is required, and it is marshaled as a BSTR.
        /// </summary>
        [DispId(1058)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Find([In, MarshalAs(UnmanagedType.BStr)] string Criteria, [In, Optional, DefaultParameterValue(0L), ComAliasName("Interop.ADODB.ADO_LONGPTR")] long SkipRecords, [In, Optional, DefaultParameterValue(SearchDirectionEnum.adSearchForward)] SearchDirectionEnum SearchDirection, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Start);
        [DispId(1055)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Cancel();
        /// <summary>
        /// Unlike ActiveConnection and Source, this value crosses as a raw IUnknown, so any COM
        /// object is accepted without an IDispatch requirement.
        /// </summary>
        [DispId(1056)]
        object DataSource { [DispId(1056), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IUnknown)] get; [DispId(1056), MethodImpl(MethodImplOptions.InternalCall)] [param: In, MarshalAs(UnmanagedType.IUnknown)] set; }
        [DispId(1610874883)]
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void _xSave([In, MarshalAs(UnmanagedType.BStr)] string FileName = "", [In] PersistFormatEnum PersistFormat = PersistFormatEnum.adPersistADTG);
        /// <summary>
        /// ActiveCommand is read-only and crosses as an IDispatch reference typed object, so
        /// callers must cast it to the interface they expect.
        /// </summary>
        [DispId(1061)]
        object ActiveCommand { [DispId(1061), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
        [DispId(1063)]
        bool StayInSync { [DispId(1063), MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(1063), MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
        /// <summary>
        /// With no arguments, this formats with adClipString and passes -1 for NumRows. Each
        /// delimiter and the null text go across as separate BSTRs.
        /// </summary>
        [DispId(1062)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetString([In] StringFormatEnum StringFormat = StringFormatEnum.adClipString, [In] int NumRows = -1, [In, MarshalAs(UnmanagedType.BStr)] string ColumnDelimeter = "", [In, MarshalAs(UnmanagedType.BStr)] string RowDelimeter = "", [In, MarshalAs(UnmanagedType.BStr)] string NullExpr = "");
        [DispId(1064)]
        string DataMember { [DispId(1064), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1064), MethodImpl(MethodImplOptions.InternalCall)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }
        /// <summary>
        /// Both bookmarks are VARIANTs, the same form the Bookmark property reads and writes. The
        /// comparison result comes back as a CompareEnum value rather than as an integer.
        /// </summary>
        [DispId(1065)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        CompareEnum CompareBookmarks([In, MarshalAs(UnmanagedType.Struct)] object Bookmark1, [In, MarshalAs(UnmanagedType.Struct)] object Bookmark2);
        /// <summary>
        /// When LockType is omitted, adLockUnspecified is sent. Each call yields a new wrapper over
        /// whatever object the COM side returns.
        /// </summary>
        [DispId(1034)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        _Recordset_Deprecated Clone([In] LockTypeEnum LockType = LockTypeEnum.adLockUnspecified);
        /// <summary>
        /// This has the same default scope as UpdateBatch and adds a second enum that selects which
        /// values are refreshed.
        /// </summary>
        [DispId(1024)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Resync([In] AffectEnum AffectRecords = AffectEnum.adAffectAll, [In] ResyncEnum ResyncValues = ResyncEnum.adResyncAllValues);
        /// <summary>
        /// KeyValues is a single VARIANT, so one key value or an array of them passes through the
        /// same parameter. SeekOption defaults to adSeekFirstEQ.
        /// </summary>
        [DispId(1066)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Seek([In, MarshalAs(UnmanagedType.Struct)] object KeyValues, [In] SeekEnum SeekOption = SeekEnum.adSeekFirstEQ);
        [DispId(1067)]
        string Index { [DispId(1067), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1067), MethodImpl(MethodImplOptions.InternalCall)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }
        /// <summary>
        /// Unlike the hidden _xSave, which takes a file name as a BSTR, Destination is a VARIANT,
        /// so it can hold either a string or an object. Both default the format to adPersistADTG.
        /// </summary>
        [DispId(1057)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Save([In, Optional, MarshalAs(UnmanagedType.Struct)] object Destination, [In] PersistFormatEnum PersistFormat = PersistFormatEnum.adPersistADTG);
    }
}
