' Exports a SolidWorks bill of materials to an Excel file, as a tool that plugs into the executer
' manager through CCLib.Interface.IMCETool. The manager calls Load to hand over the SldWorks
' instance, and SetCurrentConfig to copy the chosen configuration's properties into private
' fields; Execute then works only from those fields. Execute checks that Excel can be created,
' that the active document is an assembly or drawing, and that the template file exists. It then
' inserts a temporary BOM table, asks for an .xls path, saves the table there and undoes the
' insertion. Each outcome is reported through the shared progress console.
Imports SolidWorks.Interop.swconst

<System.Runtime.InteropServices.Guid("8DEAEAC0-068D-40AA-9D8B-B5507392FD02")>
Public Class ExportBOMToExcel
    Implements CCLib.Interface.IMCETool

    ''' <summary>
    ''' The same console instance is returned by GetConsoleView on every call. Execute calls Reset
    ''' on it at the start of each run and Finish on each of its exit paths.
    ''' </summary>
    Public Property _ConsoleView As New MCEProgressConsole(5)

    ''' <summary>
    ''' Configuration for this instance Tool. (Saved or modified config)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CurrentConfig As CCLib.Models.MCEToolConfig

    ''' <summary>
    ''' SldWorks Instance provided by executerManager when Tool is Loaded
    ''' </summary>
    ''' <remarks></remarks>
    Dim swApp As SolidWorks.Interop.sldworks.SldWorks
#Region "Tool Properties (Associated to config markers)"
    ''' <summary>
    ''' These fields are assigned only by SetCurrentConfig, using the property names defined in
    ''' GetDefaultConfig. If Execute runs before SetCurrentConfig, it uses the initial values
    ''' written here.
    ''' </summary>
    Private Property DOCUMENT_CONFIGURATION_OPT As String = String.Empty
    Private Property INCLUDE_THUMBNAILS As Boolean = False
    Private Property INCLUDE_HIDDEN As Boolean = False
    Private Property TEMPLATE_PATH As String = False
    Private Property INCLUDE_DISSOLVE_PART_LEVEL_ROWS As Boolean = False
    Private Property INCLUDE_DETAILED_CUTLIST As Boolean = False
    Private Property BOM_TYPE As SolidWorks.Interop.swconst.swBomType_e = 3
    ''' <summary>
    ''' SetCurrentConfig also forces this back to 3 whenever BOM_TYPE is not the indented type.
    ''' </summary>
    Private Property BOM_INDENTED_NUMBERING_TYPE As SolidWorks.Interop.swconst.swNumberingType_e = 3
#End Region

    Public Property _ConfigView As New toolSettingsMenu(Me)


    ''' <summary>
    ''' Passes the whole config list to the settings view and returns that same view instance each
    ''' time.
    ''' </summary>
    Public Function GetConfigView(cfgs As List(Of CCLib.Models.MCEToolConfig)) As Object Implements CCLib.Interface.IMCETool.GetConfigView
        _ConfigView.SetCfgs(cfgs)
        Return _ConfigView
    End Function

    ''' <summary>
    ''' Provide to the manager the Metadata for this tool.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ToolData As CLib.Models.Tool Implements CCLib.Interface.IMCETool.ToolData
        Get
            Return _ToolData
        End Get
        Set(value As CLib.Models.Tool)
            ' The setter overwrites whatever Title the manager supplies with the localized tool
            ' title before storing the object.
            value.Title = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportBOMToExcel.TITLE
            _ToolData = value
        End Set
    End Property
    Dim _ToolData As CLib.Models.Tool

    ''' <summary>
    ''' Provides the default Config for this Tool to the manager.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDefaultConfig() As CCLib.Models.MCEToolConfig Implements CCLib.Interface.IMCETool.GetDefaultConfig
        Dim defaultConfig As New CCLib.Models.MCEToolConfig With {
            .Name = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.DEFAULT_CONFIGURATION_TITLE
        }
        With defaultConfig
            ' Property names here must match the strings read in SetCurrentConfig, or the value no
            ' longer reaches its field. The template property lists the .sldbomtbt extension as
            ' its dependency. The BOM_TYPE and numbering defaults are the option objects
            ' themselves, looked up by name among the Options assigned just above in the same
            ' initializer. Renaming an option without updating that lookup leaves the default as
            ' Nothing.
            .Properties = New List(Of CCLib.Models.MCProperty) From {
                New CCLib.Models.MCProperty With {.Name = "BOM_TEMPLATE",
                .Type = CCLib.Const.MCPropertyType_e.OpenFilePath,
                .Value = "",
                .DependencyLogic = 3,
                .Dependencies = {".sldbomtbt"}.ToList()},
                New CCLib.Models.MCProperty With {.Name = "DOCUMENT_CONFIGURATION",
                .Type = CCLib.Const.MCPropertyType_e.Text,
                .Value = ""},
                New CCLib.Models.MCProperty With {.Name = "INCLUDE_THUMBNAILS",
                .Type = CCLib.Const.MCPropertyType_e.Boolean,
                .Value = False},
                New CCLib.Models.MCProperty With {.Name = "INCLUDE_HIDDEN",
                .Type = CCLib.Const.MCPropertyType_e.Boolean,
                .Value = False},
                New CCLib.Models.MCProperty With {.Name = "BOM_TYPE",
                .Type = CCLib.Const.MCPropertyType_e.Option,
                .Options = New List(Of CCLib.Models.MCProperty) From {
                    New CCLib.Models.MCProperty With {
                    .Type = CCLib.Const.MCPropertyType_e.IntNumber,
                    .Name = "BOM_TYPE_INDENTED_OPT",
                    .Value = swBomType_e.swBomType_Indented},
                    New CCLib.Models.MCProperty With {
                    .Name = "BOM_TYPE_PARTS_ONLY_OPT",
                    .Type = CCLib.Const.MCPropertyType_e.IntNumber,
                    .Value = swBomType_e.swBomType_PartsOnly},
                    New CCLib.Models.MCProperty With {
                    .Name = "BOM_TYPE_TOP_LEVEL_ONLY_OPT",
                    .Type = CCLib.Const.MCPropertyType_e.IntNumber,
                    .Value = swBomType_e.swBomType_TopLevelOnly}},
                .Value = .Options.Where(Function(p) (p.Name = "BOM_TYPE_INDENTED_OPT")).FirstOrDefault()
                },
                New CCLib.Models.MCProperty With {.Name = "BOM_INDENTED_NUMBERING_TYPE",
                .Type = CCLib.Const.MCPropertyType_e.Option,
                .Options = New List(Of CCLib.Models.MCProperty) From {
                    New CCLib.Models.MCProperty With {
                    .Type = CCLib.Const.MCPropertyType_e.IntNumber,
                    .Name = "BOM_INDENTED_NUMBERING_TYPE_DETAILED_OPT",
                    .Value = CType(1, swNumberingType_e)},
                    New CCLib.Models.MCProperty With {
                    .Name = "BOM_INDENTED_NUMBERING_TYPE_FLAT_OPT",
                    .Type = CCLib.Const.MCPropertyType_e.IntNumber,
                    .Value = CType(2, swNumberingType_e)},
                    New CCLib.Models.MCProperty With {
                    .Name = "BOM_INDENTED_NUMBERING_TYPE_NONE_OPT",
                    .Type = CCLib.Const.MCPropertyType_e.IntNumber,
                    .Value = CType(0, swNumberingType_e)}},
                .Value = .Options.Where(Function(p) (p.Name = "BOM_INDENTED_NUMBERING_TYPE_DETAILED_OPT")).FirstOrDefault()
                },
                New CCLib.Models.MCProperty With {.Name = "INCLUDE_DETAILED_CUTLIST",
                .Type = CCLib.Const.MCPropertyType_e.Boolean,
                .Value = True},
                New CCLib.Models.MCProperty With {.Name = "INCLUDE_DISSOLVE_PART_LEVEL_ROWS",
                .Type = CCLib.Const.MCPropertyType_e.Boolean,
                .Value = False}
            }
        End With
        Return defaultConfig
    End Function

    Public Function GetConsoleView() As Object Implements CCLib.Interface.IMCETool.GetConsoleView
        Return _ConsoleView
    End Function

    Public Function GetMainView() As Object Implements CCLib.Interface.IMCETool.GetMainView
        ' There is no main view; the tool is driven only through its settings and console views.
        Return Nothing 'UI Content to show
    End Function
    ''' <summary>
    ''' When tool is loaded this function is called and provide SolidWorks Instance tu simplify always the acces to SolidWorks Features
    ''' </summary>
    ''' <param name="swApp"></param>
    ''' <remarks></remarks>
    Public Sub Load(swApp As SolidWorks.Interop.sldworks.SldWorks) Implements CCLib.Interface.IMCETool.Load
        ' The stored instance is what Execute reads ActiveDoc from, so Load must run before
        ' Execute.
        Me.swApp = swApp
    End Sub

    Public Sub Execute() Implements CCLib.Interface.IMCETool.Execute
        ' Every exit path below, both the early returns and the normal end, finishes with a Finish
        ' call on the console.
        Me._ConsoleView.Reset(10)
        Me._ConsoleView.AddMessage(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.EXECUTION_VERIFYING_CURRENT_DOCUMENT_MESSAGE)
        ' Excel is checked before the model is touched, so a failed check leaves the document
        ' unchanged.
        If Not IsExcelInstalled() Then
            Me._ConsoleView.AddMessage(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.EXCEL_NOT_INSTALLED_ERROR_MESSAGE, Color.Red)
            Me._ConsoleView.Finish()
            Exit Sub
        End If

        Dim swModel As SolidWorks.Interop.sldworks.ModelDoc2 = swApp.ActiveDoc
#Region "Check if there is at least one file Opened and substitute the variable by the Active SolidWorks File"
        Me._ConsoleView.AddStep()
        ' Only assemblies and drawings pass; a part, or no active document at all, stops the run
        ' here. GetType here is the SolidWorks document type method of ModelDoc2, compared against
        ' swDocumentTypes_e, not the .NET Object.GetType.
        If swModel Is Nothing OrElse
            (swModel.GetType() <> swDocumentTypes_e.swDocASSEMBLY AndAlso swModel.GetType() <> swDocumentTypes_e.swDocDRAWING) Then
            Me._ConsoleView.AddMessage(CCLib.Helpers.ExecutionCommonErrorMessagesGenerator.OnlyAvaiableOnSwDocuments({swDocumentTypes_e.swDocASSEMBLY, swDocumentTypes_e.swDocDRAWING}), Color.Red)
            Me._ConsoleView.Finish()
            Exit Sub
        End If
        Me._ConsoleView.AddMessage(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.EXECUTION_VERIFYING_CURRENT_DOCUMENT_SUCCEED_MESSAGE)
#End Region

#Region "VALIDATE: Template Document is Valid"
        Me._ConsoleView.AddStep()
        Me._ConsoleView.AddStep()
        Me._ConsoleView.AddMessage(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.EXECUTION_VERIFYING_CONFIGURATIONS_DATA_CONSOLE_MESSAGE)
        Me._ConsoleView.AddStep()
        ' A template path that does not point to an existing file stops the run before any table
        ' is inserted.
        If Not IO.File.Exists(TEMPLATE_PATH) Then
            Me._ConsoleView.AddMessage(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportBOMToExcel.BOM_TEMPLATE_INVALID_ERROR_MESSAGE, Color.Red)
            Me._ConsoleView.Finish()
            Exit Sub
        End If
        Me._ConsoleView.AddMessage(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.EXECUTION_VERIFYING_CONFIGURATIONS_DATA_SUCCEED_CONSOLE_MESSAGE)
#End Region
        Me._ConsoleView.AddStep()
#Region "EXECUTION"
        Try
            Dim modDocExt = swModel.Extension

            ' Primero, se crea la tabla BOM --------------------------------------
            Dim swBomTableAnnotation As SolidWorks.Interop.sldworks.BomTableAnnotation

            ' When no document configuration is configured, this falls back to the name of the
            ' active configuration.
            Dim selectedConfig As String = IIf(DOCUMENT_CONFIGURATION_OPT = "", swModel.ConfigurationManager.ActiveConfiguration.Name, DOCUMENT_CONFIGURATION_OPT) 'NO parce efecto usar una config diferente, el BOM siempre genera la listade piezas en configuración activa...
            swModel.ClearSelection2(True)
            Me._ConsoleView.AddMessage($"{CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportBOMToExcel.DOCUMENT_PROCESSING_MESSAGE} {swModel.GetPathName()}")

            ' Keeps the path up to and including the last backslash; for example,
            ' C:\Work\Asm1.SLDASM gives C:\Work\. This becomes the save dialog's starting folder.
            Dim activeDir As String = Left(swModel.GetPathName, InStrRev(swModel.GetPathName, "\"))
            Dim drawingName As String = swModel.GetTitle()
            Dim pos As Integer = Len(drawingName)
            If pos > 7 Then
                Dim modelPosition As Integer = drawingName.LastIndexOfAny(".")
                If modelPosition > 0 Then
                    Left(drawingName, pos - (modelPosition + 1))
                End If
            End If

            Me._ConsoleView.AddMessage(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportBOMToExcel.INSERTING_AUXILIAR_BOM_MESSAGE)
            ' Inserts the temporary BOM table from the template, using the type, numbering and
            ' cut-list options set by SetCurrentConfig. This insertion is the operation that
            ' EditUndo2 reverts further down.
            swBomTableAnnotation = modDocExt.InsertBomTable4(TEMPLATE_PATH,
                                                                        0,
                                                                        1,
                                                                        BOM_TYPE,
                                                                        selectedConfig,
                                                                       True,
                                                                       BOM_INDENTED_NUMBERING_TYPE,
                                                                       INCLUDE_DETAILED_CUTLIST,
                                                                       INCLUDE_DISSOLVE_PART_LEVEL_ROWS
                                                                        )

            Dim swBomFeature As SolidWorks.Interop.sldworks.BomFeature
            swBomFeature = swBomTableAnnotation.BomFeature
#Region "PEDIR PATH DE SALIDA"
            Dim dialogo As New SaveFileDialog

            'Pedirá la ruta de salida en una ventana de windows.
            Dim filetype As String = ".xls"

            dialogo.InitialDirectory = activeDir
            ' With filetype set to .xls, this builds the filter .xls File (*.xls)|*.xls, so the
            ' dialog offers only that extension.
            dialogo.Filter = filetype & " File (*" & filetype & ")|*" & filetype & ""

            Me._ConsoleView.AddMessage(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportBOMToExcel.ASKING_FOR_OUTPUT_FILE_DESTINY_CONSOLE_MESSAGE)
            ' The table is saved only when the user confirms; cancelling just logs a message. In
            ' both cases execution continues to the undo that removes the table.
            If dialogo.ShowDialog() = DialogResult.OK Then
                Me._ConsoleView.AddStep()
                Dim file As String = dialogo.FileName

                ' SaveAsExcel signals failure through its Boolean result, so that case is logged
                ' together with the target file path.
                If Not swBomTableAnnotation.SaveAsExcel(file, INCLUDE_HIDDEN, INCLUDE_THUMBNAILS) Then
                    Me._ConsoleView.AddMessage(CCLib.Helpers.ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(file), Color.Red)
                End If
            Else
                Me._ConsoleView.AddMessage(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportBOMToExcel.CANCELED_WHEN_SAVING_MESSAGE)
            End If
            Me._ConsoleView.AddMessage(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportBOMToExcel.REMOVING_AUXILIAR_BOM_MESSAGE)
            ' Undoes one operation, the BOM insertion, so the document is left as it was. This
            ' must remain the first model change after InsertBomTable4; otherwise a different
            ' operation would be undone.
            swModel.EditUndo2(1)
#End Region

        Catch ex As Exception
            ' Any exception from the SolidWorks or dialog calls is logged without a colour, and
            ' the run still reaches Finish.
            Me._ConsoleView.AddMessage(CCLib.Helpers.ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message))
        End Try
#End Region

        Me._ConsoleView.Finish()
    End Sub

    ''' <summary>
    ''' Tests for Excel by creating its COM application object through CreateObject. Any exception
    ''' during creation is treated as Excel not being installed.
    ''' </summary>
    Private Function IsExcelInstalled() As Boolean
        ' Crea una instancia de Excel para verificar si está instalado.
        Dim excelApp As Object = Nothing
        Try
            ' Intenta obtener la instancia de Excel.
            excelApp = CreateObject("Excel.Application")
            ' Si no tira error, entonces, Excel está instalado.
            Return excelApp IsNot Nothing
        Catch ex As Exception ' Si hubo un error al tratar de conseguir la instancia de Excel.
            ' Excel NO está instalado.
            Return False
        Finally
            ' Runs after the Return value has been computed, on both the success and the failure
            ' path, so the Excel instance started by the check is released.
            If excelApp IsNot Nothing Then
                SWFunctions.ReleaseCom(excelApp)
                excelApp = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Provides the executerManager with the last instanced config made by the User. This is useful if you expect to change the config while using the tool.
    ''' </summary>
    ''' <param name="config"></param>
    ''' <remarks></remarks>
    Public Sub SetCurrentConfig(config As CCLib.Models.MCEToolConfig) Implements CCLib.Interface.IMCETool.SetCurrentConfig
        ' Copies each named property into its field; the values returned by GetPropertyValue are
        ' converted implicitly to each field's type.
        Me.CurrentConfig = config
        With Me.CurrentConfig
            TEMPLATE_PATH = .GetPropertyValue("BOM_TEMPLATE")
            DOCUMENT_CONFIGURATION_OPT = .GetPropertyValue("DOCUMENT_CONFIGURATION")
            INCLUDE_THUMBNAILS = .GetPropertyValue("INCLUDE_THUMBNAILS")
            INCLUDE_HIDDEN = .GetPropertyValue("INCLUDE_HIDDEN")
            ' The option-typed properties are the only ones read with the second argument True.
            BOM_TYPE = .GetPropertyValue("BOM_TYPE", True)
            ' The configured numbering is used only for indented BOMs; parts-only and
            ' top-level-only BOMs get 3 instead. For example, a parts-only BOM with detailed
            ' numbering selected still ends up with 3. Because IIf evaluates both branches, the
            ' numbering property is read even when its value is discarded.
            BOM_INDENTED_NUMBERING_TYPE = IIf(BOM_TYPE = swBomType_e.swBomType_Indented, CType(.GetPropertyValue("BOM_INDENTED_NUMBERING_TYPE", True), swNumberingType_e), CType(3, swNumberingType_e))
            INCLUDE_DETAILED_CUTLIST = .GetPropertyValue("INCLUDE_DETAILED_CUTLIST")
            INCLUDE_DISSOLVE_PART_LEVEL_ROWS = .GetPropertyValue("INCLUDE_DISSOLVE_PART_LEVEL_ROWS")
        End With
    End Sub

    Public Function GetLocale() As Object Implements CCLib.Interface.IMCETool.GetLocale
        ' Returns this tool's own locale section, the same section that supplies its title and
        ' console messages.
        Return CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportBOMToExcel
    End Function
End Class
