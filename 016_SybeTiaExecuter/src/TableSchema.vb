''' <summary>
''' Represents the schema (structure) of a database table.
''' Contains the table name, column definitions, and foreign key relationships.
''' This is a database-agnostic representation.
''' </summary>
Public Class TableSchema
    ''' <summary>
    ''' Name of the table
    ''' </summary>
    Public Property TableName As String

    ''' <summary>
    ''' Ordered list of columns in the table
    ''' </summary>
    Public Property Columns As New List(Of ColumnInfo)

    ''' <summary>
    ''' List of foreign key relationships where this table references other tables
    ''' </summary>
    Public Property ForeignKeys As New List(Of ForeignKeyInfo)
End Class

''' <summary>
''' Represents a single column in a table.
''' </summary>
Public Class ColumnInfo
    ''' <summary>
    ''' Column name
    ''' </summary>
    Public Property Name As String

    ''' <summary>
    ''' Data type as declared in the database
    ''' </summary>
    Public Property DataType As String
End Class

''' <summary>
''' Represents a foreign key relationship between columns in different tables.
''' </summary>
Public Class ForeignKeyInfo
    ''' <summary>
    ''' Name of the column in this table that references another table
    ''' </summary>
    Public Property ColumnName As String

    ''' <summary>
    ''' Name of the table being referenced
    ''' </summary>
    Public Property ReferencedTable As String

    ''' <summary>
    ''' Name of the column being referenced in the other table
    ''' </summary>
    Public Property ReferencedColumn As String
End Class
