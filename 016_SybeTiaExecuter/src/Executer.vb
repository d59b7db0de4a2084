' Finds classes in the running assembly whose Guid attribute matches a known tool ID, creates
' those tools, and keeps each tool's list of configurations in a file named after the tool ID.
' Load must run first, because it builds the GUID-to-type map that CreateIMCEInstance reads.
' LoadAndUpdateToolConfig must then run once per tool to add its ToolsData entry. Add, SetStartup,
' Update, Remove and the getters find that entry with First, which throws when the ID was never
' loaded. Every change rewrites the whole list through Save.
Imports System.IO
Imports SybeTia.CCLib.Interface
Imports SybeTia.CCLib
Imports SybeTia.CCLib.Models
Imports SybeTia.CCLib.Const
Imports SybeTia.CCLib.Helpers
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.IO.File
Imports Newtonsoft.Json

Public Class Executer
    ''' <summary>
    ''' Set by Load, and used only to decide which Guid-attributed classes get registered.
    ''' </summary>
    Private tools As List(Of SybeTia.CLib.Models.Tool)
    ''' <summary>
    ''' Holds one entry per loaded tool, pairing the tool instance with its configuration list;
    ''' entries are found by ToolData.ID.
    ''' </summary>
    Public ToolsData As List(Of MCEToolData)

    ''' <summary>
    ''' Maps a Guid attribute value to a type's full name; the comparer ignores case, so a tool ID
    ''' finds its GUID whatever its letter case.
    ''' </summary>
    Private loadedModules As Dictionary(Of String, String)
    Private ReadOnly localAppDataFolderPath As String

    Sub New()
        ToolsData = New List(Of MCEToolData)
        loadedModules = New Dictionary(Of String, String)(System.StringComparer.OrdinalIgnoreCase)
        localAppDataFolderPath = Path.Combine(CGenerals.AppDataFolder, "ToolsConfigs")
        ' The most recently constructed Executer replaces any earlier one held by
        ' ExecuterSingleton.
        ExecuterSingleton.instance = Me
    End Sub

    ''' <summary>
    ''' Calling this again replaces the tool list but keeps existing mappings, since keys already
    ''' present are skipped.
    ''' </summary>
    Sub Load(tools As List(Of SybeTia.CLib.Models.Tool))
        Me.tools = tools
        GetExecuteAssemblies()
    End Sub

    Private Sub GetExecuteAssemblies()
        ' GetCustomAttributes(False) ignores inherited attributes, so a subclass needs its own
        ' Guid attribute to be registered.
        For Each tp As Type In System.Reflection.Assembly.GetExecutingAssembly.GetTypes()
            If tp.IsClass Then
                For Each a As Attribute In tp.GetCustomAttributes(False).Cast(Of Attribute)
                    If TypeOf (a) Is GuidAttribute Then
                        Dim guidA As GuidAttribute = CType(a, GuidAttribute)
                        If Not loadedModules.ContainsKey(guidA.Value) Then
                            ' IDs are compared in upper case; when two classes share a GUID, the
                            ' first one scanned keeps the entry.
                            If tools.Any(Function(tool) tool.ID.ToUpper = guidA.Value.ToUpper) Then loadedModules.TryAdd(CType(a, GuidAttribute).Value, tp.FullName)
                        End If

                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns Nothing when the ID has no mapping or when creating the instance fails, for example
    ''' with no public parameterless constructor or a type that is not an IMCETool; failures are
    ''' logged.
    ''' </summary>
    Private Function CreateIMCEInstance(id As String) As IMCETool
        Try
            Dim moduleFullName = String.Empty
            If loadedModules.TryGetValue(id, moduleFullName) Then
                ' A full name without an assembly resolves here because the mapped types come from
                ' this same assembly.
                Dim objType = Type.GetType(moduleFullName)
                Return CType(Activator.CreateInstance(objType), IMCETool)
            End If
        Catch ex As Exception
            MCContext.APPINSTANCE.CLIENT.Logger.RegisterNewLog(
                New CLib.Models.Log With {.Name = $"MCE-CREATEINSTANCE-{id}",
                .Value = ex.ToString,
                .Category = CLib.Const.LogCategory_e.Error})
        End Try
        Return Nothing
    End Function

    Sub LoadAndUpdateToolConfig(macroAux As CLib.Models.Tool)
        ' Repeated calls for a loaded tool return at once, so no duplicate entry is made and the
        ' file is not read again.
        If ToolsData.Any(Function(toolD) toolD.toolExecuteInstance.ToolData.ID = macroAux.ID) Then Exit Sub
        Dim filePath = Path.Combine(localAppDataFolderPath, $"{macroAux.ID}.bin")
        If Not Directory.Exists(localAppDataFolderPath) Then Directory.CreateDirectory(localAppDataFolderPath)

        ' If this is Nothing, the next line throws, the outer Catch logs it, and no ToolsData
        ' entry is added.
        Dim toolExecuter = CreateIMCEInstance(macroAux.ID)

        Try
            toolExecuter.ToolData = macroAux
            Dim defaultConfig = toolExecuter.GetDefaultConfig()
            ' When no file exists, the list holds only the default config.
            Dim toolConfigs = New List(Of MCEToolConfig) From {defaultConfig}

            If File.Exists(filePath) Then
                ' Save writes the JSON as one length-prefixed string with BinaryWriter, so
                ' ReadString reads it back whole.
                Using br As IO.BinaryReader = New IO.BinaryReader(System.IO.File.Open(filePath, FileMode.Open))
                    toolConfigs = JsonConvert.DeserializeObject(Of List(Of MCEToolConfig))(br.ReadString)
                    For Each t As MCEToolConfig In toolConfigs
                        ' Merge rule: stored properties whose names are missing from the default
                        ' are dropped, and default properties that are absent are appended as the
                        ' default's own objects. Properties that match keep their stored Value but
                        ' take Options and dependency settings from the default. Example: default
                        ' {A,B} and stored {A,C} give {A (updated), B}.
                        If defaultConfig.Properties.Count > 0 Then
                            t.Properties = t.Properties.Where(Function(p) defaultConfig.Properties.Any(Function(prop) prop.Name = p.Name)).ToList
                            For Each propAux In defaultConfig.Properties
                                If Not t.Properties.Any(Function(propAux1) propAux1.Name = propAux.Name) Then
                                    t.Properties.Add(propAux)
                                Else
                                    Dim propOld = t.Properties.Where(Function(propAux1) propAux1.Name = propAux.Name).FirstOrDefault
                                    If propOld IsNot Nothing Then
                                        propOld.Options = propAux.Options
                                        propOld.Dependencies = propAux.Dependencies
                                        propOld.DependencyLogic = propAux.DependencyLogic
                                        propOld.DecoderAllowedSWObjects = propAux.DecoderAllowedSWObjects

                                        ' A stored option that no longer equals any current option
                                        ' is replaced by the option with the same name, or by the
                                        ' default's value if no option has that name.
                                        If propOld.Type = MCPropertyType_e.Option AndAlso TypeOf (propOld.Value) Is MCProperty Then
                                            Dim propValue = CType(propOld.Value, MCProperty)
                                            If Not propAux.Options.Any(Function(propOpt) propValue.IsEqualTo(propOpt)) Then
                                                propOld.Value = propAux.Options.Where(Function(prop) (prop.Name = propValue.Name)).FirstOrDefault
                                                If propOld.Value Is Nothing Then propOld.Value = propAux.Value
                                            End If
                                        Else
                                            ' If reading the stored Value throws, the default's
                                            ' value is used instead.
                                            Try
                                                Dim currentValue As Object = propOld.Value
                                            Catch ex As Exception
                                                propOld.Value = propAux.Value
                                            End Try
                                        End If
                                    Else
                                        MCContext.APPINSTANCE?.CLIENT.Logger.RegisterNewLog(New CLib.Models.Log With {.Name = $"MCE-CONFIGS-LOAD-MODULE-CONfig:{t.Name})", .Category = CLib.Const.LogCategory_e.Error, .Value = $"A propriedade {propAux.Name} não foi encontrada em: {Environment.NewLine}{t.ToString}"})
                                    End If
                                End If
                            Next
                        Else
                            ' With an empty default, every stored config shares the default's
                            ' property list instance.
                            t.Properties = defaultConfig.Properties
                        End If
                    Next

                    ' The reader must release the file before Save opens it with FileMode.Create;
                    ' otherwise that open would fail.
                    br.Close()

                    Save(macroAux.ID, toolConfigs)
                End Using

                ' Uses the config flagged StartingUpDefault, or else the first one; an empty
                ' stored list makes First throw, which is logged, and the tool is not added.
                toolExecuter.SetCurrentConfig(toolConfigs.Where(Function(cfg) cfg.StartingUpDefault).FirstOrDefault(toolConfigs.First))

            Else
                toolExecuter.SetCurrentConfig(defaultConfig)
                ' On first run, a file is created that holds just the default config.
                Save(macroAux.ID, toolConfigs)
            End If
            toolExecuter.ToolData = macroAux
            Me.ToolsData.Add(New MCEToolData With {.ToolConfigurations = toolConfigs, .toolExecuteInstance = toolExecuter})
        Catch ex As Exception
            MCContext.APPINSTANCE.CLIENT.Logger.RegisterNewLog(New CLib.Models.Log With {.Name = $"MCE-CONFIGS-LOAD-MODULE({macroAux.ID})", .Category = CLib.Const.LogCategory_e.Error, .Value = ex.ToString})
        End Try
    End Sub

    ''' <summary>
    ''' Returns False when this tool already has a config with the same name, so names stay unique
    ''' for each tool.
    ''' </summary>
    Function Add(macroid As String, config As MCEToolConfig) As Boolean

        If Not ToolsData.First(Function(toolD) toolD.toolExecuteInstance.ToolData.ID = macroid).ToolConfigurations.Any(Function(cfg) cfg.Name = config.Name) Then
            ToolsData.First(Function(toolD) toolD.toolExecuteInstance.ToolData.ID = macroid).ToolConfigurations.Add(config)
            Save(macroid, ToolsData.First(Function(toolD) toolD.toolExecuteInstance.ToolData.ID = macroid).ToolConfigurations)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Flags only configs whose name matches and clears all others; an unknown name clears every
    ''' flag.
    ''' </summary>
    Function SetStartup(macroid As String, cfgName As String) As Boolean
        For Each cfg In ToolsData.First(Function(toolD) toolD.toolExecuteInstance.ToolData.ID = macroid).ToolConfigurations
            cfg.StartingUpDefault = (cfg.Name = cfgName)
        Next
        Save(macroid, ToolsData.First(Function(toolD) toolD.toolExecuteInstance.ToolData.ID = macroid).ToolConfigurations)
        Return True
    End Function

    Function GetMacroConfigs(macroId As String) As List(Of MCEToolConfig)
        Return ToolsData.First(Function(toolD) toolD.toolExecuteInstance.ToolData.ID = macroId).ToolConfigurations
    End Function

    Function GetToolModule(macroId As String) As String
        Return ToolsData.First(Function(toolD) toolD.toolExecuteInstance.ToolData.ID = macroId).toolExecuteInstance.ToolData.ModuleID
    End Function

    ''' <summary>
    ''' Replaces by config ID, not by name; when no ID matches, FindIndex gives -1 and the indexer
    ''' throws.
    ''' </summary>
    Function Update(macroId As String, config As MCEToolConfig) As Boolean
        Dim idx As Integer = ToolsData.First(Function(toolD) toolD.toolExecuteInstance.ToolData.ID = macroId).ToolConfigurations.FindIndex(Function(cfg) cfg.ID = config.ID)
        ToolsData.First(Function(toolD) toolD.toolExecuteInstance.ToolData.ID = macroId).ToolConfigurations(idx) = config
        Return Save(macroId, ToolsData.First(Function(toolD) toolD.toolExecuteInstance.ToolData.ID = macroId).ToolConfigurations)
    End Function

    ''' <summary>
    ''' An unknown configID leaves the list unchanged, but the file is still rewritten and True is
    ''' returned.
    ''' </summary>
    Function Remove(macroId As String, configID As String) As Boolean
        Dim idx As Integer = ToolsData.First(Function(toolD) toolD.toolExecuteInstance.ToolData.ID = macroId).ToolConfigurations.FindIndex(Function(cfg) cfg.ID = configID)
        If idx >= 0 Then ToolsData.First(Function(toolD) toolD.toolExecuteInstance.ToolData.ID = macroId).ToolConfigurations.RemoveAt(idx)
        Save(macroId, ToolsData.First(Function(toolD) toolD.toolExecuteInstance.ToolData.ID = macroId).ToolConfigurations)
        Return True
    End Function

    ''' <summary>
    ''' Overwrites the tool's file with indented JSON. The folder is created in
    ''' LoadAndUpdateToolConfig, and IO errors reach the caller.
    ''' </summary>
    Private Function Save(macroId As String, data As List(Of MCEToolConfig)) As Boolean
        Dim json = JsonConvert.SerializeObject(data, Formatting.Indented)
        Dim filePath = Path.Combine(localAppDataFolderPath, $"{macroId}.bin")
        Using br As IO.BinaryWriter = New IO.BinaryWriter(System.IO.File.Open(filePath, FileMode.Create))
            br.Write(json)
            br.Close()
        End Using
        Return True
    End Function


End Class
