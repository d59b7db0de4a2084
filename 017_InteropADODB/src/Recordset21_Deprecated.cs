/*
 * Declares the managed view of a COM recordset interface, so the runtime can wrap the native
 * object and send each call to it. None of the InternalCall members has a managed body. An
 * early-bound call reaches its native method by the slot set from declaration order. A late-bound
 * call through IDispatch is routed by each member's DispId. Arguments and results cross the
 * boundary as VARIANT (MarshalAs Struct), BSTR, IUnknown or IDispatch, exactly as each attribute
 * states. Results that are recordsets come back as new wrapped `_Recordset_Deprecated` interface
 * pointers rather than as copies.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Interop.ADODB;

/// <summary>
/// The Guid is the interface identifier the runtime asks the native object for. The flags mark the
/// interface as dual, so it is callable through both the vtable and IDispatch, and hide it from
/// object browsers. Members must keep their declared order, because moving one shifts every later
/// vtable slot and an early-bound call would then land on the wrong native method.
/// </summary>
[ComImport]
[Guid("00000555-0000-0010-8000-00AA006D2EA4")]
[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FHidden)]
public interface Recordset21_Deprecated : Recordset20_Deprecated
{
    /// <summary>
    /// The getter hands back an interface pointer, which the runtime wraps for the caller.
    /// </summary>
    [DispId(500)]
    Properties Properties
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(500)]
        [return: MarshalAs(UnmanagedType.Interface)]
        get;
    }

    /// <summary>
    /// The alias only records the COM type name. On the managed side the position is a plain 64-bit
    /// value in both directions.
    /// </summary>
    [DispId(1000)]
    [ComAliasName("Interop.ADODB.PositionEnum_Param")]
    long AbsolutePosition
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1000)]
        [return: ComAliasName("Interop.ADODB.PositionEnum_Param")]
        get;
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1000)]
        [param: In]
        [param: ComAliasName("Interop.ADODB.PositionEnum_Param")]
        set;
    }

    /// <summary>
    /// The property carries no DispId of its own, and both accessors use 1001, as does
    /// `let_ActiveConnection`. The setter marshals its argument as IDispatch, so it passes an
    /// object reference. The getter returns whatever VARIANT the component holds.
    /// </summary>
    object ActiveConnection
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1001)]
        [return: MarshalAs(UnmanagedType.Struct)]
        get;
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1001)]
        [param: In]
        [param: MarshalAs(UnmanagedType.IDispatch)]
        set;
    }

    /// <summary>
    /// SpecialName plus the shared DispId 1001 make this the by-value put for `ActiveConnection`,
    /// next to the by-reference setter. Any value that fits in a VARIANT goes here, not just a
    /// dispatch object.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [SpecialName]
    [DispId(1001)]
    void let_ActiveConnection([In][MarshalAs(UnmanagedType.Struct)] object pvar);

    [DispId(1002)]
    bool BOF
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1002)]
        get;
    }

    /// <summary>
    /// The bookmark crosses as an opaque VARIANT. `CompareBookmarks` takes two such values.
    /// </summary>
    [DispId(1003)]
    object Bookmark
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1003)]
        [return: MarshalAs(UnmanagedType.Struct)]
        get;
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1003)]
        [param: In]
        [param: MarshalAs(UnmanagedType.Struct)]
        set;
    }

    [DispId(1004)]
    int CacheSize
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1004)]
        get;
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1004)]
        [param: In]
        set;
    }

    [DispId(1005)]
    CursorTypeEnum CursorType
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1005)]
        get;
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1005)]
        [param: In]
        set;
    }

    [DispId(1006)]
    bool EOF
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1006)]
        get;
    }

    /// <summary>
    /// DispId 0 makes `Fields` the default member, so a late-bound caller that invokes the object
    /// with no member name reaches it.
    /// </summary>
    [DispId(0)]
    Fields_Deprecated Fields
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0)]
        [return: MarshalAs(UnmanagedType.Interface)]
        get;
    }

    [DispId(1008)]
    LockTypeEnum LockType
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1008)]
        get;
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1008)]
        [param: In]
        set;
    }

    /// <summary>
    /// The `ADO_LONGPTR` alias maps to a managed 64-bit value, here and on `RecordCount`,
    /// `PageCount`, `Move` and `Find`.
    /// </summary>
    [DispId(1009)]
    [ComAliasName("Interop.ADODB.ADO_LONGPTR")]
    long MaxRecords
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1009)]
        [return: ComAliasName("Interop.ADODB.ADO_LONGPTR")]
        get;
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1009)]
        [param: In]
        [param: ComAliasName("Interop.ADODB.ADO_LONGPTR")]
        set;
    }

    [DispId(1010)]
    [ComAliasName("Interop.ADODB.ADO_LONGPTR")]
    long RecordCount
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1010)]
        [return: ComAliasName("Interop.ADODB.ADO_LONGPTR")]
        get;
    }

    /// <summary>
    /// Same split as `ActiveConnection`. The setter passes an IDispatch reference, while
    /// `let_Source`, sharing DispId 1011, puts a BSTR string by value.
    /// </summary>
    object Source
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1011)]
        [return: MarshalAs(UnmanagedType.Struct)]
        get;
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1011)]
        [param: In]
        [param: MarshalAs(UnmanagedType.IDispatch)]
        set;
    }

    /// <summary>
    /// Use this to pass text as the source. The property setter accepts only something marshaled as
    /// IDispatch.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [SpecialName]
    [DispId(1011)]
    void let_Source([In][MarshalAs(UnmanagedType.BStr)] string pvSource);

    /// <summary>
    /// Both arguments are optional VARIANTs. When a C# caller leaves one out, a missing-argument
    /// marker is sent in its place.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1012)]
    void AddNew([In][Optional][MarshalAs(UnmanagedType.Struct)] object FieldList, [In][Optional][MarshalAs(UnmanagedType.Struct)] object Values);

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1013)]
    void CancelUpdate();

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1014)]
    void Close();

    /// <summary>
    /// The default enum value is compiled into the calling code, not looked up at run time.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1015)]
    void Delete([In] AffectEnum AffectRecords = AffectEnum.adAffectCurrent);

    /// <summary>
    /// The result comes back as one VARIANT. `Rows` defaults to -1 through `DefaultParameterValue`,
    /// and that value is baked into each caller that omits it.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1016)]
    [return: MarshalAs(UnmanagedType.Struct)]
    object GetRows([In][Optional][DefaultParameterValue(-1)] int Rows, [In][Optional][MarshalAs(UnmanagedType.Struct)] object Start, [In][Optional][MarshalAs(UnmanagedType.Struct)] object Fields);

    /// <summary>
    /// `NumRecords` is 64-bit. `Start` is an optional VARIANT.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1017)]
    void Move([In][ComAliasName("Interop.ADODB.ADO_LONGPTR")] long NumRecords, [In][Optional][MarshalAs(UnmanagedType.Struct)] object Start);

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1018)]
    void MoveNext();

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1019)]
    void MovePrevious();

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1020)]
    void MoveFirst();

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1021)]
    void MoveLast();

    /// <summary>
    /// Every argument may be omitted. The two enums default to their Unspecified members and
    /// `Options` defaults to -1.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1022)]
    void Open([In][Optional][MarshalAs(UnmanagedType.Struct)] object Source, [In][Optional][MarshalAs(UnmanagedType.Struct)] object ActiveConnection, [In] CursorTypeEnum CursorType = CursorTypeEnum.adOpenUnspecified, [In] LockTypeEnum LockType = LockTypeEnum.adLockUnspecified, [In] int Options = -1);

    /// <summary>
    /// `Options` defaults to -1, the same default as `Open`.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1023)]
    void Requery([In] int Options = -1);

    /// <summary>
    /// This member is hidden and sits at a large DispId. The visible `Resync` below uses DispId
    /// 1024 and also takes a `ResyncValues` argument.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [TypeLibFunc(TypeLibFuncFlags.FHidden)]
    [DispId(1610809378)]
    void _xResync([In] AffectEnum AffectRecords = AffectEnum.adAffectAll);

    /// <summary>
    /// `Fields` and `Values` are optional VARIANTs, as in `AddNew`.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1025)]
    void Update([In][Optional][MarshalAs(UnmanagedType.Struct)] object Fields, [In][Optional][MarshalAs(UnmanagedType.Struct)] object Values);

    /// <summary>
    /// Same alias and 64-bit mapping as `AbsolutePosition`.
    /// </summary>
    [DispId(1047)]
    [ComAliasName("Interop.ADODB.PositionEnum_Param")]
    long AbsolutePage
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1047)]
        [return: ComAliasName("Interop.ADODB.PositionEnum_Param")]
        get;
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1047)]
        [param: In]
        [param: ComAliasName("Interop.ADODB.PositionEnum_Param")]
        set;
    }

    [DispId(1026)]
    EditModeEnum EditMode
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1026)]
        get;
    }

    /// <summary>
    /// `Filter` accepts and returns any VARIANT, not only a string.
    /// </summary>
    [DispId(1030)]
    object Filter
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1030)]
        [return: MarshalAs(UnmanagedType.Struct)]
        get;
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1030)]
        [param: In]
        [param: MarshalAs(UnmanagedType.Struct)]
        set;
    }

    [DispId(1050)]
    [ComAliasName("Interop.ADODB.ADO_LONGPTR")]
    long PageCount
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1050)]
        [return: ComAliasName("Interop.ADODB.ADO_LONGPTR")]
        get;
    }

    [DispId(1048)]
    int PageSize
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1048)]
        get;
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1048)]
        [param: In]
        set;
    }

    [DispId(1031)]
    string Sort
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1031)]
        [return: MarshalAs(UnmanagedType.BStr)]
        get;
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1031)]
        [param: In]
        [param: MarshalAs(UnmanagedType.BStr)]
        set;
    }

    [DispId(1029)]
    int Status
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1029)]
        get;
    }

    [DispId(1054)]
    int State
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1054)]
        get;
    }

    /// <summary>
    /// A hidden clone that takes no lock type. The visible `Clone` at DispId 1034 accepts a
    /// `LockType` argument.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [TypeLibFunc(TypeLibFuncFlags.FHidden)]
    [DispId(1610809392)]
    [return: MarshalAs(UnmanagedType.Interface)]
    _Recordset_Deprecated _xClone();

    /// <summary>
    /// `UpdateBatch` and `CancelBatch` share the same `AffectEnum` default.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1035)]
    void UpdateBatch([In] AffectEnum AffectRecords = AffectEnum.adAffectAll);

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1049)]
    void CancelBatch([In] AffectEnum AffectRecords = AffectEnum.adAffectAll);

    [DispId(1051)]
    CursorLocationEnum CursorLocation
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1051)]
        get;
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1051)]
        [param: In]
        set;
    }

    /// <summary>
    /// `RecordsAffected` is an optional out VARIANT. The next result set is returned as a new
    /// wrapped recordset interface.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1052)]
    [return: MarshalAs(UnmanagedType.Interface)]
    _Recordset_Deprecated NextRecordset([Optional][MarshalAs(UnmanagedType.Struct)] out object RecordsAffected);

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1036)]
    bool Supports([In] CursorOptionEnum CursorOptions);

    /// <summary>
    /// DispId -8 is the automation collect identifier. `IndexerName` makes this indexer appear as
    /// `Collect` in metadata, and its key is any VARIANT.
    /// </summary>
    [DispId(-8)]
    [IndexerName("Collect")]
    object this[[In][MarshalAs(UnmanagedType.Struct)] object Index]
    {
        // The accessors are hidden from browsers but stay callable from C# through indexer syntax.
        [MethodImpl(MethodImplOptions.InternalCall)]
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [DispId(-8)]
        [return: MarshalAs(UnmanagedType.Struct)]
        get;
        [MethodImpl(MethodImplOptions.InternalCall)]
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [DispId(-8)]
        [param: In]
        [param: MarshalAs(UnmanagedType.Struct)]
        set;
    }

    [DispId(1053)]
    MarshalOptionsEnum MarshalOptions
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1053)]
        get;
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1053)]
        [param: In]
        set;
    }

    /// <summary>
    /// `SkipRecords` and `SearchDirection` get their defaults from `DefaultParameterValue`. `Start`
    /// is an optional VARIANT.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1058)]
    void Find([In][MarshalAs(UnmanagedType.BStr)] string Criteria, [In][Optional][DefaultParameterValue(0L)][ComAliasName("Interop.ADODB.ADO_LONGPTR")] long SkipRecords, [In][Optional][DefaultParameterValue(SearchDirectionEnum.adSearchForward)] SearchDirectionEnum SearchDirection, [In][Optional][MarshalAs(UnmanagedType.Struct)] object Start);

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1055)]
    void Cancel();

    /// <summary>
    /// Both directions marshal as IUnknown, so any COM object can be assigned here without it
    /// needing IDispatch.
    /// </summary>
    [DispId(1056)]
    object DataSource
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1056)]
        [return: MarshalAs(UnmanagedType.IUnknown)]
        get;
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1056)]
        [param: In]
        [param: MarshalAs(UnmanagedType.IUnknown)]
        set;
    }

    /// <summary>
    /// A hidden save whose defaults are compiled into callers. Its `PersistFormat` default is
    /// `adPersistADTG`.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [TypeLibFunc(TypeLibFuncFlags.FHidden)]
    [DispId(1610874883)]
    void _xSave([In][MarshalAs(UnmanagedType.BStr)] string FileName = "", [In] PersistFormatEnum PersistFormat = PersistFormatEnum.adPersistADTG);

    /// <summary>
    /// A read-only IDispatch reference, wrapped by the runtime on each read.
    /// </summary>
    [DispId(1061)]
    object ActiveCommand
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1061)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        get;
    }

    [DispId(1063)]
    bool StayInSync
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1063)]
        get;
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1063)]
        [param: In]
        set;
    }

    /// <summary>
    /// Every argument has a default, so `GetString()` with no arguments is valid. The result
    /// crosses as a BSTR and arrives as a managed string.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1062)]
    [return: MarshalAs(UnmanagedType.BStr)]
    string GetString([In] StringFormatEnum StringFormat = StringFormatEnum.adClipString, [In] int NumRows = -1, [In][MarshalAs(UnmanagedType.BStr)] string ColumnDelimeter = "", [In][MarshalAs(UnmanagedType.BStr)] string RowDelimeter = "", [In][MarshalAs(UnmanagedType.BStr)] string NullExpr = "");

    [DispId(1064)]
    string DataMember
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1064)]
        [return: MarshalAs(UnmanagedType.BStr)]
        get;
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1064)]
        [param: In]
        [param: MarshalAs(UnmanagedType.BStr)]
        set;
    }

    /// <summary>
    /// Both bookmarks cross as VARIANTs, and the outcome comes back as a `CompareEnum` value.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1065)]
    CompareEnum CompareBookmarks([In][MarshalAs(UnmanagedType.Struct)] object Bookmark1, [In][MarshalAs(UnmanagedType.Struct)] object Bookmark2);

    /// <summary>
    /// Returns a new wrapped recordset interface. `LockType` defaults to Unspecified when omitted.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1034)]
    [return: MarshalAs(UnmanagedType.Interface)]
    _Recordset_Deprecated Clone([In] LockTypeEnum LockType = LockTypeEnum.adLockUnspecified);

    /// <summary>
    /// The visible counterpart of `_xResync`, with an extra `ResyncEnum` argument defaulting to
    /// `adResyncAllValues`.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1024)]
    void Resync([In] AffectEnum AffectRecords = AffectEnum.adAffectAll, [In] ResyncEnum ResyncValues = ResyncEnum.adResyncAllValues);

    /// <summary>
    /// `KeyValues` is a single VARIANT. `SeekOption` defaults to `adSeekFirstEQ`.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1066)]
    void Seek([In][MarshalAs(UnmanagedType.Struct)] object KeyValues, [In] SeekEnum SeekOption = SeekEnum.adSeekFirstEQ);

    /// <summary>
    /// A string property at DispId 1067. It is separate from the indexer, whose parameter merely
    /// shares the name `Index`.
    /// </summary>
    [DispId(1067)]
    string Index
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1067)]
        [return: MarshalAs(UnmanagedType.BStr)]
        get;
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1067)]
        [param: In]
        [param: MarshalAs(UnmanagedType.BStr)]
        set;
    }
}
