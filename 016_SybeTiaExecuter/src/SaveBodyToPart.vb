' Splits a SolidWorks part into separate part files, one per solid body, written to a configured
' folder. Load supplies the application object and SetCurrentConfig supplies the output folder.
' Execute reads both, so those two calls must come first. Execute takes the bodies from the
' current selection through GetSelectedBodies and GetSelectedObjectBody, or every visible solid
' body when the selection yields none. For each body it selects that body alone and saves the
' selection to the path built by GetOutFilePath and ReplaceInvalidPathSymbols. Progress and errors
' go to the shared console view, which is reset at the start and finished on every exit path.
Imports SybeTia.CCLib.Helpers
Imports SybeTia.CCLib.Interface
Imports SybeTia.CCLib.Models
Imports SybeTia.CLib.Models.Locales
Imports SybeTia.CLib.Models.Locales.SECTIONS
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

<Runtime.InteropServices.Guid("8A8B589D-2A28-4E4C-9B71-DEF43C64EF04")>
Public Class SaveBodyToPart : Implements IMCETool
    ''' <summary>
    ''' Passed unchanged as the options argument of SaveToFile3 for each body.
    ''' </summary>
    Const CUT_LIST_PRPS_TRANSFER As Long = 1
    ''' <summary>
    ''' Output folder copied from the OUTPUT_DIR property in SetCurrentConfig; it stays empty until
    ''' a configuration is applied, and Execute then stops at its folder check.
    ''' </summary>
    Dim OUT_DIR As String = ""
    Dim swApp As SldWorks
    Private _ToolData As SybeTia.CLib.Models.Tool
    Public Property ToolData As SybeTia.CLib.Models.Tool Implements IMCETool.ToolData
        Get
            Return _ToolData
        End Get
        Set(value As SybeTia.CLib.Models.Tool)
            ' The incoming tool's title is overwritten with the localized title before the tool is
            ' stored.
            value.Title = CType(LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveBodyToPart, SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.MCToolLocaleBase).TITLE
            _ToolData = value
        End Set
    End Property

    Public Property _ConfigView As toolSettingsMenu = New toolSettingsMenu(Me)
    Public Function GetConfigView(cfgs As List(Of MCEToolConfig)) As Object Implements IMCETool.GetConfigView
        ' The same settings menu instance is reused on every call; only its configuration list is
        ' replaced.
        _ConfigView.SetCfgs(cfgs)
        Return _ConfigView
    End Function

    Public Property _ConsoleView As MCEProgressConsole = New MCEProgressConsole(5)

    Function GetDefaultConfig() As MCEToolConfig Implements IMCETool.GetDefaultConfig
        Return New MCEToolConfig With {
            .Name = LocalesManager.CurrentLocale.SECTIONS.TOOLS.DEFAULT_CONFIGURATION_TITLE,
            .Properties = New List(Of MCProperty) From {
                New MCProperty With {.Name = "OUTPUT_DIR", .Type = MCPropertyType_e.FolderPath, .Value = ""}
            }
        }
    End Function

    Public Function GetLocale() As Object Implements IMCETool.GetLocale
        Return LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveBodyToPart
    End Function

    Public Sub Execute() Implements IMCETool.Execute
        _ConsoleView.Reset()
        ' Directory.Exists also returns False for an empty string, so an unset folder is reported
        ' here as invalid.
        If Not IO.Directory.Exists(OUT_DIR) Then
            _ConsoleView.AddMessage($"'{LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveBodyToPart.CONFIG_OUTPUT_DIR_TITLE}' {LocalesManager.CurrentLocale.SECTIONS.TOOLS.INVALID_TITLE}", Color.Red)
            ' Jumps past the work to END_LABEL so Finish still runs.
            GoTo END_LABEL
        End If
        Dim swDoc = SWFunctions.ModelDoc_getDoc(swApp, swDocumentTypes_e.swDocPART)
        If swDoc Is Nothing Then
            _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.OnlyAvaiableOnSwDocuments(swDocumentTypes_e.swDocPART), Color.Red)
            GoTo END_LABEL
        End If
        Try
            Dim swPrt As PartDoc = swDoc
            Dim swBodies As New List(Of Body2)
            ' The selection decides first: selected faces, edges, vertices or bodies determine
            ' which bodies are exported.
            swBodies = GetSelectedBodies(swPrt.SelectionManager)
            _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveBodyToPart.OBTAINING_BODIES_CONSOLE_MESSAGE)
            If IsNothing(swBodies) OrElse swBodies.Count = 0 Then
                swBodies = New List(Of Body2)
                ' Fallback when nothing selected maps to a body; the True argument limits the list
                ' to visible solid bodies.
                Dim swBodyFromDoc = swPrt.GetBodies2(swBodyType_e.swSolidBody, True)
                For i = 0 To UBound(swBodyFromDoc)
                    Dim Body As Body2 = swBodyFromDoc(i)
                    swBodies.Add(Body)
                Next
            End If
            _ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveBodyToPart.DETECTED_BODIES_COUNT_CONSOLE_MESSAGE}: {swBodies.Count} corpos.")
            ' The progress range is set to the body count, so each AddStep below advances by one
            ' body; with 3 bodies, three steps fill it.
            _ConsoleView.Reset(swBodies.Count)

            For Each Body As Body2 In swBodies
                Dim CustomPropertiesDict = New Dictionary(Of String, String) From {{"TARGET_NAME", Body.Name}}
                _ConsoleView.AddMessage(LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.TOOLS.TREATMENT_IN_PROGRESS, CustomPropertiesDict))
                ' Select2 with append False replaces the whole selection with this body, so
                ' SaveToFile3 writes only this body; if selecting fails, the save is skipped and
                ' the body name is logged.
                If Body.Select2(False, Nothing) Then
                    Dim filePath As String = GetOutFilePath(swPrt, Body, OUT_DIR)
                    Dim lastError, lastWarning As Long
                    ' lastError is only shown when the save fails; after a successful save the
                    ' document at filePath is closed.
                    Dim save As Boolean = swPrt.SaveToFile3(filePath, swSaveAsOptions_e.swSaveAsOptions_Silent, CUT_LIST_PRPS_TRANSFER, False, "", lastError, lastWarning)
                    If save Then
                        swApp.CloseDoc(filePath)
                    Else
                        _ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveBodyToPart.SAVING_BODY_ERROR_CONSOLE_MESSAGE} : {LocalesManager.CurrentLocale.SECTIONS.TOOLS.FILE_TITLE} {filePath} ({lastError})", Color.Red)
                    End If
                Else
                    _ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveBodyToPart.SELECTING_BODY_ERROR_CONSOLE_MESSAGE}: {Body.Name}", Color.Red)
                End If
                _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.TREATMENT_FINISHED)
                _ConsoleView.AddStep()
            Next
        Catch ex As Exception
            ' An exception ends the remaining loop; files already written stay on disk, and Finish
            ' still runs after the message.
            _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message))
        End Try
END_LABEL:
        _ConsoleView.Finish()
    End Sub
    ''' <summary>
    ''' Builds a list of distinct bodies in selection order. The index runs from 1 to the count
    ''' because SelectionMgr positions are 1-based, and mark -1 counts selections of any mark.
    ''' Entries that map to no body are skipped, and a body that is the same object reference as one
    ''' already listed is not added again. The result is an empty list, not Nothing, when nothing
    ''' qualifies.
    ''' </summary>
    Public Function GetSelectedBodies(selMgr As SelectionMgr) As List(Of Body2)
        Dim HAS_BODY As Boolean = False
        Dim selCount As Integer = selMgr.GetSelectedObjectCount2(-1)
        Dim Bodies As New List(Of Body2)
        For i = 1 To selCount
            Dim selBody = GetSelectedObjectBody(selMgr, i)
            If selBody IsNot Nothing Then
                ' The flag only spares the search for the first body; later bodies are checked
                ' against the list by reference.
                If Not HAS_BODY Then
                    Bodies.Add(selBody)
                    HAS_BODY = True
                Else
                    If Not Bodies.Any(Function(body) body Is selBody) Then
                        Bodies.Add(selBody)
                    End If
                End If
            End If
        Next
        Return Bodies
    End Function
    ''' <summary>
    ''' Maps one selected entity to its owning body: a body is returned as is, and a face, edge or
    ''' vertex yields its body through GetBody. Any other type, or an empty slot, yields Nothing.
    ''' </summary>
    Public Function GetSelectedObjectBody(selMgr As SelectionMgr, index As Integer) As Body2
        Dim selObj = selMgr.GetSelectedObject6(index, -1)
        Dim swBody As Body2
        If selObj IsNot Nothing Then
            If TypeOf selObj Is Body2 Then
                swBody = selObj
            ElseIf TypeOf selObj Is Face2 Then
                swBody = DirectCast(selObj, Face2).GetBody()
            ElseIf TypeOf selObj Is Edge Then
                swBody = DirectCast(selObj, Edge).GetBody()
            ElseIf TypeOf selObj Is Vertex Then
                swBody = DirectCast(selObj, Vertex).GetBody()
            End If
        End If
        Return swBody
    End Function
    ''' <summary>
    ''' Builds the output path from the folder and the sanitized body name plus .sldprt. An empty
    ''' outDir falls back to the folder of the part's saved path, meaning everything before its last
    ''' backslash. A trailing backslash is trimmed, so outDir "C:\Out\" and body "Cut&lt;1&gt;" give
    ''' "C:\Out\Cut_1_.sldprt". Only the file name passes through ReplaceInvalidPathSymbols, so the
    ''' folder keeps its separators.
    ''' </summary>
    Public Function GetOutFilePath(model As ModelDoc2, body As Body2, outDir As String) As String
        If outDir = "" Then
            outDir = model.GetPathName()
            If outDir = "" Then
                ' This only logs a message; the method carries on with the empty path.
                _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveBodyToPart.FILE_WAS_NEVER_SAVED_ERROR_CONSOLE_MESSAGE, Color.Red)
            End If
            outDir = Left(outDir, InStrRev(outDir, "\") - 1)
        End If
        If Right(outDir, 1) = "\" Then
            outDir = Left(outDir, Len(outDir) - 1)
        End If
        Dim ReturnValue = IO.Path.Combine(outDir, ReplaceInvalidPathSymbols($"{body.Name}.sldprt"))
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Replaces the characters a file name may not hold. For example, "Cut&lt;1&gt;.sldprt" becomes
    ''' "Cut_1_.sldprt".
    ''' </summary>
    Public Function ReplaceInvalidPathSymbols(path As String) As String
        Dim fileName As String = path
        ' Each symbol is replaced by an underscore in list order; Chr(34) is the double quote.
        Dim invalidSymbols = New List(Of String) From {"/", ":", "*", "?", Chr(34), "<", ">", "|"}
        For Each Symbol In invalidSymbols
            fileName = Replace(fileName, Symbol, "_")
        Next
        Return fileName
    End Function


    Public Sub Load(SwApp As SldWorks) Implements IMCETool.Load
        Me.swApp = SwApp
    End Sub
    Public Function GetConsoleView() As Object Implements IMCETool.GetConsoleView
        Return _ConsoleView
    End Function

    Public Function GetMainView() As Object Implements IMCETool.GetMainView
        Return Nothing
    End Function

    Dim CurrentConfig As MCEToolConfig
    Public Sub SetCurrentConfig(config As MCEToolConfig) Implements IMCETool.SetCurrentConfig
        CurrentConfig = config
        ' The folder is kept as text and read on each Execute, so a changed configuration applies
        ' from the next run.
        OUT_DIR = CStr(config.GetPropertyValue("OUTPUT_DIR", False))
    End Sub

End Class
