/*
 * Declares the managed view of a COM recordset interface, letting .NET code open a result set,
 * move a cursor over its rows, read and change field values, and save, cancel or batch changes. No
 * member has a body: each accessor and method is a runtime stub that forwards the call to the
 * underlying COM object, either through its slot in the interface table or by dispatch ID. The
 * marshaling attributes decide how arguments cross the boundary. Here, object usually travels as a
 * VARIANT, string as a BSTR, and interface-typed results as COM interface pointers.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
namespace Interop.ADODB;

/// <summary>
/// The runtime builds this interface's slot layout only from the members declared here, in
/// declaration order. Inherited members do not add slots, so reordering, inserting or removing a
/// member shifts every later slot and sends calls to the wrong native function.
/// </summary>
[ComImport]
[TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FHidden)]
[Guid("0000054F-0000-0010-8000-00AA006D2EA4")]
public interface Recordset20_Deprecated : Recordset15_Deprecated
{
	[DispId(500)]
	Properties Properties
	{
		// InternalCall with no body means the runtime supplies the call. The returned Properties
		// object is marshaled as a COM interface pointer, not a VARIANT.
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[DispId(500)]
		get;
	}

	/// <summary>
	/// ComAliasName only records the type-library name of the type. The value itself crosses as the
	/// declared 64-bit long.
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
	/// This property shares dispatch ID 1001 with let_ActiveConnection below. The setter passes an
	/// object reference as IDispatch, while let_ActiveConnection passes any VARIANT, for example a
	/// plain string. Callers must pick the form that matches the value they hold.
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
	/// SpecialName with the let_ prefix marks this as the by-value put accessor for
	/// ActiveConnection. It is declared as a separate method because C# properties have only one
	/// setter.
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
	/// A bookmark is an opaque VARIANT. Keep it only to assign back to this property or to pass to
	/// CompareBookmarks; do not interpret its contents.
	/// </summary>
	[DispId(1003)]
	object Bookmark
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(1003)]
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
	/// Dispatch ID 0 makes Fields the default member, so a late-bound call on the recordset with an
	/// index resolves to this collection.
	/// </summary>
	[DispId(0)]
	Fields_Deprecated Fields
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[DispId(0)]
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

	[ComAliasName("Interop.ADODB.ADO_LONGPTR")]
	[DispId(1009)]
	long MaxRecords
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: ComAliasName("Interop.ADODB.ADO_LONGPTR")]
		[DispId(1009)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1009)]
		[param: In]
		[param: ComAliasName("Interop.ADODB.ADO_LONGPTR")]
		set;
	}

	[ComAliasName("Interop.ADODB.ADO_LONGPTR")]
	[DispId(1010)]
	long RecordCount
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: ComAliasName("Interop.ADODB.ADO_LONGPTR")]
		[DispId(1010)]
		get;
	}

	/// <summary>
	/// Source mirrors ActiveConnection. The setter takes an IDispatch object, and the let_Source
	/// overload below takes text as a BSTR, under the same dispatch ID.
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

	[MethodImpl(MethodImplOptions.InternalCall)]
	[SpecialName]
	[DispId(1011)]
	void let_Source([In][MarshalAs(UnmanagedType.BStr)] string pvSource);

	/// <summary>
	/// Optional object parameters with no default are sent as a missing-argument VARIANT when a C#
	/// caller omits them. An omitted argument is therefore not the same as passing null.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1012)]
	void AddNew(
		[Optional][MarshalAs(UnmanagedType.Struct)][In] object FieldList,
		[Optional][MarshalAs(UnmanagedType.Struct)][In] object Values);

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1013)]
	void CancelUpdate();

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1014)]
	void Close();

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1015)]
	void Delete([In] AffectEnum AffectRecords = AffectEnum.adAffectCurrent);

	/// <summary>
	/// When Rows is omitted, DefaultParameterValue sends -1. The result comes back as a single
	/// VARIANT that the caller must cast.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1016)]
	[return: MarshalAs(UnmanagedType.Struct)]
	object GetRows(
		[Optional][In][DefaultParameterValue(-1)] int Rows, 
		[Optional][MarshalAs(UnmanagedType.Struct)][In] object Start, 
		[Optional][MarshalAs(UnmanagedType.Struct)][In] object Fields);

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1017)]
	void Move(
		[In][ComAliasName("Interop.ADODB.ADO_LONGPTR")] long NumRecords, 
		[Optional][MarshalAs(UnmanagedType.Struct)][In] object Start);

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
	/// Omitted enum and int arguments fall back to the declared defaults: the unspecified cursor
	/// and lock types and -1 for Options. These values are sent unchanged to the COM object.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1022)]
	void Open(
		[Optional][MarshalAs(UnmanagedType.Struct)][In] object Source, 
		[Optional][MarshalAs(UnmanagedType.Struct)][In] object ActiveConnection, 
		[In] CursorTypeEnum CursorType = CursorTypeEnum.adOpenUnspecified, 
		[In] LockTypeEnum LockType = LockTypeEnum.adLockUnspecified,
		[In] int Options = -1);

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1023)]
	void Requery([In] int Options = -1);

	/// <summary>
	/// Hidden in the type library and given its own dispatch ID, this call is separate from the
	/// public Resync declared last. The two are not interchangeable by name.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[TypeLibFunc(TypeLibFuncFlags.FHidden)]
	[DispId(1610809378)]
	void _xResync([In] AffectEnum AffectRecords = AffectEnum.adAffectAll);

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1025)]
	void Update(
		[Optional][MarshalAs(UnmanagedType.Struct)][In] object Fields, 
		[Optional][MarshalAs(UnmanagedType.Struct)][In] object Values);

	/// <summary>
	/// AbsolutePage uses the same aliased 64-bit type as AbsolutePosition. Its meaning depends on
	/// PageSize.
	/// </summary>
	[DispId(1047)]
	[ComAliasName("Interop.ADODB.PositionEnum_Param")]
	long AbsolutePage
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: ComAliasName("Interop.ADODB.PositionEnum_Param")]
		[DispId(1047)]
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

	[DispId(1030)]
	object Filter
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(1030)]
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
		[return: ComAliasName("Interop.ADODB.ADO_LONGPTR")]
		[DispId(1050)]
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
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(1031)]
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
	/// This hidden clone returns the recordset interface with no lock-type argument, unlike Clone
	/// further down.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[TypeLibFunc(TypeLibFuncFlags.FHidden)]
	[DispId(1610809392)]
	[return: MarshalAs(UnmanagedType.Interface)]
	_Recordset_Deprecated _xClone();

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
	/// RecordsAffected is an optional out VARIANT, and the method returns another recordset
	/// interface pointer. Callers should check the returned reference before using it.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1052)]
	[return: MarshalAs(UnmanagedType.Interface)]
	_Recordset_Deprecated NextRecordset([Optional][MarshalAs(UnmanagedType.Struct)] out object RecordsAffected);

	/// <summary>
	/// Supports takes a CursorOptionEnum value and reports through a bool whether the cursor allows
	/// that option.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1036)]
	bool Supports([In] CursorOptionEnum CursorOptions);

	/// <summary>
	/// IndexerName makes this indexer appear in metadata as Collect. Both accessors are hidden in
	/// the type library. The index and the value each travel as a VARIANT, so a field name or a
	/// position can be passed.
	/// </summary>
	[IndexerName("Collect")]
	[DispId(-8)]
	object this[[MarshalAs(UnmanagedType.Struct)][In] object Index]
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[return: MarshalAs(UnmanagedType.Struct)]
		[DispId(-8)]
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
	/// Criteria is required. SkipRecords, SearchDirection and Start may be omitted. The first two
	/// then send their declared defaults, while Start is sent as a missing argument.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1058)]
	void Find(
		[In][MarshalAs(UnmanagedType.BStr)] string Criteria, 
		[Optional][In][DefaultParameterValue(0L)][ComAliasName("Interop.ADODB.ADO_LONGPTR")] long SkipRecords, 
		[Optional][In][DefaultParameterValue(SearchDirectionEnum.adSearchForward)] SearchDirectionEnum SearchDirection, 
		[Optional][In][MarshalAs(UnmanagedType.Struct)] object Start);

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1055)]
	void Cancel();

	/// <summary>
	/// DataSource is marshaled as a raw IUnknown in both directions rather than as a VARIANT, so
	/// assign only COM objects to it.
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
	/// A hidden save entry with its own dispatch ID. Both arguments have defaults in the signature,
	/// so a call with no arguments is accepted at compile time.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[TypeLibFunc(TypeLibFuncFlags.FHidden)]
	[DispId(1610874883)]
	void _xSave(
		[In][MarshalAs(UnmanagedType.BStr)] string FileName = "", 
		[In] PersistFormatEnum PersistFormat = PersistFormatEnum.adPersistADTG);


	/// <summary>
	/// ActiveCommand is read-only and returns an IDispatch reference as object. Late binding or a
	/// cast is needed to use it.
	/// </summary>
	[DispId(1061)]
	object ActiveCommand
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		[DispId(1061)]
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
	/// Every argument has a default, so GetString can be called with none. The delimiter and
	/// null-text strings travel as BSTRs, and the result is a single BSTR.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1062)]
	[return: MarshalAs(UnmanagedType.BStr)]
	string GetString(
		[In] StringFormatEnum StringFormat = StringFormatEnum.adClipString, 
		[In] int NumRows = -1, 
		[In][MarshalAs(UnmanagedType.BStr)] string ColumnDelimeter = "", 
		[In][MarshalAs(UnmanagedType.BStr)] string RowDelimeter = "", 
		[In][MarshalAs(UnmanagedType.BStr)] string NullExpr = "");

	[DispId(1064)]
	string DataMember
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(1064)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1064)]
		[param: In]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	/// <summary>
	/// Both arguments are bookmark VARIANTs taken from the Bookmark property. The comparison result
	/// is returned as a CompareEnum.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1065)]
	CompareEnum CompareBookmarks(
		[In][MarshalAs(UnmanagedType.Struct)] object Bookmark1, 
		[In][MarshalAs(UnmanagedType.Struct)] object Bookmark2);

	/// <summary>
	/// Unlike _xClone, this overload takes a LockType that defaults to unspecified. It returns a
	/// new interface pointer that the caller holds separately from this one.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1034)]
	[return: MarshalAs(UnmanagedType.Interface)]
	_Recordset_Deprecated Clone([In] LockTypeEnum LockType = LockTypeEnum.adLockUnspecified);

	/// <summary>
	/// This public Resync has its own dispatch ID and two defaulted enum arguments: the affected
	/// records and which values to resync.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1024)]
	void Resync(
		[In] AffectEnum AffectRecords = AffectEnum.adAffectAll, 
		[In] ResyncEnum ResyncValues = ResyncEnum.adResyncAllValues);
}
