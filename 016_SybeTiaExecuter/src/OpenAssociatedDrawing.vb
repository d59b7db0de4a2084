' Finds and opens the drawings that reference the active part or assembly, or the components
' selected in it. Execute checks the document type, then FindDrawings picks the target paths: the
' document itself when nothing is selected, otherwise each selected component's file. For every
' target, FindAssociatedDrawings scans all .slddrw files under the document's folder and its
' subfolders and keeps those whose dependency list contains the target path. OpenDrawings then
' opens each drawing found, in detailing mode when the OPEN_DRAWING_DETAILING setting loaded by
' SetCurrentConfig is true.
Imports SybeTia.CCLib
Imports SybeTia.CCLib.Const
Imports SybeTia.CCLib.Helpers
Imports SybeTia.CCLib.Models
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SybeTia.CCLib.Interface

<Guid("0F6DE536-9CB8-4A95-873C-134BF68724ED")>
Public Class OpenAssociatedDrawing
    Implements CCLib.Interface.IMCETool

    Dim swApplication As SldWorks
    Dim CurrentConfig As MCEToolConfig
    Public Property _ConsoleView As New MCEProgressConsole(5)

    Private _ToolData As CLib.Models.Tool
    Public Property ToolData As CLib.Models.Tool Implements CCLib.Interface.IMCETool.ToolData
        Get
            Return _ToolData
        End Get
        Set(value As CLib.Models.Tool)
            value.Title = LocalesManager.CurrentLocale.SECTIONS.TOOLS.OpenAssociatedDrawing.TITLE
            _ToolData = value
        End Set
    End Property

    Public Overloads Property _ConfigView As New toolSettingsMenu(Me)
    ''' <summary>
    ''' Stays False until SetCurrentConfig reads the OPEN_DRAWING_DETAILING property.
    ''' </summary>
    Dim OPEN_DRAWING_DETAILING As Boolean = False
    Public Function GetConfigView(cfgs As List(Of MCEToolConfig)) As Object Implements CCLib.Interface.IMCETool.GetConfigView
        _ConfigView.SetCfgs(cfgs)
        Return _ConfigView
    End Function

    Public Sub Load(SwApp As SldWorks) Implements CCLib.Interface.IMCETool.Load
        swApplication = SwApp
    End Sub

    Public Function GetConsoleView() As Object Implements CCLib.Interface.IMCETool.GetConsoleView
        Return _ConsoleView
    End Function

    Public Function GetDefaultConfig() As MCEToolConfig Implements CCLib.Interface.IMCETool.GetDefaultConfig
        ' The single OPEN_DRAWING_DETAILING property defined here is the one SetCurrentConfig
        ' reads back by name.
        Return New MCEToolConfig With {
            .Name = LocalesManager.CurrentLocale.SECTIONS.TOOLS.DEFAULT_CONFIGURATION_TITLE,
            .Properties = New List(Of MCProperty) From {
            New MCProperty With {
                .Name = "OPEN_DRAWING_DETAILING",
                .Type = MCPropertyType_e.Boolean, .Value = False}}}
    End Function

    Public Function GetMainView() As Object Implements CCLib.Interface.IMCETool.GetMainView
        Return Nothing
    End Function

    Public Sub SetCurrentConfig(config As MCEToolConfig) Implements CCLib.Interface.IMCETool.SetCurrentConfig
        CurrentConfig = config
        ' Falls back to False when the configuration lacks the property.
        OPEN_DRAWING_DETAILING = CurrentConfig.GetPropertyValue("OPEN_DRAWING_DETAILING",
                                                                          False)

    End Sub
    Public Sub Execute() Implements CCLib.Interface.IMCETool.Execute
        swApplication = swApplication
        Dim model As ModelDoc2 = swApplication.ActiveDoc

        Try

            _ConsoleView.Reset()
            _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.EXECUTION_VERIFYING_CURRENT_DOCUMENT_MESSAGE)

            ' Accepts only the part and assembly document types named in the error message below.
            If model IsNot Nothing AndAlso (model.GetType() = 2 OrElse model.GetType() = 1) Then
                _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.EXECUTION_VERIFYING_CURRENT_DOCUMENT_SUCCEED_MESSAGE)
                _ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.OpenAssociatedDrawing.LISTING_DOCUMENT_RELATED_FILES_CONSOLE_MESSAGE} {model.GetTitle} ")

                ' Can throw for a never-saved document, because its folder path is empty; the
                ' Catch below reports it.
                Dim vPaths = Me.FindDrawings(model)
                _ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.OpenAssociatedDrawing.NUMBER_OF_RELATED_DOCUMENTS_CONSOLE_MESSAGE}: {vPaths.Count}")
                Me.OpenDrawings(vPaths)

            Else


                _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.OnlyAvaiableOnSwDocuments(swDocumentTypes_e.swDocPART,
                                                                                    swDocumentTypes_e.swDocASSEMBLY), Color.Red)

            End If
        Catch ex As Exception
            _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Color.Red)
        End Try
        _ConsoleView.Finish()

    End Sub

    Public Sub OpenDrawings(vPaths As List(Of String))

        If vPaths.Count > 0 Then
            ' Resizes the console to one progress step per drawing path.
            _ConsoleView.Reset(vPaths.Count)
            For Each swFile In vPaths
                _ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.OpenAssociatedDrawing.OPENING_DRAWING_DOCUMENT_CONSOLE_MESSAGE} {swFile}")

                Dim DrawingsSpec As DocumentSpecification = swApplication.GetOpenDocSpec(swFile)
                If (Me.OPEN_DRAWING_DETAILING) Then
                    ' The flag is only ever set to True; otherwise the specification keeps the
                    ' value GetOpenDocSpec gave it.
                    DrawingsSpec.DetailingMode = True
                End If
                Dim OpenDrw As ModelDoc2 = swApplication.OpenDoc7(DrawingsSpec)
                If (OpenDrw Is Nothing) Then
                    ' A failed open is reported with the specification's error code, and the loop
                    ' continues with the next drawing.
                    _ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.OpenAssociatedDrawing.OPENING_DRAWING_DOCUMENT_ERROR_CONSOLE_MESSAGE} : {DrawingsSpec.Error}")
                End If
                _ConsoleView.AddStep()
            Next
        Else
            _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.OpenAssociatedDrawing.NO_DRAWING_FILES_DETECTED_ERROR_CONSOLE_MESSAGE)

        End If

    End Sub
    Function FindDrawings(model As ModelDoc2) As List(Of String)
        Dim retPaths As New List(Of String)
        Dim i As Integer
        Dim swSelMgr As SelectionMgr

        swSelMgr = model.SelectionManager

        ' This is the folder including its trailing separator, so "D:\Proj\Top.sldasm" gives
        ' "D:\Proj\". An unsaved document has an empty path, which makes this empty, and GetFiles
        ' then throws into Execute's Catch.
        Dim dir As String = Left(model.GetPathName, InStrRev(model.GetPathName, IO.Path.DirectorySeparatorChar))
        ' An argument of -1 counts selections of every mark; with no selection, only drawings of
        ' the document itself are searched.
        If swSelMgr.GetSelectedObjectCount2(-1) = 0 Then

            retPaths = FindAssociatedDrawings(dir, model.GetPathName).Distinct.ToList
        Else
            ' Selection indices start at 1.
            For i = 1 To swSelMgr.GetSelectedObjectCount2(-1)

                ' Returns Nothing for selections that do not belong to a component, and those are
                ' skipped.
                Dim swComp As Component2 = swSelMgr.GetSelectedObjectsComponent4(i, -1)
                If swComp IsNot Nothing Then

                    Dim filePath As String = swComp.GetPathName()
                    If model.IsOpenedViewOnly() Then
                        ' For a view-only document, the stored component path is re-based onto the
                        ' document's folder by ResolveReferencePath.
                        filePath = ResolveReferencePath(model.GetPathName(), filePath)
                    End If


                    ' Results for several selected components are merged without duplicates; the
                    ' whole folder tree is scanned again for each component.
                    retPaths = retPaths.Concat(FindAssociatedDrawings(dir, filePath)).Distinct.ToList
                End If
            Next
        End If


        Return retPaths
    End Function
    Function FindAssociatedDrawings(rootDir As String, filePath As String) As List(Of String)
        Dim dwgPaths As List(Of String)
        Dim allDwgFiles As List(Of String)
        Dim dwgFiles As List(Of String)

        ' Searches rootDir recursively; the extension test ignores case, so ".SLDDRW" also
        ' matches.
        allDwgFiles = IO.Directory.GetFiles(rootDir, "*", IO.SearchOption.AllDirectories).Where(Function(f) f.EndsWith(".slddrw", StringComparison.OrdinalIgnoreCase)).ToList
        dwgFiles = CollectDrawingFilesFromFolder(allDwgFiles, filePath)
        If dwgFiles IsNot Nothing Then
            dwgPaths = dwgFiles
        Else
            dwgPaths = New List(Of String)
        End If

        Return dwgPaths
    End Function

    Function CollectDrawingFilesFromFolder(folderFilePaths As List(Of String), targetFilePath As String) As List(Of String)
        Dim findFilePaths As New List(Of String)

        For Each drwFilePath In folderFilePaths
            If IsReferencingDrawing(drwFilePath, targetFilePath) Then
                findFilePaths.Add(drwFilePath)
            End If
        Next
        Return findFilePaths
    End Function

    Function IsReferencingDrawing(drwFilePath As String, destFilePath As String) As Boolean
        Dim varDepFiles As Object

        ' Reads the drawing's dependency list from its file path; Nothing means no dependencies
        ' were returned.
        varDepFiles = swApplication.GetDocumentDependencies2(drwFilePath, False, True, False)
        If Not varDepFiles Is Nothing Then
            For i As Integer = 0 To UBound(varDepFiles)
                ' Plain string equality, so the target must appear exactly as the dependency list
                ' spells it, case included under VB's default binary comparison.
                If destFilePath = varDepFiles(i) Then
                    Return True
                End If
            Next
        End If
        Return False
    End Function

    Function ResolveReferencePath(rootDocPath As String, refPath As String) As String
        Dim relPath As Object
        Dim resolvedPath As String
        Dim fragment As String

        relPath = Split(refPath, IO.Path.DirectorySeparatorChar)
        resolvedPath = rootDocPath
        ' Folder of the root document without its trailing separator.
        resolvedPath = Left(resolvedPath, InStrRev(resolvedPath, IO.Path.DirectorySeparatorChar) - 1)
        ' Builds ever longer tails of refPath and returns the first one that exists. Example: root
        ' "D:\Proj\Top.sldasm" and reference "C:\Old\Sub\P.sldprt" try "D:\Proj\P.sldprt", then
        ' "D:\Proj\Sub\P.sldprt", then "D:\Proj\Old\Sub\P.sldprt"; index 0, the drive, is never
        ' used.
        For i = UBound(relPath) To 1 Step -1
            fragment = relPath(i) & IIf(fragment <> "", IO.Path.DirectorySeparatorChar, "") & fragment
            Dim candidatePath As String = resolvedPath & IO.Path.DirectorySeparatorChar & fragment
            ' Dir returns a non-empty name only when the candidate file exists.
            If Dir(candidatePath) <> "" Then
                Return candidatePath
            End If
        Next
        ' When no tail exists under the root folder, the reference path is returned unchanged.
        Return refPath
    End Function

    Public Function GetLocale() As Object Implements CCLib.Interface.IMCETool.GetLocale
        Return LocalesManager.CurrentLocale.SECTIONS.TOOLS.OpenAssociatedDrawing
    End Function
End Class
