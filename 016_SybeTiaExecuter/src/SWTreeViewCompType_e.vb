''' <summary>
''' Kind of an entry of the CAD tree view: a document, a cut-list folder or a body.
''' </summary>
Public Enum SWTreeViewCompType_e
    Assembly
    Part
    SheetMetal
    Weldment
    SolidBody
    Folder
End Enum
