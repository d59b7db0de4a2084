Imports SolidWorks.Interop.swconst

''' <summary>
''' Represents a mapping between database fields and custom properties in SolidWorks parts or assemblies. This class encapsulates the relationship between a database field and its corresponding SolidWorks custom property.
''' </summary>
Public Class IPFDBProperty
    ''' <summary>
    ''' Gets or sets the name of the database field being mapped to a SolidWorks custom property.
    ''' </summary>
    Public Property DBFieldName As String
    ''' <summary>
    ''' Gets or sets the destination group for the property in SolidWorks, which determines where the property will be displayed (Part, Drawing, etc.).
    ''' </summary>
    Public Property SWDestinyGroup As IPFDBFunctions.IPFPropertyDestinyGroup_e
    ''' <summary>
    ''' Gets or sets the value of the linked field in SolidWorks custom property.
    ''' </summary>
    Public Property SWFieldValue As String
    ''' <summary>
    ''' Gets or sets the name of the linked field in SolidWorks custom property.
    ''' </summary>
    Public Property SWFieldName As String
    ''' <summary>
    ''' Gets or sets the type of the linked field in SolidWorks custom property.
    ''' </summary>
    Public Property SWFieldType As swCustomInfoType_e
End Class
''' <summary>
''' Represents a database field property that can be tracked for selection state in the user interface or processing logic. This class extends the base IPFDBProperty by adding a selection state flag.
''' </summary>
Public Class IPFDBFieldProperty
    Inherits IPFDBProperty
    ''' <summary>
    ''' Gets or sets a value indicating whether this field property is selected in the user interface or processing logic. This can be used to track which fields have been chosen for specific operations or mappings.
    ''' </summary>
    Public Property IsSelected As Boolean
End Class
