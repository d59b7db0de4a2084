''' <summary>
''' Enums of the database import: the server kind, the MySQL SSL mode and where a property is written.
''' </summary>
Public Module IPFDBFunctions

    Public Enum IPFDBType_e
        SqlServer
        MySQL
    End Enum

    ''' <summary>
    ''' The names go as they are into the MySQL "SslMode=" connection string key.
    ''' </summary>
    Public Enum IPFDBSSLMode_e
        Preferred
        None
        Required
    End Enum

    ''' <summary>
    ''' Custom writes to the active configuration's properties, Global to the document's.
    ''' </summary>
    Public Enum IPFPropertyDestinyGroup_e
        Custom
        [Global]
    End Enum

End Module
