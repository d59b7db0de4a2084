' Exposes the export-project-files tool to its host through IMCETool by wiring three views
' together. The constructor builds the progress console and hands that same console to the main
' view, so the console carries messages from both Execute and the main view. Load stores the
' SOLIDWORKS application and passes it to the main view. SetCurrentConfig pushes each
' configuration value into the main view. Execute then checks that a saved document is available
' and calls the main view's Export inside a console run. GetDefaultConfig defines the property
' names that SetCurrentConfig reads back.
Imports SybeTia.CCLib.Const
Imports SybeTia.CCLib.Helpers
Imports SybeTia.CCLib.Interface
Imports SybeTia.CCLib.Models
Imports SybeTia.CLib
Imports SybeTia.CLib.Models
Imports Newtonsoft.Json
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Visualize.Interfaces.Rhino

''' <summary>
''' The Guid attribute fixes the class's COM identifier, so it stays the same across builds.
''' </summary>
<Guid("B1FA0A31-727D-4F7A-93EE-25C954D5947B")>
Friend Class ExportProjectFiles
    Implements IMCETool

    ''' <summary>
    ''' Set only by Load, so it is Nothing until the host calls Load; Execute checks for that case.
    ''' </summary>
    Dim swApp As SldWorks

    ''' <summary>
    ''' The main view receives this same console instance in the constructor.
    ''' </summary>
    Public Property _ConsoleView As MCEProgressConsole
    Public Property _MainView As UserControlExportProjectFiles

    ''' <summary>
    ''' The configuration most recently passed to SetCurrentConfig.
    ''' </summary>
    Dim CurrentConfig As MCEToolConfig
    Property ToolData As Tool Implements IMCETool.ToolData
        Get
            Return _ToolData
        End Get
        Set(value As Tool)
            ' Whatever title the caller put on the Tool is replaced with the localized tool title
            ' before the object is stored, and the passed object itself is changed.
            value.Title = LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportProjectFiles.TITLE
            _ToolData = value
        End Set
    End Property
    Private _ToolData As Tool

    Sub New()
        ' The console must be built first, because the main view's constructor takes it as an
        ' argument.
        _ConsoleView = New MCEProgressConsole(5)
        _MainView = New UserControlExportProjectFiles(_ConsoleView)
        ' The settings menu receives this tool instance as its owner.
        _ConfigView = New toolSettingsMenu(Me)
    End Sub

    Public Property _ConfigView As toolSettingsMenu
    ''' <summary>
    ''' Hands the current list of configurations to the one settings menu built in the constructor
    ''' and returns that same menu on every call.
    ''' </summary>
    Public Function GetConfigView(cfgs As List(Of MCEToolConfig)) As Object Implements IMCETool.GetConfigView
        _ConfigView.SetCfgs(cfgs)
        Return _ConfigView
    End Function

    Public Function GetDefaultConfig() As MCEToolConfig Implements IMCETool.GetDefaultConfig
        ' A new object is built on each call, so callers can change the defaults they get without
        ' affecting later calls.
        Dim config = New MCEToolConfig() With {.Name = LocalesManager.CurrentLocale.SECTIONS.TOOLS.DEFAULT_CONFIGURATION_TITLE}
        With config
            ' These names must match the strings that SetCurrentConfig looks up. By default, no
            ' export format is enabled, no-instance handling is on, and the export path and
            ' file-name code are empty. For option properties, Value is one of the Options objects
            ' itself (the Isometric suggestion, the PART coordinate system). Because it is found
            ' with Where(...).First, the searched name must exist in Options or First throws.
            .Properties = New List(Of MCProperty) From {
                New MCProperty With {
                    .Name = "OVERWRITE_FILES_ON_SAVE",
                    .Type = MCPropertyType_e.Boolean,
                    .Value = False
                },
                New MCProperty With {
                    .Name = "NO_INSTANCE_ENABLED",
                    .Type = MCPropertyType_e.Boolean,
                    .Value = True
                },
                New MCProperty With {
                    .Name = "SAVE_IGES_ENABLED",
                    .Type = MCPropertyType_e.Boolean,
                    .Value = False
                },
                New MCProperty With {
                    .Name = "SAVE_PARASOLID_ENABLED",
                    .Type = MCPropertyType_e.Boolean,
                    .Value = False
                },
                New MCProperty With {
                    .Name = "SAVE_STEP_ENABLED",
                    .Type = MCPropertyType_e.Boolean,
                    .Value = False
                },
                New MCProperty With {
                    .Name = "SAVE_JPEG_ENABLED",
                    .Type = MCPropertyType_e.Boolean,
                    .Value = False
                },
                New MCProperty With {
                    .Name = "JPEG_VIEW_TYPE",
                    .Type = MCPropertyType_e.Option,
                    .OptionsLogic = MCPropertyOptionsLogic_e.SingleSuggestion,
                    .Options = New List(Of MCProperty) From {
                        New MCProperty With {
                            .Name = "JPEG_VIEW_TYPE_SUGGESTION_BACK",
                            .Type = MCPropertyType_e.Text,
                            .Value = "*Back"
                        },
                        New MCProperty With {
                            .Name = "JPEG_VIEW_TYPE_SUGGESTION_BOTTOM",
                            .Type = MCPropertyType_e.Text,
                            .Value = "*Bottom"
                        },
                        New MCProperty With {
                            .Name = "JPEG_VIEW_TYPE_SUGGESTION_DIMETRIC",
                            .Type = MCPropertyType_e.Text,
                            .Value = "*Dimetric"
                        },
                        New MCProperty With {
                            .Name = "JPEG_VIEW_TYPE_SUGGESTION_FRONT",
                            .Type = MCPropertyType_e.Text,
                            .Value = "*Front"
                        },
                        New MCProperty With {
                            .Name = "JPEG_VIEW_TYPE_SUGGESTION_ISOMETRIC",
                            .Type = MCPropertyType_e.Text,
                            .Value = "*Isometric"
                        },
                        New MCProperty With {
                            .Name = "JPEG_VIEW_TYPE_SUGGESTION_LEFT",
                            .Type = MCPropertyType_e.Text,
                            .Value = "*Left"
                        },
                        New MCProperty With {
                            .Name = "JPEG_VIEW_TYPE_SUGGESTION_RIGHT",
                            .Type = MCPropertyType_e.Text,
                            .Value = "*Right"
                        },
                        New MCProperty With {
                            .Name = "JPEG_VIEW_TYPE_SUGGESTION_TOP",
                            .Type = MCPropertyType_e.Text,
                            .Value = "*Top"
                        },
                        New MCProperty With {
                            .Name = "JPEG_VIEW_TYPE_SUGGESTION_TRIMETRIC",
                            .Type = MCPropertyType_e.Text,
                            .Value = "*Trimetric"
                        }
                    },
                    .Value = .Options.Where(Function(prop) prop.Name = "JPEG_VIEW_TYPE_SUGGESTION_ISOMETRIC").First
                },
                New MCProperty With {
                    .Name = "SAVE_EDRAWING_ENABLED",
                    .Type = MCPropertyType_e.Boolean,
                    .Value = False
                },
                New MCProperty With {
                    .Name = "EXPORT_PATH",
                    .Type = MCPropertyType_e.FolderPath,
                    .Value = ""
                },
                New MCProperty With {
                    .Name = "OUTPUT_FILE_NAME_CODE",
                    .Type = MCPropertyType_e.Text,
                    .DecoderAllowedSWObjects = New List(Of MCDAllowedSWObjectInstanceBlock_e) From {
                        MCDAllowedSWObjectInstanceBlock_e.Part
                    },
                    .Value = ""
                },
                New MCProperty With {
                .Name = "COORDINATE_SYSTEM",
                .Type = MCPropertyType_e.Option,
                .OptionsLogic = MCPropertyOptionsLogic_e.Single,
                .Options = New List(Of MCProperty) From {
                    New MCProperty With {
                        .Name = "COORDINATE_SYSTEM_PART_OPT",
                        .Type = MCPropertyType_e.Text,
                        .Value = "PART"
                    },
                    New MCProperty With {
                        .Name = "COORDINATE_SYSTEM_ASSEMBLY_OPT",
                        .Type = MCPropertyType_e.Text,
                        .Value = "ASSEMBLY"
                    }
                },
                .Value = .Options.Where(Function(prop) prop.Name = "COORDINATE_SYSTEM_PART_OPT").First
                }
            }
        End With
        ' Returns the fully populated default configuration.
        Return config
    End Function

    ''' <summary>
    ''' Must be called before Execute; otherwise Execute only reports a null SOLIDWORKS instance.
    ''' </summary>
    Public Sub Load(swApp As SldWorks) Implements IMCETool.Load
        Me.swApp = swApp
        _MainView.Load(Me.swApp)
    End Sub

    Public Sub Execute() Implements IMCETool.Execute
        ' Reset here and Finish at the end bracket every run, because every branch below falls
        ' through to Finish, including error paths.
        _ConsoleView.Reset()

        If swApp IsNot Nothing Then
            ' An export needs a document with a path on disk. A missing document, or one whose
            ' GetPathName is empty because it was never saved, is reported in red instead of
            ' exported.
            Dim doc = SWFunctions.ModelDoc_getDoc(swApp, Me)
            If doc Is Nothing OrElse String.IsNullOrEmpty(doc.GetPathName) Then
                _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportProjectFiles.PROJECT_NEVER_SAVED_ERROR_CONSOLE_MESSAGE, Color.Red)
            Else
                Try
                    ' Any exception from Export is caught and written to the console, so it does
                    ' not reach the host and the run still reaches Finish.
                    _MainView.Export()
                Catch ex As Exception

                    _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Color.Red)
                End Try
            End If
        Else
            ' Unlike the other messages, this one is fixed English text and does not come from the
            ' locale.
            _ConsoleView.AddMessage("SOLIDWORKS INSTANCE NULL", Color.Red)
        End If

        _ConsoleView.Finish()
    End Sub

    ''' <summary>
    ''' Returns the same console instance built in the constructor on every call.
    ''' </summary>
    Public Function GetConsoleView() As Object Implements IMCETool.GetConsoleView
        Return _ConsoleView
    End Function

    ''' <summary>
    ''' Returns the same main view instance built in the constructor on every call.
    ''' </summary>
    Public Function GetMainView() As Object Implements IMCETool.GetMainView
        Return _MainView
    End Function

    ''' <summary>
    ''' Stores the configuration, then forwards each property to its matching main-view handler by
    ''' name. The second argument to GetPropertyValue is True only for the two option-type
    ''' properties (JPEG_VIEW_TYPE and COORDINATE_SYSTEM) and False for every other property. A new
    ''' property added in GetDefaultConfig has no effect on the view until a matching line is added
    ''' here.
    ''' </summary>
    Sub SetCurrentConfig(config As MCEToolConfig) Implements IMCETool.SetCurrentConfig
        Me.CurrentConfig = config
        _MainView.CFG_NO_INSTANCE_ENABLED_CHANGE(config.GetPropertyValue("NO_INSTANCE_ENABLED", False))
        _MainView.CFG_SAVE_STEP_ENABLED_CHANGE(config.GetPropertyValue("SAVE_STEP_ENABLED", False))
        _MainView.CFG_SAVE_IGES_ENABLED_CHANGE(config.GetPropertyValue("SAVE_IGES_ENABLED", False))
        _MainView.CFG_SAVE_PARASOLID_ENABLED_CHANGE(config.GetPropertyValue("SAVE_PARASOLID_ENABLED", False))
        _MainView.CFG_SAVE_EDRAWING_ENABLED_CHANGE(config.GetPropertyValue("SAVE_EDRAWING_ENABLED", False))
        _MainView.CFG_SAVE_JPEG_ENABLED_CHANGE(config.GetPropertyValue("SAVE_JPEG_ENABLED", False))
        _MainView.CFG_JPEG_VIEW_TYPE_CHANGE(config.GetPropertyValue("JPEG_VIEW_TYPE", True))
        _MainView.CFG_EXPORT_PATH_CHANGE(config.GetPropertyValue("EXPORT_PATH", False))
        _MainView.CFG_COORDiNATE_SYSTEM_CHANGE(config.GetPropertyValue("COORDINATE_SYSTEM", True))
        _MainView.CFG_OVERWRITE_FILES_ON_SAVE_CHANGE(config.GetPropertyValue("OVERWRITE_FILES_ON_SAVE", False))
        _MainView.CFG_OUTPUT_FILE_NAME_CODE_CHANGE(config.GetPropertyValue("OUTPUT_FILE_NAME_CODE", False))
    End Sub

    ''' <summary>
    ''' Returns this tool's locale section, the same section used above for the title and console
    ''' messages.
    ''' </summary>
    Public Function GetLocale() As Object Implements IMCETool.GetLocale
        Return LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportProjectFiles
    End Function
End Class
