''' <summary>
''' Panel shown for the export command; the owning ExportFacesToDXFOrDWG instance arrives through
''' the constructor.
''' </summary>
Public Class ucExportFacesToDXFOrDWGMainView
    Dim mainInstance As ExportFacesToDXFOrDWG

    Sub New(instance As ExportFacesToDXFOrDWG)

        ' This call is required by the designer.
        InitializeComponent()
        Me.mainInstance = instance

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Empty body, so a selection change has no effect on this panel.
    ''' </summary>
    Sub SelectionChanged()

    End Sub

End Class
