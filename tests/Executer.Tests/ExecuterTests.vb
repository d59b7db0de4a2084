Imports Newtonsoft.Json
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SybeTia.CCLib
Imports SybeTia.CCLib.Const
Imports SybeTia.CCLib.Helpers
Imports SybeTia.CCLib.Interface
Imports SybeTia.CCLib.Models
Imports SybeTia.CCLib.Models.solidworksapi
Imports SybeTia.CLib.Const
Imports SybeTia.CLib.Models
Imports SybeTia.Executer
Imports Xunit

' The tests share process-wide state (MCContext.APPINSTANCE, the application data folder), so
' they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class ExecuterTests
    Private Const SaveStlId As String = "596DC10E-8882-4716-8D73-CE4F018CD296"
    Private Const SaveStepId As String = "FE8DF96C-AA01-49C8-B602-9D70A3048702"
    Private ReadOnly app As New SldWorks()
    Private ReadOnly host As New TestHost(app)

    Public Sub New()
        ' Each test keeps its saved configurations in an application data folder of its own.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString()))
        MCContext.APPINSTANCE = host
    End Sub

    Private Shared Function LoadedExecuter(ParamArray ids As String()) As Executer
        Dim tools = ids.Select(Function(id) New Tool With {.ID = id, .Title = "", .RequiredSWVersion = "", .ModuleID = ""}).ToList()
        Dim executer As New Executer()
        executer.Load(tools)
        For Each tool In tools
            executer.LoadAndUpdateToolConfig(tool)
        Next
        Return executer
    End Function

    Private Shared ReadOnly Property ConfigsFolder As String
        Get
            Return Path.Combine(CGenerals.AppDataFolder, "ToolsConfigs")
        End Get
    End Property

    <Fact>
    Public Sub LoadsTheKnownToolsAndLogsTheUnknownOnes()
        Const unknownId As String = "00000000-0000-0000-0000-000000000001"
        Dim executer = LoadedExecuter(SaveStlId, unknownId)

        Assert.Equal({SaveStlId}, executer.ToolsData.Select(Function(d) d.toolExecuteInstance.ToolData.ID))
        Assert.True(File.Exists(Path.Combine(ConfigsFolder, SaveStlId & ".bin")))
        Assert.False(File.Exists(Path.Combine(ConfigsFolder, unknownId & ".bin")))
        Assert.Contains(host.Logs, Function(log) log.Name.Contains(unknownId))
    End Sub

    <Fact>
    Public Sub LoadsAToolWhoseIdDiffersInCaseFromItsClass()
        Dim executer = LoadedExecuter(SaveStlId.ToLowerInvariant())

        Assert.Single(executer.ToolsData)
    End Sub

    <Fact>
    Public Sub MergesASavedConfigurationWithChangedDefaults()
        ' A set saved by an older version: one property since removed, two newer ones missing.
        Dim saved As New MCEToolConfig With {.Name = "Mine", .Properties = New List(Of MCProperty) From {
            New MCProperty With {.Name = "OUTPUT_FILE_PATH", .Type = MCPropertyType_e.SaveFilePath, .Value = "/tmp/out.step"},
            New MCProperty With {.Name = "REMOVED_OPTION", .Type = MCPropertyType_e.Boolean, .Value = True}}}
        Directory.CreateDirectory(ConfigsFolder)
        Using writer As New BinaryWriter(File.Open(Path.Combine(ConfigsFolder, SaveStepId & ".bin"), FileMode.Create))
            writer.Write(JsonConvert.SerializeObject(New List(Of MCEToolConfig) From {saved}))
        End Using

        LoadedExecuter(SaveStepId)
        ' A second start reads the merged sets that the first one wrote back.
        Dim config = LoadedExecuter(SaveStepId).ToolsData.Single().ToolConfigurations.Single()

        Assert.Equal("Mine", config.Name)
        Assert.Equal({"OUTPUT_FILE_PATH", "SAVE_FORMAT", "FILE_EXTENSION"}, config.Properties.Select(Function(p) p.Name))
        Assert.Equal("/tmp/out.step", config.GetPropertyValue("OUTPUT_FILE_PATH"))
    End Sub

    <Fact>
    Public Sub AddRefusesADuplicateName()
        Dim executer = LoadedExecuter(SaveStlId)
        Dim configs = executer.ToolsData.Single().ToolConfigurations

        Assert.False(executer.Add(SaveStlId, New MCEToolConfig With {.Name = configs.Single().Name}))
        Assert.True(executer.Add(SaveStlId, New MCEToolConfig With {.Name = "Second"}))
        Assert.Equal(2, configs.Count)
        Assert.Equal(2, LoadedExecuter(SaveStlId).ToolsData.Single().ToolConfigurations.Count)
    End Sub

    <Fact>
    Public Sub SaveStlWritesTheActivePartToTheConfiguredFile()
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName
        Dim target = Path.Combine(folder, "Bracket.STL")
        Dim executer = LoadedExecuter(SaveStlId)
        Dim data = executer.ToolsData.Single()
        Dim tool As IMCETool = data.toolExecuteInstance
        Dim config = data.ToolConfigurations.Single()
        config.SetPropertyValue("OUTPUT_FILE_PATH", target)
        Assert.True(executer.Update(SaveStlId, config))
        tool.Load(app)
        Assert.IsType(Of toolSettingsMenu)(tool.GetConfigView(data.ToolConfigurations))
        tool.SetCurrentConfig(config)

        ' No document open: refused, nothing written.
        tool.Execute()
        Assert.False(File.Exists(target))

        app.AddDocument(New PartDoc(Path.Combine(folder, "Bracket.SLDPRT")))
        tool.Execute()
        Assert.True(File.Exists(target))
        Assert.StartsWith("swDocPART Bracket.SLDPRT", File.ReadAllText(target))
    End Sub
End Class

''' <summary>
''' The client that hosts the tools, as far as the executer reaches it: the CAD application and the
''' log.
''' </summary>
Public Class TestHost
    Implements IMCAppInstance, IMCClient, IMCLogger

    Public ReadOnly Logs As New List(Of Log)
    Private ReadOnly app As SldWorks

    Public Sub New(app As SldWorks)
        Me.app = app
        SWVersion = New SWVersion(app)
    End Sub

    Public ReadOnly Property CLIENT As IMCClient Implements IMCAppInstance.CLIENT
        Get
            Return Me
        End Get
    End Property
    Public ReadOnly Property SWInstance As SldWorks Implements IMCAppInstance.SWInstance
        Get
            Return app
        End Get
    End Property
    Public ReadOnly Property Logger As IMCLogger Implements IMCClient_Base.Logger
        Get
            Return Me
        End Get
    End Property
    Public ReadOnly Property USERINTERFACE As IMCUserInterface Implements IMCAppInstance.USERINTERFACE
    Public ReadOnly Property APPINNERVIEW As IMCAppInnerView Implements IMCAppInstance.APPINNERVIEW
    Public ReadOnly Property SWVersion As SWVersion Implements IMCAppInstance.SWVersion
    Public ReadOnly Property SWOpenedDocType As swDocumentTypes_e Implements IMCAppInstance.SWOpenedDocType
    Public ReadOnly Property AuthController As IMCClient_AuthController Implements IMCClient_Base.AuthController
    Public ReadOnly Property DataController As IMCClient_DataController Implements IMCClient.DataController
    Public ReadOnly Property ExecuterController As IMCClient_ExecuterController Implements IMCClient.ExecuterController

    Public Function Connect(bridgeType As MCAppInstanceType_e) As Task(Of Boolean) Implements IMCClient.Connect
        Return Task.FromResult(True)
    End Function
    Public Function Disconnect() As Task(Of Boolean) Implements IMCClient.Disconnect
        Return Task.FromResult(True)
    End Function
    Public Sub ContructLoggingFile() Implements IMCLogger.ContructLoggingFile
    End Sub
    Public Function RegisterNewLog(log As Log) As Task(Of Boolean) Implements IMCLogger.RegisterNewLog
        Logs.Add(log)
        Return Task.FromResult(True)
    End Function
    Public Function RegisterNewLog(value As String, name As String, category As LogCategory_e?) As Task(Of Boolean) Implements IMCLogger.RegisterNewLog
        Return RegisterNewLog(New Log With {.Name = name, .Value = value, .Category = If(category, LogCategory_e.Undefined)})
    End Function
End Class
