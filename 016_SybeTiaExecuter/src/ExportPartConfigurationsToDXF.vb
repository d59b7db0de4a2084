' Exports the sheet-metal geometry of every configuration of the active part to a DWG or DXF file
' through the SolidWorks ExportToDWG2 call. The host hands over the SolidWorks application through
' Load and the chosen settings through SetCurrentConfig, then calls Execute. Execute activates and
' rebuilds each configuration in turn, and hands each visible sheet-metal solid body to
' treathSheetMetal. treathSheetMetal builds the file name and an option bitmask from
' CurrentConfig. The two methods share state only through the class fields, and progress goes to
' the console view.
Imports System.Runtime.InteropServices
Imports SybeTia
Imports SybeTia.CCLib

<Guid("D434288C-2B41-4CE8-B72A-669474FB7D0B")>
Friend Class ExportPartConfigurationsToDXF
    Implements CCLib.Interface.IMCETool

    ''' <summary>
    ''' Reset at the start of every Execute and resized there to the configuration count.
    ''' </summary>
    Public Property _ConsoleView As New MCEProgressConsole(5)

    Public Property CurrentConfig As CCLib.Models.MCEToolConfig
    ''' <summary>
    ''' The settings menu keeps a reference to this tool, and GetConfigView gives it the saved
    ''' configurations each time it is asked for.
    ''' </summary>
    Public Property _ConfigView As New toolSettingsMenu(CType(Me, CCLib.Interface.IMCETool))

    Function GetConfigView(cfgs As List(Of CCLib.Models.MCEToolConfig)) As Object Implements CCLib.Interface.IMCETool.GetConfigView
        _ConfigView.SetCfgs(cfgs)
        Return _ConfigView
    End Function

    Private _ToolData As CLib.Models.Tool

    ''' <summary>
    ''' The setter overwrites any Title the host put on the incoming tool with the localized title.
    ''' </summary>
    Public Property ToolData As CLib.Models.Tool Implements CCLib.Interface.IMCETool.ToolData
        Get
            Return _ToolData
        End Get
        Set(value As CLib.Models.Tool)
            value.Title = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportPartConfigurationsToDXF.TITLE
            _ToolData = value
        End Set
    End Property

    ''' <summary>
    ''' treathSheetMetal looks up each of these property names with First, so a configuration
    ''' missing one of them throws during export. EXPORT_EXTENSION stores the chosen option object
    ''' itself as its Value, with DWG as the default, and the export reads that option's own Value
    ''' for the file extension.
    ''' </summary>
    Function GetDefaultConfig() As CCLib.Models.MCEToolConfig Implements CCLib.Interface.IMCETool.GetDefaultConfig
        Return New CCLib.Models.MCEToolConfig With {
            .Name = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.DEFAULT_CONFIGURATION_TITLE,
            .Properties = New List(Of CCLib.Models.MCProperty) From {
                New CCLib.Models.MCProperty With {
                .Name = "FLAT_PATTERN_OPT",
                .Type = CCLib.Const.MCPropertyType_e.Boolean,
                .Value = True
            },
            New CCLib.Models.MCProperty With {
                .Name = "INCLUDE_HIDDEN_EDGES_OPT",
                .Type = CCLib.Const.MCPropertyType_e.Boolean,
                .Value = False
            },
            New CCLib.Models.MCProperty With {
                .Name = "EXPORT_BEND_LINES_OPT",
                .Type = CCLib.Const.MCPropertyType_e.Boolean,
                .Value = False
            },
            New CCLib.Models.MCProperty With {
                .Name = "INCLUDE_SKETCHES_OPT",
                .Type = CCLib.Const.MCPropertyType_e.Boolean,
                .Value = False
            },
            New CCLib.Models.MCProperty With {
                .Name = "MERGE_COPLANAR_FACES_OPT",
                .Type = CCLib.Const.MCPropertyType_e.Boolean,
                .Value = False
            },
            New CCLib.Models.MCProperty With {
                .Name = "EXPORT_LIBRARY_FEATURES_OPT",
                .Type = CCLib.Const.MCPropertyType_e.Boolean,
                .Value = False
            },
            New CCLib.Models.MCProperty With {
                .Name = "EXPORT_FORMING_TOOLS_OPT",
                .Type = CCLib.Const.MCPropertyType_e.Boolean,
                .Value = False
            },
            New CCLib.Models.MCProperty With {
                .Name = "EXPORT_BOUNDING_BOX_OPT",
                .Type = CCLib.Const.MCPropertyType_e.Boolean,
                .Value = False
            },
            New CCLib.Models.MCProperty With {
                .Name = "EXPORT_PATH",
                .Type = CCLib.Const.MCPropertyType_e.Text,
                .Value = ""
            },
            New CCLib.Models.MCProperty With {
                .Name = "EXPORT_EXTENSION",
                .Type = CCLib.Const.MCPropertyType_e.Option,
                .Options = New List(Of CCLib.Models.MCProperty) From {
                    New CCLib.Models.MCProperty With {
                        .Name = "EXPORT_EXTENSION_DWG_OPT",
                        .Type = CCLib.Const.MCPropertyType_e.Text,
                        .Value = ".DWG"
                    },
                    New CCLib.Models.MCProperty With {
                        .Name = "EXPORT_EXTENSION_DXF_OPT",
                        .Type = CCLib.Const.MCPropertyType_e.Text,
                        .Value = ".DXF"
                    }
                },
                .Value = .Options.First(Function(prop) prop.Name = "EXPORT_EXTENSION_DWG_OPT")
            }
        }
        }
    End Function

    Private swApp As SolidWorks.Interop.sldworks.SldWorks

    ''' <summary>
    ''' Execute reads swApp, so Load has to run before it.
    ''' </summary>
    Public Sub Load(swAppInstance As SolidWorks.Interop.sldworks.SldWorks) Implements CCLib.Interface.IMCETool.Load
        swApp = swAppInstance
    End Sub

    ''' <summary>
    ''' These fields carry state from Execute into treathSheetMetal: the current configuration name,
    ''' the model and the part document.
    ''' </summary>
    Private sConfigName As String
    Private vConfNameArr As Object
    Private swModel As SolidWorks.Interop.sldworks.ModelDoc2
    Private swPart As SolidWorks.Interop.sldworks.PartDoc

    Private nStart As Single
    Private i As Long

    Private bShowConfig As Boolean
    Private bRebuild As Boolean
    Private bRet As Boolean
    Private CurFeature As SolidWorks.Interop.sldworks.Feature
    Private defaultPath As String


    Sub Execute() Implements CCLib.Interface.IMCETool.Execute
        _ConsoleView.Reset()

        swModel = SWFunctions.ModelDoc_getDoc(swApp, SolidWorks.Interop.swconst.swDocumentTypes_e.swDocPART)

        ' When no part document is found, the error is reported and the jump still reaches Finish,
        ' so the console is always closed.
        If swModel Is Nothing Then
            _ConsoleView.AddMessage(CCLib.Helpers.ExecutionCommonErrorMessagesGenerator.OnlyAvaiableOnSwDocuments(New SolidWorks.Interop.swconst.swDocumentTypes_e() {SolidWorks.Interop.swconst.swDocumentTypes_e.swDocPART}), Color.Red)
            GoTo EndOfFile
        End If


        vConfNameArr = swModel.GetConfigurationNames

        ' UBound is the last index, so a part with three configurations passes 2 here.
        _ConsoleView.Reset(UBound(vConfNameArr))

        For i = 0 To UBound(vConfNameArr)

            sConfigName = vConfNameArr(i)

            ' Names containing "FLAT" are skipped, so "Default" is exported and
            ' "Default-FLAT-PATTERN" is not.
            If InStr(sConfigName, "FLAT") = 0 Then


                _ConsoleView.AddMessage($"{CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportPartConfigurationsToDXF.PROCESSING_CONFIGURATION_MESSAGE}: {sConfigName}")

                ' The configuration is shown and rebuilt before the bodies are read, so the bodies
                ' and the export reflect this configuration.
                bShowConfig = swModel.ShowConfiguration2(sConfigName)
                bRebuild = swModel.ForceRebuild3(False)

                ' treathSheetMetal exports through this field, taken from the active document
                ' rather than from swModel.
                swPart = CType(swApp.ActiveDoc, SolidWorks.Interop.sldworks.PartDoc)

                ' Only visible solid bodies are scanned. The file name depends only on the part
                ' and the configuration, so a second sheet-metal body in the same configuration
                ' exports to the same path.
                For Each Body2 As SolidWorks.Interop.sldworks.Body2 In swPart.GetBodies2(SolidWorks.Interop.swconst.swBodyType_e.swSolidBody, True)
                    If Body2.IsSheetMetal Then
                        treathSheetMetal()
                    End If
                Next

            End If

            ' The step is counted for skipped configurations as well.
            _ConsoleView.AddStep()

        Next

EndOfFile:
        _ConsoleView.Finish()
    End Sub

    Public Function GetConsoleView() As Object Implements CCLib.Interface.IMCETool.GetConsoleView
        Return _ConsoleView
    End Function

    Public Function GetMainView() As Object Implements CCLib.Interface.IMCETool.GetMainView
        Return Nothing
    End Function

    Sub SetCurrentConfig(config As CCLib.Models.MCEToolConfig) Implements CCLib.Interface.IMCETool.SetCurrentConfig
        CurrentConfig = config
    End Sub

    ''' <summary>
    ''' Relies on swModel, swPart and sConfigName having been set by Execute for the current
    ''' configuration.
    ''' </summary>
    Sub treathSheetMetal()

        Dim sPartName As String

        ' A part that was never saved has no path, so nothing is exported for it.
        If swModel.GetPathName = "" Then
            Exit Sub
        End If
        ' Dir yields the file name and the last seven characters are cut off, so
        ' "C:\Parts\Bracket.SLDPRT" gives "Bracket".
        sPartName = Left(Dir(swModel.GetPathName, vbNormal), Len(Dir(swModel.GetPathName, vbNormal)) - 7)

        Dim nPath As String = CurrentConfig.GetPropertyValue("EXPORT_PATH", False)

        ' Last throws on an empty string and the default value of EXPORT_PATH is "", so an
        ' empty path is left as it is.
        If nPath <> "" AndAlso nPath.Last <> "\" Then
            nPath &= "\"
        End If

        Dim DisplayState As String = ""

        Dim swModelExt = swModel.Extension
        Dim PropMgr = swModelExt.CustomPropertyManager(DisplayState)

        ' The origin followed by the X, Y and Z unit vectors, passed as the alignment of the
        ' export.
        Dim thePoint(11) As Double
        Dim pvecFace(1) As String
        thePoint(0) = 0# : thePoint(1) = 0# : thePoint(2) = 0#
        thePoint(3) = 1# : thePoint(4) = 0# : thePoint(5) = 0#
        thePoint(6) = 0# : thePoint(7) = 1# : thePoint(8) = 0#
        thePoint(9) = 0# : thePoint(10) = 0# : thePoint(11) = 1#

        Dim sPartNewName As String

        Dim nOptions As Long

        ' Each slot is a bit position in the sheet-metal option mask, and slots 7 to 10 are always
        ' off.
        Dim opt() As Integer = New Integer(11) {}

        opt(0) = IIf(CurrentConfig.Properties.First(Function(prop) prop.Name = "FLAT_PATTERN_OPT").Value, 1, 0)
        opt(1) = IIf(CurrentConfig.Properties.First(Function(prop) prop.Name = "INCLUDE_HIDDEN_EDGES_OPT").Value, 1, 0)
        opt(2) = IIf(CurrentConfig.Properties.First(Function(prop) prop.Name = "EXPORT_BEND_LINES_OPT").Value, 1, 0)
        opt(3) = IIf(CurrentConfig.Properties.First(Function(prop) prop.Name = "INCLUDE_SKETCHES_OPT").Value, 1, 0)
        opt(4) = IIf(CurrentConfig.Properties.First(Function(prop) prop.Name = "MERGE_COPLANAR_FACES_OPT").Value, 1, 0)
        opt(5) = IIf(CurrentConfig.Properties.First(Function(prop) prop.Name = "EXPORT_LIBRARY_FEATURES_OPT").Value, 1, 0)
        opt(6) = IIf(CurrentConfig.Properties.First(Function(prop) prop.Name = "EXPORT_FORMING_TOOLS_OPT").Value, 1, 0)
        opt(7) = 0
        opt(8) = 0
        opt(9) = 0
        opt(10) = 0
        opt(11) = IIf(CurrentConfig.Properties.First(Function(prop) prop.Name = "EXPORT_BOUNDING_BOX_OPT").Value, 1, 0)

        nOptions = 0

        ' Since opt(c) is 1 inside the If, each set slot adds 2^c. With flat pattern and bend
        ' lines on, this gives 1 + 4 = 5, and the default configuration gives 1.
        For c = 0 To 11
            If opt(c) = 1 Then
                nOptions += 2 ^ (c * opt(c))
            End If
        Next


        ' For example "D:\Out\", "Bracket", "Default" and ".DWG" give
        ' "D:\Out\Bracket_Default.DWG". An empty EXPORT_PATH leaves a bare relative name.
        sPartNewName = $"{nPath}{sPartName}_{sConfigName}{CStr(CType(CurrentConfig.Properties.First(Function(prop) prop.Name = "EXPORT_EXTENSION").Value, CCLib.Models.MCProperty).Value)}"

        ' Configuration names can hold characters such as "/" or ":", which would otherwise break
        ' the file path.
        sPartNewName = ReplaceInvalidPathSymbols(sPartNewName)

        ' The part's own path is passed as the model name, and the result of the export is kept in
        ' bRet.
        bRet = swPart.ExportToDWG2(sPartNewName, swModel.GetPathName, SolidWorks.Interop.swconst.swExportToDWG_e.swExportToDWG_ExportSheetMetal, True, thePoint, False, False, nOptions, Nothing)

    End Sub

    ''' <summary>
    ''' For example "D:\Out\Bracket_A/B.DWG" splits into root "D:\" and rest "Out\Bracket_A/B.DWG",
    ''' and comes back as "D:\Out\Bracket_A_B.DWG".
    ''' </summary>
    Function ReplaceInvalidPathSymbols(path As String) As String
        ' The path root, such as "D:\", is kept out of the replacement so the drive colon
        ' survives. The folder separators are not replaced either.
        Dim pathRest As String = Right(path, Len(path) - Len(IO.Path.GetPathRoot(path)))
        Dim pathRoot As String = Left(path, Len(IO.Path.GetPathRoot(path)))

        Dim invalidSymbols() As String = {"/", ":", "*", "?", Chr(34), "<", ">", "|"}

        ' On Windows the separator is a backslash, which is not in the list, so the filter keeps
        ' all eight symbols.
        For Each invalidSymbol In invalidSymbols.Where(Function(s) s <> IO.Path.DirectorySeparatorChar)
            pathRest = Replace(pathRest, invalidSymbol, "_")
        Next

        Return pathRoot & pathRest
    End Function

    ''' <summary>
    ''' Returns the same locale section that the ToolData setter takes the title from.
    ''' </summary>
    Function GetLocale() As Object Implements CCLib.Interface.IMCETool.GetLocale
        Return CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportPartConfigurationsToDXF
    End Function
End Class
