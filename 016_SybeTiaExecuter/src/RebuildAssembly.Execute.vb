Imports SybeTia.CCLib.[Interface]
Imports SybeTia.CCLib.Helpers
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Partial Public Class RebuildAssembly

    ''' <summary>
    ''' Rebuilds the active assembly with every component at all levels.
    ''' </summary>
    Public Sub Execute() Implements IMCETool.Execute
        _ConsoleView.Reset()
        Dim swModel As ModelDoc2 = SWFunctions.ModelDoc_getDoc(currentSwApp, swDocumentTypes_e.swDocASSEMBLY)
        If swModel Is Nothing Then
            _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.OnlyAvaiableOnSwDocuments(swDocumentTypes_e.swDocASSEMBLY), Color.Red)
        Else
            Try
                _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.REBUILDING_CONSOLE_MESSAGE, Color.Blue)
                ' False rebuilds the components too, not only the top level.
                swModel.ForceRebuild3(False)
                _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.REBUILDING_FINISHED_CONSOLE_MESSAGE, Color.Blue)
            Catch ex As Exception
                _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Color.Red)
            End Try
        End If
        _ConsoleView.Finish()
    End Sub

End Class
