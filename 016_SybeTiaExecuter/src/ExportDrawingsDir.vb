' Exports a folder of SolidWorks drawings by connecting a progress console, a main menu view and a
' settings view to the host through IMCETool. The host calls Load to store the SolidWorks instance
' and list the drawing files, SetCurrentConfig to push saved settings into the main view, and
' Execute to run the export. The main view is built with the same console instance, so both report
' to one console. Execute resets that console before the export and finishes it afterwards, even
' when the export throws.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports SybeTia.CCLib.Config
Imports SybeTia.CCLib.Const
Imports SybeTia.CCLib.Extensors
Imports SybeTia.CCLib.Helpers
Imports SybeTia.CCLib.Interface
Imports SybeTia.CCLib.Models
Imports SybeTia.CLib.Models
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

<Guid("A94BAD06-5202-4F5C-AE53-A9572A46BE60")>
Friend Class ExportDrawingsDir
    Implements IMCETool

    Private swApp As SldWorks
    Public Property CurrentConfig As SybeTia.CCLib.Models.MCEToolConfig


    ''' <summary>
    ''' Property initializers run in declaration order, so the console must be declared before
    ''' _MainView; if the order is swapped, the main view receives Nothing instead of the console.
    ''' </summary>
    Public Property _ConsoleView As MCEProgressConsole = New MCEProgressConsole(5)
    Public Property _MainView As ExportDrawingsDirMenu = New ExportDrawingsDirMenu(_ConsoleView)
    Private _ToolData As SybeTia.CLib.Models.Tool
    Public Property ToolData As SybeTia.CLib.Models.Tool Implements SybeTia.CCLib.Interface.IMCETool.ToolData
        Set(value As Tool)
            ' The setter overwrites the incoming object's title with the localized tool title
            ' before storing it.
            value.Title = LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportDrawingsDir.TITLE
            _ToolData = value
        End Set
        Get
            Return _ToolData
        End Get
    End Property
    Public Property _ConfigView As toolSettingsMenu = New toolSettingsMenu(CType(Me, IMCETool))

    Public Function GetConfigView(cfgs As List(Of MCEToolConfig)) As Object Implements IMCETool.GetConfigView
        ' The settings view is created once and reused, so each call only refreshes its
        ' configuration list.
        _ConfigView.SetCfgs(cfgs)
        Return _ConfigView
    End Function
    Public Function GetDefaultConfig() As MCEToolConfig Implements IMCETool.GetDefaultConfig
        Dim CFG = New MCEToolConfig With {.Name = LocalesManager.CurrentLocale.SECTIONS.TOOLS.DEFAULT_CONFIGURATION_TITLE}
        With CFG
            ' These property names are the keys SetCurrentConfig reads back, so they must match
            ' exactly, including the spelling of EXPORT_ALL_SHEETS_ONEDOCUMET.
            .Properties = New List(Of MCProperty) From {
                New MCProperty With {.Name = "OUTPUT_FOLDER", .Type = MCPropertyType_e.FolderPath, .Value = ""},
                New MCProperty With {.Name = "SELECTED_DRAWINGS_FOLDER", .Type = MCPropertyType_e.FolderPath, .Value = ""}
            }


            ' The default file-name code is built from the decoder's separator, and decoding is
            ' limited to drawing and sheet objects.
            .Properties.Add(
                New MCProperty With {.Name = "OUTPUT_PDF_FILE_NAME_CODE",
                    .Type = MCPropertyType_e.Text,
                    .DecoderAllowedSWObjects = New List(Of MCDAllowedSWObjectInstanceBlock_e) From {
                        MCDAllowedSWObjectInstanceBlock_e.Drawing,
                        MCDAllowedSWObjectInstanceBlock_e.Sheet
                    },
                    .Value = $"<SW{ DecoderManager.SeparatorCharString }DOC{ DecoderManager.SeparatorCharString }Name>"})
            ' For this Option property, Value holds the chosen option object itself, which
            ' defaults to the first one (.PDF).
            .Properties.Add(
                New MCProperty With {
                    .Name = "EXPORT_EXTENSION",
                    .Type = MCPropertyType_e.Option,
                    .Options = New List(Of MCProperty) From {
                        New MCProperty With {.Name = "EXPORT_EXTENSION_PDF_OPT", .Type = MCPropertyType_e.Text, .Value = ".PDF"},
                        New MCProperty With {.Name = "EXPORT_EXTENSION_DWG_OPT", .Type = MCPropertyType_e.Text, .Value = ".DWG"},
                        New MCProperty With {.Name = "EXPORT_EXTENSION_DXF_OPT", .Type = MCPropertyType_e.Text, .Value = ".DXF"}
                        },
                     .Value = .Options.First()})
            .Properties.Add(New MCProperty With {.Name = "EXPORT_ALL_SHEETS_ONEDOCUMET", .Type = MCPropertyType_e.Boolean, .Value = True})
        End With
        Return CFG
    End Function
    Public Sub Load(swAppInstance As SldWorks) Implements IMCETool.Load
        swApp = swAppInstance
        _MainView.ListSLDDRAWFiles(Nothing)
    End Sub

    Public Sub Execute() Implements IMCETool.Execute
        _ConsoleView.Reset()
        Try
            Call _MainView.Export(swApp)
        Catch ex As Exception
            ' Any failure becomes a console message rather than reaching the host, so Finish below
            ' still runs.
            _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Nothing)
        End Try
        _ConsoleView.Finish()

    End Sub
    Public Function GetConsoleView() As Object Implements IMCETool.GetConsoleView
        Return _ConsoleView
    End Function

    Public Function GetMainView() As Object Implements IMCETool.GetMainView
        Return _MainView
    End Function

    Public Sub SetCurrentConfig(config As MCEToolConfig) Implements IMCETool.SetCurrentConfig

        CurrentConfig = config
        ' Each value is read with the flag False and converted with CStr or CBool before it is
        ' forwarded to the matching main-view handler.
        _MainView.CFG_DESTINYPathTextChanges(CStr(CurrentConfig.GetPropertyValue("OUTPUT_FOLDER", False)))
        _MainView.CFG_DRWPathTextChanges(CStr(CurrentConfig.GetPropertyValue("SELECTED_DRAWINGS_FOLDER", False)))
        _MainView.CFG_FILENAMECodeTextChanges(CStr(CurrentConfig.GetPropertyValue("OUTPUT_PDF_FILE_NAME_CODE", False)))
        _MainView.CFG_EXPORTAllSheetsOneDocumentChanges(CBool(CurrentConfig.GetPropertyValue("EXPORT_ALL_SHEETS_ONEDOCUMET", False)))

        ' Only the extension is read with the flag True. It is forwarded only when the String
        ' conversion is not Nothing, so otherwise the main view keeps its current extension.
        Dim EXPe = CurrentConfig.GetPropertyValue("EXPORT_EXTENSION", True)
        If CType(EXPe, String) IsNot Nothing Then
            _MainView.CFG_EXPORTExtensionChanges(CType(EXPe, String))
        End If
    End Sub

    Public Function GetLocale() As Object Implements IMCETool.GetLocale
        Return LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportDrawingsDir
    End Function
End Class
