Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

''' <summary>
''' Generic component representation for assemblies and subassemblies
''' </summary>
Public Class AssemblyComponentItem

    ' SolidWorks COM component object
    Public Property Component As Component2

    ' Display name of the component
    Public Property Name As String

    ' Configuration name of the component
    Public Property Configuration As String

    ' Indicates if the component is an assembly (true) or a part/reference (false)
    Public Property IsAssembly As Boolean

    ' List of sub-components (for nested assemblies)
    Public Property Children As New List(Of AssemblyComponentItem)
End Class

''' <summary>
''' Custom property information extracted from SolidWorks
''' </summary>
Public Class PropertyToApply

    ' Property name in SolidWorks
    Public Property Name As String

    ' Property data type (text, number, date, etc.)
    Public Property Type As swCustomInfoType_e

    ' Property value as string
    Public Property Value As String

    ' Indicates if the property is configuration-specific or custom (global)
    Public Property IsConfigurationSpecific As Boolean

End Class


''' <summary>
''' Property information for UI binding in the properties grid
''' Includes a selection checkbox for batch operations
''' </summary>
Public Class PropertyInfoItem

    ' Indicates if this property is selected for operations
    Public Property Selected As Boolean

    ' Property name in SolidWorks
    Public Property Name As String

    ' Property data type (text, number, date, etc.)
    Public Property Type As swCustomInfoType_e

    ' Property value as string
    Public Property Value As String

    ' Indicates if the property is configuration-specific or custom (global)
    Public Property IsConfigurationSpecific As Boolean
End Class

''' <summary>
''' Component information for DataGridView binding in the UI
''' </summary>
Public Class AssemblyComponentRow

    ' Reference to the SolidWorks component object
    Public Property Component As Component2

    ' Display name of the component
    Public Property Name As String

    ' Configuration name of the component
    Public Property Configuration As String

    ' Indicates if the component is an assembly (true) or a part/reference (false)
    Public Property IsAssembly As Boolean

    ' Checkbox state for selecting the component for configuration-specific action
    Public Property ConfigSelected As Boolean
    ' Checkbox state for selecting the component for custom property action
    Public Property CustomSelected As Boolean

End Class
