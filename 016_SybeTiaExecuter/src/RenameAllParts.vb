' Walks every component of the active assembly, including nested sub-assemblies, and for each part
' or drawing whose configured custom property has a value, prefixes that value to the document
' name. It then saves the assembly and its references. Execute resets the shared path cache,
' checks the property name that SetCurrentConfig read, and hands the root component to
' TraverseComponent. TraverseComponent recurses by opening, activating and closing each
' sub-assembly, so swApplication.ActiveDoc is always the assembly currently being walked. Load
' must supply the SolidWorks application and SetCurrentConfig the property name before Execute
' runs.
Imports SybeTia.CCLib.Interface
Imports SybeTia.CCLib.Models
Imports SybeTia.CCLib.Const
Imports SybeTia.CLib.Models.Locales
Imports SybeTia.CCLib.Helpers
Imports SybeTia.CLib.Extensions
Imports SybeTia.Packages.SW
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports System.Runtime.InteropServices

<Guid("2987665B-E99C-40E3-9A87-0975DE79B7B0")>
Class RenameAllParts
    Implements IMCETool

    Public Property _ConsoleView As MCEProgressConsole = New MCEProgressConsole(5)
    Private cache As Collection
    Private propName As String
    Private _ToolData As CLib.Models.Tool
    Public Property ToolData As CLib.Models.Tool Implements IMCETool.ToolData
        Get
            Return _ToolData
        End Get
        Set(value As CLib.Models.Tool)
            ' The setter overwrites whatever title the caller passed with the localized tool title
            ' before storing the tool data.
            value.Title = LocalesManager.CurrentLocale.SECTIONS.TOOLS.RenameAllParts.TITLE
            _ToolData = value
        End Set
    End Property


    Public Function GetLocale() As Object Implements IMCETool.GetLocale
        Return LocalesManager.CurrentLocale.SECTIONS.TOOLS.RenameAllParts
    End Function

    ''' <summary>
    ''' The settings menu is built with this tool instance, and GetConfigView refreshes its
    ''' configuration list on every call.
    ''' </summary>
    Public Property _ConfigView As toolSettingsMenu = New toolSettingsMenu(Me)
    Public Function GetConfigView(cfgs As List(Of MCEToolConfig)) As Object Implements IMCETool.GetConfigView
        _ConfigView.SetCfgs(cfgs)
        Return _ConfigView
    End Function
    Public Function GetDefaultConfig() As MCEToolConfig Implements IMCETool.GetDefaultConfig

        ' The single default setting names the custom property whose value becomes the name
        ' prefix, starting as "REF".
        Return New MCEToolConfig With {
            .Name = LocalesManager.CurrentLocale.SECTIONS.TOOLS.DEFAULT_CONFIGURATION_TITLE,
            .Properties = New List(Of MCProperty) From {
                New MCProperty With {
                    .Name = "PROPERTY_NAME",
                    .Type = MCPropertyType_e.Text,
                    .Value = "REF"
                }
            }
        }
    End Function

    'recursively travels all assembly components and sub-assembly components
    Function TraverseComponent(swComp As Component2,
                                 nLevel As Long) As Boolean


        Dim swSubAssm As ModelDoc2

        Dim swChildComp As Component2
        Dim TARGET_ERROR As Long
        Dim targetWarning As Long
        Dim swModel, swModelTarg As ModelDoc2

        Dim vChildComp As Object

        Dim i As Long
        Dim swModelDocExt As ModelDocExtension
        Dim swModelTargExt As ModelDocExtension

        Dim bRetVal As Boolean
        Dim propVal As String
        Dim propTextVal As String
        Dim linkProp As Boolean
        Dim Cancel As Boolean
        Dim list As Dictionary(Of String, String)

        Dim newFileName As String

        Dim oldFileName As String

        ' The path cache is shared across the whole recursion, so a file reached through several
        ' sub-assemblies is handled only once per Execute.
        vChildComp = swComp.GetChildren
        list = New Dictionary(Of String, String) From {{"TARGET_NAME", swComp.GetPathName}}
        _ConsoleView.AddMessage(LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.TOOLS.TREATMENT_IN_PROGRESS, list), Nothing)
        For i = 0 To UBound(vChildComp)

            swChildComp = vChildComp(i)

            Dim path = swChildComp.GetPathName
            If IO.File.Exists(path) Then



                ' Only parts and drawings are renamed, matched on the last six characters of the
                ' path regardless of case, and only when they are not yet cached, not virtual and
                ' not suppressed.
                If Not DoesItemExist(cache, path) And (UCase(Right(path, 6)) = "SLDPRT" Or UCase(Right(path, 6)) = "SLDDRW") And Not swChildComp.IsVirtual And Not swChildComp.IsSuppressed Then

                    cache.Add(path)

                    ' ActiveDoc is the top assembly, or the sub-assembly activated before this
                    ' level of recursion, and it is the document that performs the rename and the
                    ' saves.
                    swModel = swApplication.ActiveDoc
                    swModelTarg = swChildComp.GetModelDoc2

                    Dim part_refNO As String
                    If Not swModelTarg Is Nothing Then
                        swModelTargExt = swModelTarg.Extension
                        swModelDocExt = swModel.Extension

                        ' Reads the configured property from the part's general
                        ' (non-configuration) custom properties, and the resolved value lands in
                        ' propTextVal.
                        bRetVal = swModelTargExt.CustomPropertyManager("").Get6(
                            propName, False, propVal, propTextVal, linkProp, Cancel) <> 0
                        ' A part with an empty or missing property value is left untouched: no
                        ' selection, rename, save or drawing move happens.
                        If propTextVal <> "" Then
                            part_refNO = propTextVal
                            ' The component is selected in the active assembly because
                            ' RenameDocument acts on the current selection.
                            swModelDocExt.SelectByID2(swChildComp.Name2, "COMPONENT", 0, 0, 0, False, 0, Nothing, 0)
                            ' Skipping titles that already contain the value keeps repeated runs
                            ' from stacking the prefix.
                            If InStr(swModelTarg.GetTitle, part_refNO) = 0 Then
                                ' Drops the last seven characters of the title and prepends the
                                ' value, e.g. "Bracket.SLDPRT" with value "A1" becomes
                                ' "A1Bracket".
                                swModelDocExt.RenameDocument(part_refNO + Left(swModelTarg.GetTitle, Len(swModelTarg.GetTitle) - 7))
                                _ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.RenameAllParts.SUFIX_ADDED_TO_DOCUMENT} {swModelTarg.GetTitle}  '{part_refNO}'", Color.Gray)

                                Dim res As Boolean
                                ' Saves the active assembly silently, then again with its
                                ' referenced documents so the renamed part is written too.
                                res = swModel.Save3(swSaveAsOptions_e.swSaveAsOptions_Silent, TARGET_ERROR, targetWarning)
                                res = swModel.Save3(swSaveAsOptions_e.swSaveAsOptions_SaveReferenced, TARGET_ERROR, targetWarning)
                            Else
                                _ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.RenameAllParts.SUFIX_ALREADY_AT_DOCUMENT} : {path} ", Color.Gray)
                            End If


                            newFileName = Left(path, InStrRev(path, IO.Path.DirectorySeparatorChar) - 1) & IO.Path.DirectorySeparatorChar


                            ' Worked example: path "D:\w\A1Bracket.SLDPRT" with value "A1" gives
                            ' oldFileName "D:\w\A1Bracket.SLDDRW". Replace is case-sensitive here,
                            ' so only an upper-case "SLDPRT" is swapped.
                            oldFileName = Replace(swChildComp.GetPathName, "SLDPRT", "SLDDRW")

                            ' The same example gives "D:\w\Bracket.SLDDRW", so a drawing still
                            ' carrying the unprefixed name is moved to the prefixed name beside
                            ' the part.
                            newFileName = Replace(swChildComp.GetPathName, part_refNO, "")
                            newFileName = Replace(newFileName, "SLDPRT", "SLDDRW")
                            If IO.File.Exists(newFileName) Then
                                IO.File.Move(newFileName, oldFileName)
                            End If

                            ' Clears the selection made for RenameDocument so it does not carry
                            ' over to the next component.
                            swModel.ClearSelection2(True)
                        End If

                    Else
                        _ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.RenameAllParts.OPEN_FILE_ERROR_CONSOLE_MESSAGE} : {path}", Color.Red)
                    End If

                ElseIf UCase(Right(path, 6)) = "SLDASM" And Not DoesItemExist(cache, path) Then
                    'if this is a subassembly then recursively call TraverseComponent
                    cache.Add(path)
                    ' A sub-assembly is opened in the component's referenced configuration and
                    ' marked as cached before recursion, so a cycle or repeat cannot re-enter it.
                    swSubAssm = swApplication.OpenDoc6(swChildComp.GetPathName, 2, 1, swChildComp.ReferencedConfiguration, TARGET_ERROR, targetWarning)
                    swModelTarg = swSubAssm
                    If Not swModelTarg Is Nothing Then
                        ' Activating the sub-assembly makes ActiveDoc inside the recursive call
                        ' refer to it.
                        swApplication.ActivateDoc(swModelTarg.GetTitle)
                        ' Any exception inside a subassembly is reported on the console and the
                        ' document is still closed, so traversal moves on to the next sibling.
                        Try
                            Dim swRootComp As Component2 = CType(swModelTarg.GetActiveConfiguration, Configuration).GetRootComponent3(True)
                            TraverseComponent(swRootComp, nLevel + 1)
                        Catch ex As Exception
                            _ConsoleView.AddMessage($"{ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message)} : {path}", Color.Red)
                        Finally
                            swApplication.CloseDoc(swModelTarg.GetTitle)
                        End Try
                    Else
                        _ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.RenameAllParts.OPEN_FILE_ERROR_CONSOLE_MESSAGE} : {path}", Color.Red)
                    End If
                Else
                    ' Reached for cached paths and also for virtual or suppressed parts and other
                    ' file types, all logged with the same message.
                    _ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.RenameAllParts.DOCUMENT_ALREADY_IN_CACHE_WARNING_CONSOLE_MESSAGE} : {path}", Color.Gray)
                End If

                'make sure the part is rebuilt
                swApplication.ActiveDoc.ForceRebuild3(True)

            Else
                _ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.RenameAllParts.DOCUMENT_NOT_FOUND_ERROR_CONSOLE_MESSAGE} : {path}", Color.Red)

            End If

        Next i
        ' The progress step advances once per traversed assembly level, not once per component.
        _ConsoleView.AddStep()
        ' The result is always True, and callers ignore it.
        Return True
    End Function

    Public Sub Execute() Implements IMCETool.Execute
        ' A new cache per run lets files be processed again on the next Execute.
        cache = New Collection
        Dim swAssem As AssemblyDoc
        Dim swRootComp As Component2
        _ConsoleView.Reset()
        ' A null, empty or whitespace-only property name stops the run before any document is
        ' touched.
        If String.IsNullOrEmpty(propName) OrElse String.IsNullOrWhiteSpace(propName) Then
            _ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.VALUE_TITLE} {LocalesManager.CurrentLocale.SECTIONS.TOOLS.RenameAllParts.CONFIG_PROPERTY_NAME_TITLE} {LocalesManager.CurrentLocale.SECTIONS.TOOLS.INVALID_TITLE}", Color.Red)
        Else
            Dim swModel = SWFunctions.ModelDoc_getDoc(swApplication, swDocumentTypes_e.swDocASSEMBLY)


            ' A Nothing result is reported as the tool being available only on assemblies.
            If swModel Is Nothing Then
                _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.OnlyAvaiableOnSwDocuments(swDocumentTypes_e.swDocASSEMBLY), Color.Red)
            Else
                Try


                    'get the root component
                    swAssem = swModel
                    ' Passing False counts components at every level, and that count sizes the
                    ' progress console.
                    Dim count As Integer = swAssem.GetComponentCount(False)
                    _ConsoleView.Reset(count)
                    Dim path As String = swModel.GetPathName
                    swRootComp = CType(swModel.GetActiveConfiguration, Configuration).GetRootComponent3(True)

                    Dim list As New Dictionary(Of String, String) From {{"TARGET_NAME", swModel.GetPathName}}

                    _ConsoleView.AddMessage(LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.TOOLS.TREATMENT_IN_PROGRESS, list), Nothing)

                    'recursively analyze the assembly'
                    Call TraverseComponent(swRootComp, 1)

                Catch ex As Exception
                    _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Nothing)
                End Try
            End If
        End If
        _ConsoleView.Finish()
    End Sub

    ''' <summary>
    ''' Linear scan over the 1-based Collection, so each lookup costs time proportional to the
    ''' number of cached paths.
    ''' </summary>
    Function DoesItemExist(mySet As Collection, myCheck As String) As Boolean

        Dim i As Integer

        Dim bDoesExist As Boolean = False
        For i = 1 To mySet.Count
            If myCheck = mySet(i) Then
                bDoesExist = True
                Exit For
            End If
        Next
        DoesItemExist = bDoesExist
    End Function

    ''' <summary>
    ''' Stores the SolidWorks application that Execute and TraverseComponent use for every document
    ''' call.
    ''' </summary>
    Public Sub Load(SwApp As SldWorks) Implements IMCETool.Load
        swApplication = SwApp
    End Sub


    Private swApplication As SldWorks
    Public Function GetConsoleView() As Object Implements IMCETool.GetConsoleView
        Return _ConsoleView
    End Function

    Public Function GetMainView() As Object Implements IMCETool.GetMainView
        Return Nothing
    End Function

    Public Sub SetCurrentConfig(config As MCEToolConfig) Implements IMCETool.SetCurrentConfig

        CurrentConfig = config
        ' Re-reads the property name from the new configuration so Execute always uses the current
        ' setting.
        propName = CurrentConfig.GetPropertyValue("PROPERTY_NAME", False) 'Just in case the global var has been wrongly modify
    End Sub
    Private CurrentConfig As MCEToolConfig
End Class
