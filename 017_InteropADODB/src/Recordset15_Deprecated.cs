namespace Interop.ADODB {
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// Defines a database that functions either as a unit or as an object.
    /// </summary>
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((System.Runtime.InteropServices.TypeLibTypeFlags)((((System.Runtime.InteropServices.TypeLibTypeFlags.FHidden | System.Runtime.InteropServices.TypeLibTypeFlags.FDual) 
                | System.Runtime.InteropServices.TypeLibTypeFlags.FNonExtensible) 
                | System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable))))]
    [GuidAttribute("0000050E-0000-0010-8000-00AA006D2EA4")]
    [ComImport()]
    public interface Recordset15_Deprecated : _ADO {
        
        /// <summary>
        /// Contains the Properties collection for the Recordset.
        /// </summary>
        [DispIdAttribute(500)]
        Properties Properties {
            // Members of this ComImport interface map to vtable slots by their declared position,
            // after those of _ADO. Keep this order and insert nothing between members, or
            // early-bound calls reach the wrong native method; DispIds only steer late-bound
            // calls. The InternalCall bodies come from the runtime's COM stubs, so none are
            // written here.
            [DispId(500)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Specifies the ordinal position of the current record in a Recordset object.
        /// </summary>
        [DispIdAttribute(1000)]
        [ComAliasNameAttribute("Interop.ADODB.PositionEnum_Param")]
        long AbsolutePosition {
            // The PositionEnum_Param alias means the value may be a PositionEnum marker rather
            // than an ordinal. Check it before treating it as a row number. Setting it moves the
            // current record.
            [DispId(1000)]
            [return: ComAliasName("Interop.ADODB.PositionEnum_Param")]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [param: In()]
            [param: ComAliasName("Interop.ADODB.PositionEnum_Param")]
            [DispId(1000)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            set;
        }
        
        /// <summary>
        /// Indicates to which Connection object the specified Recordset object currently belongs.
        /// </summary>
        object ActiveConnection {
            // The getter returns a VARIANT, which can be a Connection object or a string. The
            // property setter marshals as IDispatch and accepts only an object reference. To pass
            // a connection string, call let_ActiveConnection, which shares DispId 1001 and sends
            // the value as a VARIANT.
            [DispId(1001)]
            [return: MarshalAs(UnmanagedType.Struct)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [param: In()]
            [param: MarshalAs(UnmanagedType.IDispatch)]
            [DispId(1001)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            set;
        }
        
        /// <summary>
        /// Indicates to which Connection object the specified Recordset object currently belongs.
        /// </summary>
        [DispIdAttribute(1001)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialNameAttribute()]
        void let_ActiveConnection([In()] [MarshalAs(UnmanagedType.Struct)] object pvar);
        
        /// <summary>
        /// Indicates, by returning True, that the current record position is ahead of the first record object in the Recordset object. 
        /// </summary>
        [DispId(1002)]
        bool BOF {
            // BOF and EOF are both true when the recordset holds no rows, so test EOF before the
            // first read of Fields.
            [DispId(1002)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Returns a bookmark that uniquely identifies the current record in a Recordset object or sets the current record in a Recordset object to the record identified by a valid bookmark.
        /// </summary>
        [DispIdAttribute(1003)]
        object Bookmark {
            // Treat the bookmark as opaque. Keep the object exactly as returned and assign it back
            // unchanged.
            [DispId(1003)]
            [return: MarshalAs(UnmanagedType.Struct)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            // Assigning a bookmark makes that record current.
            [param: In()]
            [param: MarshalAs(UnmanagedType.Struct)]
            [DispId(1003)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            set;
        }
        
        /// <summary>
        /// Indicates the number or records from a Recordset object that are cached locally in memory.
        /// </summary>
        [DispIdAttribute(1004)]
        int CacheSize {
            // CacheSize sets how many rows are held locally per fetch, trading memory for fewer
            // round trips.
            [DispId(1004)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [param: In()]
            [DispId(1004)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            set;
        }
        
        /// <summary>
        /// Indicates the type of cursor used in a Recordset object.
        /// </summary>
        [DispIdAttribute(1005)]
        CursorTypeEnum CursorType {
            // The provider may substitute a different cursor type. Read this value back after Open
            // rather than assuming the one requested.
            [DispId(1005)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            // Set this before Open; it is fixed once the recordset is open.
            [param: In()]
            [DispId(1005)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            set;
        }
        
        /// <summary>
        /// Indicates that the current record position is after the last record in a Recordset object.
        /// </summary>
        [DispId(1006)]
        bool EOF {
            // Reading Fields while EOF is true raises a COM error. For that reason, loops test EOF
            // before each read and call MoveNext last.
            [DispId(1006)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// The Field objects of Recordset Field collection.
        /// </summary>
        [DispIdAttribute(0)]
        Fields_Deprecated Fields {
            // DispId 0 makes Fields the default member, so late-bound callers that index the
            // recordset directly go through this collection.
            [DispId(0)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Indicates the type of locking in effect when editing records in a Recordset object.
        /// </summary>
        [DispIdAttribute(1008)]
        LockTypeEnum LockType {
            // As with CursorType, set this before Open and read it back afterwards, since the
            // provider may grant a different lock type.
            [DispId(1008)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [param: In()]
            [DispId(1008)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            set;
        }
        
        /// <summary>
        /// Indicates the maximum number of records to return to a Recordset object from a query.
        /// </summary>
        [DispIdAttribute(1009)]
        [ComAliasNameAttribute("Interop.ADODB.ADO_LONGPTR")]
        long MaxRecords {
            // MaxRecords takes effect only when set before Open. Zero means no limit.
            [DispId(1009)]
            [return: ComAliasName("Interop.ADODB.ADO_LONGPTR")]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [param: In()]
            [param: ComAliasName("Interop.ADODB.ADO_LONGPTR")]
            [DispId(1009)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            set;
        }
        
        /// <summary>
        /// Indicates the number of records in a Recordset object.
        /// </summary>
        [DispId(1010)]
        [ComAliasNameAttribute("Interop.ADODB.ADO_LONGPTR")]
        long RecordCount {
            // RecordCount can be -1 when the cursor cannot report a count. Check for a negative
            // value before using it as a loop bound or array size.
            [DispId(1010)]
            [return: ComAliasName("Interop.ADODB.ADO_LONGPTR")]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Indicates the source for the data in a Recordset object.
        /// </summary>
        object Source {
            // This follows the same split as ActiveConnection: the property setter takes an object
            // such as a Command, while let_Source sends plain text as a BSTR under the same DispId
            // 1001.
            [DispId(1011)]
            [return: MarshalAs(UnmanagedType.Struct)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [param: In()]
            [param: MarshalAs(UnmanagedType.IDispatch)]
            [DispId(1011)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            set;
        }
        
        /// <summary>
        /// Indicates the source for the data in a Recordset object.
        /// </summary>
        [DispIdAttribute(1011)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialNameAttribute()]
        void let_Source([In()] [MarshalAs(UnmanagedType.BStr)] string pvSource);
        
        /// <summary>
        /// Creates a new record in an updatable Recordset object.
        /// </summary>
        /// <param name="FieldList">Optional. An array of names or ordinal positions of the fields in the new record, or a single name or position.</param>
        /// <param name="Values">Optional. An array of values for the new record, or a single value.</param>
        [DispId(1012)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void AddNew([Optional()] [In()] [MarshalAs(UnmanagedType.Struct)] object FieldList, [Optional()] [In()] [MarshalAs(UnmanagedType.Struct)] object Values);
        
        /// <summary>
        /// Cancels any changes made to the current or new record.
        /// </summary>
        [DispId(1013)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void CancelUpdate();
        
        /// <summary>
        /// Closes an open object and any dependent objects.
        /// </summary>
        [DispId(1014)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Close();
        
        /// <summary>
        /// Deletes the current record or a group of records.
        /// </summary>
        [DispId(1015)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Delete([In()] AffectEnum AffectRecords = AffectEnum.adAffectCurrent);
        
        /// <summary>
        /// Retrieves multiple records of a Recordset object into an array.
        /// </summary>
        /// <param name="Rows">Optional. The number of records to retrieve. Default is -1.</param>
        /// <param name="Start">Optional. A bookmark.</param>
        /// <param name="Fields">Optional. Determines a field name, a field index, or an array of names or indexes with the names or ordinal positions of the fields to be retrieved.</param>
        /// <returns>Returns a two-dimensional array with the Field data.</returns>
        [DispId(1016)]
        [return: MarshalAs(UnmanagedType.Struct)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        object GetRows([Optional()] [In()] [DefaultParameterValue(-1)] int Rows, [Optional()] [In()] [MarshalAs(UnmanagedType.Struct)] object Start, [Optional()] [In()] [MarshalAs(UnmanagedType.Struct)] object Fields);
        
        /// <summary>
        /// Moves the position of the current record in a Recordset object.
        /// </summary>
        /// <param name="NumRecords">The number or records the current position moves.</param>
        /// <param name="Start">Optional. Determines the position where the move will start.</param>
        [DispId(1017)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Move([In()] [ComAliasName("Interop.ADODB.ADO_LONGPTR")] long NumRecords, [Optional()] [In()] [MarshalAs(UnmanagedType.Struct)] object Start);
        
        /// <summary>
        /// Moves to the next record in a Recordset object.
        /// </summary>
        [DispId(1018)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void MoveNext();
        
        /// <summary>
        /// Moves to the previous record in a Recordset object.
        /// </summary>
        [DispId(1019)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void MovePrevious();
        
        /// <summary>
        /// Moves to the first record in a Recordset object. Returns error if the object doesn't support backward navigation.
        /// </summary>
        [DispId(1020)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void MoveFirst();
        
        /// <summary>
        /// Moves to the last record in a Recordset object.
        /// </summary>
        [DispId(1021)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void MoveLast();
        
        /// <summary>
        /// Opens a cursor.
        /// </summary>
        /// <param name="Source">Optional. A Variant that evaluates to a valid Command object, an SQL statement, a table name, a stored procedure call, a URL, or the name of a saved Recordset object.</param>
        /// <param name="ActiveConnection">Optional. Either a Connection object variable or a String that contains a Connection object definition.</param>
        /// <param name="CursorType">Optional. A CursorTypeEnum value that determines the type of cursor that the provider should use when opening the Recordset. Type adOpenUnspecified does not specify the type of cursor.</param>
        /// <param name="LockType">Optional. A LockTypeEnum value that determines what type of locking (concurrency) the provider should use when opening the Recordset.</param>
        /// <param name="Options">Optional. Indicates how the provider should evaluate the Source argument if it represents something other than a Command object, or that the Recordset should be restored from a file where it was previously saved.</param>
        [DispId(1022)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Open([Optional()] [In()] [MarshalAs(UnmanagedType.Struct)] object Source, [Optional()] [In()] [MarshalAs(UnmanagedType.Struct)] object ActiveConnection, [In()] CursorTypeEnum CursorType = CursorTypeEnum.adOpenUnspecified, [In()] LockTypeEnum LockType = LockTypeEnum.adLockUnspecified, [In()] int Options = -1);
        
        /// <summary>
        /// Updates the data in a Recordset object by re-executing the query on which the object is based.
        /// </summary>
        /// <param name="Options">Optional. A bitmask that adds further options to the operation.</param>
        [DispId(1023)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Requery([In()] int Options = -1);
        
        /// <summary>
        /// Refreshes the data in the Recordset by retrieving the data from the underlying database.
        /// </summary>
        /// <param name="AffectRecords">An AffectEnum value that determines how many records are affected by the operation.</param>
        [DispId(1610809378)]
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void _xResync([In()] AffectEnum AffectRecords = AffectEnum.adAffectAll);
        
        /// <summary>
        /// Saves any changes made to the current record.
        /// </summary>
        /// <param name="Fields">Optional. Specifies that only certain fields are to be updated.</param>
        /// <param name="Values">Optional. Specifies new values for the specified Fields collection.</param>
        [DispId(1025)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Update([Optional()] [In()] [MarshalAs(UnmanagedType.Struct)] object Fields, [Optional()] [In()] [MarshalAs(UnmanagedType.Struct)] object Values);
        
        /// <summary>
        /// Sets or returns a value that specifies the 1-based page number on which the current record resides.
        /// </summary>
        [DispId(1047)]
        [ComAliasName("Interop.ADODB.PositionEnum_Param")]
        long AbsolutePage {
            // AbsolutePage is 1-based and carries the same PositionEnum alias as AbsolutePosition,
            // so the getter can return a marker instead of a page number.
            [return: ComAliasName("Interop.ADODB.PositionEnum_Param")]
            [DispId(1047)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [param: In()]
            [param: ComAliasName("Interop.ADODB.PositionEnum_Param")]
            [DispId(1047)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            set;
        }
        
        /// <summary>
        /// Indicates the editing status of the current record.
        /// </summary>
        [DispId(1026)]
        EditModeEnum EditMode {
            // EditMode shows whether AddNew or field edits are pending on the current record.
            // CancelUpdate discards them.
            [DispId(1026)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Indicates a filter for data in the Recordset.
        /// </summary>
        [DispIdAttribute(1030)]
        object Filter {
            [DispId(1030)]
            [return: MarshalAs(UnmanagedType.Struct)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            // The value stays an object marshalled as a VARIANT both ways, because a filter can be
            // given as criteria text or as other VARIANT values. Once set, RecordCount and
            // navigation see only the matching rows.
            [param: In()]
            [param: MarshalAs(UnmanagedType.Struct)]
            [DispId(1030)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            set;
        }
        
        /// <summary>
        /// Returns the number of pages of data in a Recordset object.
        /// </summary>
        [DispId(1050)]
        [ComAliasName("Interop.ADODB.ADO_LONGPTR")]
        long PageCount {
            // PageCount is derived from RecordCount and PageSize. With 25 records and PageSize 10
            // there are 3 pages, and the last one holds 5 records.
            [DispId(1050)]
            [return: ComAliasName("Interop.ADODB.ADO_LONGPTR")]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Indicates the number of records that constitutes one page in the Recordset.
        /// </summary>
        [DispId(1048)]
        int PageSize {
            // Set PageSize before AbsolutePage, because pages are cut by this size. With PageSize
            // 10, AbsolutePage 3 starts at AbsolutePosition (3 - 1) × 10 + 1 = 21.
            [DispId(1048)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [param: In()]
            [DispId(1048)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            set;
        }
        
        /// <summary>
        /// Indicates one or more field names upon which the Recordset is sorted.
        /// </summary>
        [DispIdAttribute(1031)]
        string Sort {
            [DispId(1031)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            // Sort takes field names separated by commas, each optionally followed by ASC or DESC.
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            [DispId(1031)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            set;
        }
        
        /// <summary>
        /// Indicates the status of the current record with regard to batch updates or other bulk operations.
        /// </summary>
        [DispId(1029)]
        int Status {
            // This is an int rather than an enum because several status flags can be set at once.
            // Test single bits with & instead of comparing the whole value with ==.
            [DispId(1029)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Indicates whether the Recordset object is openor closed, where a Recordset derived from executing Cancel on an asynchronous operation counts as closed. 
        /// </summary>
        [DispId(1054)]
        int State {
            // Several state flags can be combined here too. Test the bit of interest rather than
            // expecting a single exact value.
            [DispId(1054)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Create a clone of the Recordset.
        /// </summary>
        /// <returns>Returns the cloned Recordset.</returns>
        [TypeLibFuncAttribute(((TypeLibFuncFlags)(TypeLibFuncFlags.FHidden)))]
        [DispId(1610809392)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        _Recordset_Deprecated _xClone();
        
        /// <summary>
        /// Writes all pending batch updates to disk.
        /// </summary>
        /// <param name="AffectRecords">An AffectEnum value that determines how many records are affected by the operation.</param>
        [DispId(1035)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void UpdateBatch([In()] AffectEnum AffectRecords = AffectEnum.adAffectAll);
        
        /// <summary>
        /// Cancels a pending batch update.
        /// </summary>
        /// <param name="AffectRecords">An AffectEnum value that determines how many records are affected.</param>
        [DispId(1049)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void CancelBatch([In()] AffectEnum AffectRecords = AffectEnum.adAffectAll);
        
        /// <summary>
        /// Sets or returns a CursorLocationEnum value that specifies the location of the cursor engine.
        /// </summary>
        [DispIdAttribute(1051)]
        CursorLocationEnum CursorLocation {
            // Set this before Open. Sort and other client-side features need the client cursor
            // engine.
            [DispId(1051)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [param: In()]
            [DispId(1051)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            set;
        }
        
        /// <summary>
        /// Clears the current Recordset object and returns the next Recordset by advancing through a series of commands.
        /// Please pass default value to RecordsAffected parameter (out Variant ) .
        /// Make sure pass the Object to the parameter.
        /// </summary>
        /// <param name="RecordsAffected">Optional. Returns the number of records that the operation affected.</param>
        /// <returns>Returns Recordset object.</returns>
        [DispId(1052)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        _Recordset_Deprecated NextRecordset([Optional()] [MarshalAs(UnmanagedType.Struct)] out object RecordsAffected);
        
        /// <summary>
        /// Determines whether a given Recordset object supports particular functionality.
        /// </summary>
        /// <param name="CursorOptions">Required. One or more CursorOptionEnum values that indicate all of the cursor-related features to check.</param>
        /// <returns>True if the provider supports all of the features indicated in CursorOptions, otherwise, False. </returns>
        [DispId(1036)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool Supports([In()] CursorOptionEnum CursorOptions);
        
        /// <summary>
        /// Returns a field object in the Collection by index, 
        /// </summary>
        /// <param name="Index">Required. The field index.</param>
        [IndexerName("Collect")]
        [DispIdAttribute(-8)]
        object this[[In()] [MarshalAs(UnmanagedType.Struct)] object Index] {
            // IndexerName("Collect") makes the C# indexer compile to get_Collect/set_Collect, so
            // it does not clash with Fields as the default member. The index always crosses as a
            // VARIANT, whatever boxed type is passed.
            [TypeLibFuncAttribute(((TypeLibFuncFlags)(TypeLibFuncFlags.FHidden)))]
            [DispId(-8)]
            [return: MarshalAs(UnmanagedType.Struct)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            // Writing through the indexer changes the current record's field. The change stays
            // pending until Update, or until UpdateBatch in batch mode.
            [TypeLibFuncAttribute(((TypeLibFuncFlags)(TypeLibFuncFlags.FHidden)))]
            [param: In()]
            [param: MarshalAs(UnmanagedType.Struct)]
            [DispId(-8)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            set;
        }
        
        /// <summary>
        /// Indicates whether the records of the Recordset object are delivered and persisted by using default method of marshalling.
        /// </summary>
        [DispId(1053)]
        MarshalOptionsEnum MarshalOptions {
            // This setting decides whether all rows or only modified rows travel when the
            // recordset is marshalled back to a server.
            [DispId(1053)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [param: In()]
            [DispId(1053)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            set;
        }
        
        /// <summary>
        /// Searches the Recordset for a record that matches the specified criteria.
        /// </summary>
        /// <param name="Criteria">String containing a statement similar to a WHERE clause in a SQL statement.</param>
        /// <param name="SkipRecords">Optional. The offset from the current row (or the position specified in the Start parameter) where the search is to start. Default value is zero.</param>
        /// <param name="SearchDirection">Optional. SearchDirectionEnum value that specifies whether the search is to start on the next available row or the previous available row in the direction of the search. Default value is adSearchForward.</param>
        /// <param name="Start">Optional. A Variant bookmark.</param>
        [DispId(1058)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Find([In()] [MarshalAs(UnmanagedType.BStr)] string Criteria, [Optional()] [In()] [DefaultParameterValue(0L)] [ComAliasName("Interop.ADODB.ADO_LONGPTR")] long SkipRecords, [Optional()] [In()] [DefaultParameterValue(SearchDirectionEnum.adSearchForward)] SearchDirectionEnum SearchDirection, [Optional()] [In()] [MarshalAs(UnmanagedType.Struct)] object Start);
    }
}
