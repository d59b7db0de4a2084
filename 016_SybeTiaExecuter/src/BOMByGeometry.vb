' Implements a SolidWorks tool that rebuilds a drawing's bill of materials from cut-list geometry
' groups, passing each step to the shared BBGInstance. Load gives BBGInstance the application and
' console, and SetCurrentConfig copies the quantity header and template path into it, so both must
' run before Execute. Execute acts only on drawings. It takes the selected view's model and a
' temporary original BOM, loads that BOM into the general table, converts the assembly to a part,
' groups the part's cut-list geometry, updates the table from those groups and inserts it. A
' Finally block then closes the temporary documents, deletes the converted part file and removes
' the temporary BOM.
Imports SybeTia.CCLib.Interface
Imports SybeTia.CLib.Models
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Runtime.InteropServices
Imports SybeTia.CLib.Models.Locales.SECTIONS.TOOLS

''' <summary>
''' The GuidAttribute fixes the type's GUID, so it stays the same from build to build instead of
''' being generated.
''' </summary>
<Guid("82134DFB-5409-47EB-9E19-A71989F08B7D")>
Public Class BOMByGeometry
    Implements IMCETool

    Private Property _toolData As Tool
    Private Property swApp As SldWorks
    ''' <summary>
    ''' Built once with this tool as owner; GetConfigView reuses the same instance on every call.
    ''' </summary>
    Private Property ConfigView As New toolSettingsMenu(Me)

    Public Property ToolData As Tool Implements IMCETool.ToolData
        Get
            Return Me._toolData
        End Get
        Set(value As Tool)
            ' The setter changes the Tool object passed in, replacing its Title with the localized
            ' one before storing it.
            value.Title = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.BOMByGeometry.TITLE
            Me._toolData = value
        End Set
    End Property

    ''' <summary>
    ''' A single console per tool instance; Load passes this same object to BBGInstance, so messages
    ''' from both go to one place.
    ''' </summary>
    Private Property ConsoleView As MCEProgressConsole = New MCEProgressConsole(5)
    Private Property _CurrentConfig As CCLib.Models.MCEToolConfig


    Public Sub Load(SwApp As SldWorks) Implements CCLib.Interface.IMCETool.Load
        Me.swApp = SwApp
        BBGInstance.SwApp = SwApp ' BBGInstance and this classes shares SwApp declaration avoiding unnecessary and not updatable duplications
        BBGInstance.ConsoleView = Me.ConsoleView ' BBGInstance and this classes shares ConsoleView declaration avoiding unnecessary and not updatable duplications
    End Sub

    Public Sub Execute() Implements CCLib.Interface.IMCETool.Execute
        ' The console is shared with BBGInstance, so resetting it here also starts that side's
        ' output afresh for this run.
        Me.ConsoleView.Reset(10)

        Try
            Dim swDoc As ModelDoc2 = SWFunctions.ModelDoc_getDoc(Me.swApp, Me)
            If swDoc Is Nothing Then
                Me.ConsoleView.AddMessage(CCLib.Helpers.ExecutionCommonErrorMessagesGenerator.OnlyAvaiableOnSwDocuments(Me), Color.Red)
                ' Exit Try jumps past the inner Try, so its Finally never runs and Finish is
                ' reached directly.
                Exit Try
            End If

            Dim swDoctype As swDocumentTypes_e = SybeTia.Decoder.Helper.MCD_ObjectHelper.GetDocType(swDoc)
            ' Parts and assemblies fall through with no message; only drawings do any work.
            If swDoctype = swDocumentTypes_e.swDocDRAWING Then
                ' These are declared outside the inner Try so the Finally can see them. Each stays
                ' Nothing until its step succeeds, and the Finally cleans up only the ones that
                ' are set.
                Dim firstView As ModelDoc2 = Nothing
                Dim bomTableAnnotation As BomTableAnnotation = Nothing
                Dim partDoc As ModelDoc2 = Nothing
                Try
                    BBGInstance.ProcessSelectedDrawingViewDoc(swDoc, firstView, bomTableAnnotation)
                    ' If no view is produced, nothing is reported and the Finally still runs.
                    If firstView IsNot Nothing Then
                        If bomTableAnnotation Is Nothing Then
                            Me.ConsoleView.AddMessage(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.BOMByGeometry.FAILURE_INSERTING_ORIGINAL_BOM_TABLE_MESSAGE, Color.Red)
                        Else
                            Dim bomTable As TableAnnotation = bomTableAnnotation ' Necessary cast to TableAnnotation to avoid a bug with Solidworks functions
                            ' The active configuration name of the view's referenced model decides
                            ' which configuration's BOM content is loaded.
                            BBGInstance.BuildGeneralTableContent(bomTable, firstView.ConfigurationManager.ActiveConfiguration.Name) ' Set General Table with original BOM Content
                            bomTableAnnotation = bomTable ' Cast to BomTableAnnotation to recover compatibility with soliworks original BOM

                            ' The match against the configured header is exact, so a header that
                            ' differs only in case or spacing (for example "Qty" against the
                            ' default "QTY.") reports this error.
                            If Not BBGInstance.InProgressTableData.ColumnsHeaders.Contains(BBGInstance.QUANTITY_PROPERTY_NAME) Then
                                Dim placerholders As Dictionary(Of String, String) = New Dictionary(Of String, String) From {
                                        {"COLUMN_NAME", BBGInstance.QUANTITY_PROPERTY_NAME}
                                    }
                                Me.ConsoleView.AddMessage(CCLib.Helpers.LocalesManager.InjectPropertyValues(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.BOMByGeometry.QUANTITY_COLUMN_NAME_WERENT_FOUND_ERROR_MESSAGE, placerholders), Color.Red)
                            Else
                                BBGInstance.ConvertAssemblyToPart(swDoc, firstView, partDoc) ' partDoc variable get value inside ConvertAssemblyToPart
                                If partDoc Is Nothing Then
                                    Me.ConsoleView.AddMessage(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.BOMByGeometry.SAVE_ASSEMBLY_AS_PART_FAIL_MESSAGE, Color.Red)
                                Else
                                    ' GetPartCutListGeometryGroups fills this dictionary; if it is
                                    ' still empty afterwards, that counts as a failed calculation.
                                    Dim geometriesData As Dictionary(Of Guid, List(Of String)) = New Dictionary(Of Guid, List(Of String))
                                    BBGInstance.GetPartCutListGeometryGroups(partDoc, geometriesData)
                                    If geometriesData.Count = 0 Then
                                        Me.ConsoleView.AddMessage(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.BOMByGeometry.GEOMETRY_GROUPS_CALCULATION_FAIL_MESSAGE, Color.Red)
                                    Else
                                        BBGInstance.UpdateGeneralTableContentAccordingToGeometryGroups(geometriesData)
                                        BBGInstance.InsertGeneralTableContent(swDoc)
                                    End If
                                End If
                            End If
                        End If
                    End If

                Finally
                    ' Runs even when a step above throws, before the exception reaches Catch.
                    Me.ConsoleView.AddMessage(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.BOMByGeometry.CLEANING_USELESS_DATA_MESSAGE) ' For cleaing section
                    ' The drawing is made active again first, so the later SelectByID2 and
                    ' EditDelete on swDoc act on the drawing and not on a temporary document.
                    Me.swApp.ActivateDoc3(swDoc.GetPathName(), False, swRebuildOnActivation_e.swDontRebuildActiveDoc, Nothing)
                    If Not firstView Is Nothing Then
                        Dim firstViewPath As String = firstView.GetPathName()
                        Me.swApp.CloseDoc(firstViewPath)
                    End If
                    If Not partDoc Is Nothing Then
                        Dim partDocPath As String = partDoc.GetPathName()
                        Me.swApp.CloseDoc(partDocPath) ' Close converted part assembly model
                        ' The file is deleted after CloseDoc, so the converted part is no longer
                        ' open when it is removed.
                        System.IO.File.Delete(partDocPath) ' Delete converted part
                    End If

                    If Not bomTableAnnotation Is Nothing Then ' Delete Temporal original bom
                        Dim bomTableAnnotationName As String = bomTableAnnotation.BomFeature.Name
                        ' With Append set to False, the temporary BOM feature becomes the only
                        ' selection, so EditDelete removes just that feature.
                        Dim bomTableAnnotationSelected As Boolean = swDoc.Extension.SelectByID2(bomTableAnnotationName, "BOMFEATURE", 0, 0, 0, False, 0, Nothing, 0)
                        ' If the feature cannot be selected by name, the temporary BOM is left in
                        ' the drawing with no message.
                        If bomTableAnnotationSelected Then
                            swDoc.EditDelete()
                        End If
                    End If
                End Try
            End If

        Catch ex As Exception
            ' Exceptions from the Finally cleanup also reach here, because that Finally sits
            ' inside this outer Try.
            Me.ConsoleView.AddMessage(CCLib.Helpers.ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Color.Red)
        End Try

        ' Runs on every path: non-drawing documents, early exits and caught exceptions.
        Me.ConsoleView.Finish()
    End Sub

    ''' <summary>
    ''' Writes into shared BBGInstance fields, so this call affects every later Execute until it is
    ''' called again.
    ''' </summary>
    Public Sub SetCurrentConfig(config As CCLib.Models.MCEToolConfig) Implements CCLib.Interface.IMCETool.SetCurrentConfig
        Me._CurrentConfig = config
        ' Dependent configuration management:
        BBGInstance.QUANTITY_PROPERTY_NAME = Me._CurrentConfig.GetPropertyValue("QUANTITY_COLUMN_HEADER", False)
        Dim templateFilePath As String = Me._CurrentConfig.GetPropertyValue("BOM_TEMPLATE", False)
        ' An empty path is accepted and means no template. A path to a missing file is only
        ' reported, and BOM_TEMPLATE_FILEPATH keeps whatever value it already had.
        If System.IO.File.Exists(templateFilePath) OrElse templateFilePath = String.Empty Then
            BBGInstance.BOM_TEMPLATE_FILEPATH = templateFilePath
        Else
            Dim placerholders As Dictionary(Of String, String) = New Dictionary(Of String, String) From {
                        {"TARGET_FILE", templateFilePath}
                    }
            Me.ConsoleView.AddMessage(CCLib.Helpers.LocalesManager.InjectPropertyValues(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.FILE_DOESNT_EXIST_MESSAGE, placerholders), Color.Red)
        End If
    End Sub

    Public Overloads Function GetLocale() As Object Implements CCLib.Interface.IMCETool.GetLocale
        Return CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.BOMByGeometry
    End Function

    Public Overloads Function GetConsoleView() As Object Implements CCLib.Interface.IMCETool.GetConsoleView
        Return Me.ConsoleView
    End Function

    ''' <summary>
    ''' The defaults pass SetCurrentConfig's checks: the header is "QTY." and the template path is
    ''' empty, with file picking limited to the .sldbomtbt extension.
    ''' </summary>
    Public Function GetDefaultConfig() As CCLib.Models.MCEToolConfig Implements CCLib.Interface.IMCETool.GetDefaultConfig
        Dim newCfg As CCLib.Models.MCEToolConfig = New CCLib.Models.MCEToolConfig
        With newCfg
            .Name = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.DEFAULT_CONFIGURATION_TITLE
            .Properties = New List(Of CCLib.Models.MCProperty) From {
                New CCLib.Models.MCProperty With {
                    .Name = "QUANTITY_COLUMN_HEADER",
                    .Type = CCLib.Const.MCPropertyType_e.text,
                    .Value = "QTY."
                },
                New CCLib.Models.MCProperty With {
                    .Name = "BOM_TEMPLATE",
                    .Type = CCLib.Const.MCPropertyType_e.OpenFilePath,
                    .Value = String.Empty,
                    .DependencyLogic = CCLib.Const.MCPropertyDependencyLogic_e.FilePathAllowedExtension,
                    .Dependencies = New List(Of String) From {".sldbomtbt"}
                }
            }
        End With
        Return newCfg
    End Function

    Public Function GetMainView() As Object Implements CCLib.Interface.IMCETool.GetMainView
        Return Nothing
    End Function

    ''' <summary>
    ''' The same view object is returned each time, and the list passed in is handed to it on every
    ''' call.
    ''' </summary>
    Public Function GetConfigView(configs As List(Of CCLib.Models.MCEToolConfig)) As Object Implements CCLib.Interface.IMCETool.GetConfigView
        ConfigView.SetCfgs(configs)
        Return ConfigView
    End Function
End Class
