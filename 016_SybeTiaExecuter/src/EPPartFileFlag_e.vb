''' <summary>
''' State of a part file in the export list: shown in the model, hidden there, or selected.
''' </summary>
Public Enum EPPartFileFlag_e
    Visible
    Hidden
    Selected
End Enum
