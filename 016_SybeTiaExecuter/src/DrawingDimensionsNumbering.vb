' Runs the drawing-dimension numbering tool against the active drawing. The host calls Load with
' the application, then SetCurrentConfig with the chosen configuration, then Execute, which reads
' the current SelectedAction. For the numbering actions, Execute collects names from the current
' selection and hands them to DDNFunctions.LoadViewObj and then to
' IdentifyDisplayDimensionsStatus. For the clearing actions, it hands the selected objects to the
' matching DDNFunctions clear routine. One console view is shared by the main view and by every
' DDNFunctions call, so all progress and errors land in one place.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SybeTia.CCLib.Helpers
Imports SybeTia.CCLib.Models
Imports SybeTia.CCLib.Const
Imports SybeTia.CCLib.[Interface]
Imports SybeTia.CLib.Models

<System.Runtime.InteropServices.Guid("6FF42E6E-0E87-4197-976F-032F6962B067")>
Friend Class DrawingDimensionsNumbering
    Implements IMCETool

    ''' <summary>
    ''' Built with a reference to this tool. GetConfigView pushes the latest configuration list into
    ''' it before returning the same instance, so callers always get one reused view.
    ''' </summary>
    Public Property _ConfigView As toolSettingsMenu = New toolSettingsMenu(Me)

    Public Function GetConfigView(cfgs As List(Of MCEToolConfig)) As Object Implements IMCETool.GetConfigView
        _ConfigView.SetCfgs(cfgs)
        Return _ConfigView
    End Function

    Public Property swApp As SldWorks
    Public Property currentConfig As MCEToolConfig
    Public Property currentOrderType As ViewObjectHelper.Direction_e
    Public Property currentCodeFormat As ViewObjectHelper.CodeFormat_e
    ''' <summary>
    ''' Execute dispatches on this value, and its default is numbering the selected display
    ''' dimensions until something assigns another action.
    ''' </summary>
    Public Property SelectedAction As ViewObjectHelper.DDNAction_e = ViewObjectHelper.DDNAction_e.ApplyNumberingForSelectedDisplayDimensions
    ''' <summary>
    ''' The same console instance goes to the main view in Load and to each DDNFunctions call in
    ''' Execute, so messages from both share one log.
    ''' </summary>
    Public Property _ConsoleView As MCEProgressConsole = New MCEProgressConsole(5)
    Public Property _MainView As ucDrawingDimensionsNumbering = New ucDrawingDimensionsNumbering()

    Private _ToolData As Tool
    Public Property ToolData As Tool Implements IMCETool.ToolData
        Get
            Return _ToolData
        End Get
        Set(value As Tool)
            ' Any title already on the incoming Tool is replaced by the localized tool title. A
            ' Nothing value fails here before it is stored.
            value.Title = CType(LocalesManager.CurrentLocale.SECTIONS.TOOLS.DrawingDimensionsNumbering, Locales.SECTIONS.TOOLS.MCToolLocaleBase).TITLE
            _ToolData = value
        End Set
    End Property

    Public Sub Load(swAppInstance As SldWorks) Implements IMCETool.Load
        ' Execute reads swApp, which is set only here, so Load has to run before Execute.
        swApp = swAppInstance
        _MainView.Load(_ConsoleView, Me)
    End Sub

    Public Sub Execute() Implements IMCETool.Execute
        ' Reset comes before the Try and Finish after End Try, so every path closes the console:
        ' success, a non-drawing document, or a caught exception.
        _ConsoleView.Reset()
        _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.EXECUTION_VERIFYING_CURRENT_DOCUMENT_MESSAGE)
        ' The drawing type is requested, and a Nothing result sends control to the Else branch
        ' that reports the tool only works on drawings.
        Dim swModel As ModelDoc2 = SWFunctions.ModelDoc_getDoc(swApp, swDocumentTypes_e.swDocDRAWING)
        Try
            If swModel IsNot Nothing Then
                _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.EXECUTION_VERIFYING_CURRENT_DOCUMENT_SUCCEED_MESSAGE)
                ' The same document object is used through its DrawingDoc interface to reach
                ' GetCurrentSheet for the numbering actions.
                Dim drawDoc As DrawingDoc = swModel
                Select Case SelectedAction
                    Case ViewObjectHelper.DDNAction_e.ApplyNumberingForSelectedDisplayDimensions
                        Dim selMgr As SelectionMgr = swModel.SelectionManager
                        Dim selectedNames As New List(Of String)
                        ' A mark of -1 counts selections under any mark, and selection indices
                        ' start at 1, which sets the loop bounds. Example: a dimension and two
                        ' notes selected gives selCount 3, found 1, and one name in selectedNames.
                        Dim selCount As Integer = selMgr.GetSelectedObjectCount2(-1)
                        Dim found As Integer = 0
                        For idx As Integer = 1 To selCount
                            Dim selObj As Object = selMgr.GetSelectedObject6(idx, -1)
                            If TypeOf selObj Is DisplayDimension Then
                                Dim dispDim As DisplayDimension = selObj
                                found += 1
                                ' The selection name, not the object, is kept, because both
                                ' DDNFunctions calls below take the dimension filter as a list of
                                ' names.
                                selectedNames.Add(dispDim.GetNameForSelection())
                            End If
                        Next
                        ' Zero means nothing of dimension type was selected, so no numbering runs
                        ' and a red message is shown instead.
                        If found > 0 Then
                            ' The name list goes in the dimension-filter slot and Nothing in the
                            ' view-filter slot, and the same names are passed again when statuses
                            ' are identified.
                            Dim viewObjs = DDNFunctions.LoadViewObj(swModel, drawDoc.GetCurrentSheet, _ConsoleView, currentCodeFormat, selectedNames, Nothing)
                            DDNFunctions.IdentifyDisplayDimensionsStatus(viewObjs, swModel, _ConsoleView, currentOrderType, currentCodeFormat, selectedNames)
                        Else
                            _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.DrawingDimensionsNumbering.NO_SELECTED_DIMENSION_DETECTED_MESSAGE, Color.Red)
                        End If

                    Case ViewObjectHelper.DDNAction_e.ApplyNumberingToAll
                        ' Nothing is passed for both the dimension-name and view-name filters,
                        ' unlike the two selection-based numbering cases.
                        Dim viewObjs = DDNFunctions.LoadViewObj(swModel, drawDoc.GetCurrentSheet, _ConsoleView, currentCodeFormat, Nothing, Nothing)
                        DDNFunctions.IdentifyDisplayDimensionsStatus(viewObjs, swModel, _ConsoleView, currentOrderType, currentCodeFormat, Nothing)

                    Case ViewObjectHelper.DDNAction_e.ApplyNumberingToAllInSelectedView
                        Dim selMgr As SelectionMgr = swModel.SelectionManager
                        Dim selectedViewNames As New List(Of String)
                        Dim selCount As Integer = selMgr.GetSelectedObjectCount2(-1)
                        Dim found As Integer = 0
                        For idx As Integer = 1 To selCount
                            Dim selObj As Object = selMgr.GetSelectedObject6(idx, -1)
                            ' Only selected View objects count here. A dimension selected inside a
                            ' view is ignored, so selecting just dimensions ends in the no-view
                            ' message.
                            If TypeOf selObj Is SolidWorks.Interop.sldworks.View Then
                                Dim drawView As SolidWorks.Interop.sldworks.View = selObj
                                found += 1
                                selectedViewNames.Add(drawView.GetName2())
                            End If
                        Next
                        If found > 0 Then
                            ' View names go in the last LoadViewObj parameter, while the dimension
                            ' filter stays Nothing in both calls.
                            Dim viewObjs = DDNFunctions.LoadViewObj(swModel, drawDoc.GetCurrentSheet, _ConsoleView, currentCodeFormat, Nothing, selectedViewNames)
                            DDNFunctions.IdentifyDisplayDimensionsStatus(viewObjs, swModel, _ConsoleView, currentOrderType, currentCodeFormat, Nothing)
                        Else
                            _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.DrawingDimensionsNumbering.NO_SELECTED_VIEW_DETECTED_MESSAGE, Color.Red)
                        End If

                    Case ViewObjectHelper.DDNAction_e.ClearCurrentSheet
                        ' The two sheet-clearing actions need no selection and go straight to
                        ' DDNFunctions with the document and console.
                        DDNFunctions.ClearCurrentSheetConfig(swModel, _ConsoleView)

                    Case ViewObjectHelper.DDNAction_e.ClearAllSheets
                        DDNFunctions.ClearAllSheets(swModel, _ConsoleView)

                    Case ViewObjectHelper.DDNAction_e.ClearSelectedView
                        Dim selMgr As SelectionMgr = swModel.SelectionManager
                        ' The View objects themselves are collected, not their names, because
                        ' ClearViewConfigs receives the views as its last argument, after Nothing
                        ' and False.
                        Dim selectedViews As New List(Of SolidWorks.Interop.sldworks.View)
                        Dim selCount As Integer = selMgr.GetSelectedObjectCount2(-1)
                        Dim found As Integer = 0
                        For idx As Integer = 1 To selCount
                            Dim selObj As Object = selMgr.GetSelectedObject6(idx, -1)
                            If TypeOf selObj Is SolidWorks.Interop.sldworks.View Then
                                Dim drawView As SolidWorks.Interop.sldworks.View = selObj
                                found += 1
                                selectedViews.Add(drawView)
                            End If
                        Next
                        If found > 0 Then
                            DDNFunctions.ClearViewConfigs(swModel, _ConsoleView, Nothing, False, selectedViews)
                        Else
                            _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.DrawingDimensionsNumbering.NO_SELECTED_VIEW_DETECTED_MESSAGE, Color.Red)
                        End If

                    Case ViewObjectHelper.DDNAction_e.ClearSelectedDimensions
                        Dim selMgr As SelectionMgr = swModel.SelectionManager
                        ' The DisplayDimension objects themselves are gathered here, since
                        ' ClearSelectedDispDimensions takes objects rather than the selection
                        ' names used for numbering.
                        Dim selectedDims As New List(Of DisplayDimension)
                        Dim selCount As Integer = selMgr.GetSelectedObjectCount2(-1)
                        Dim found As Integer = 0
                        For idx As Integer = 1 To selCount
                            Dim selObj As Object = selMgr.GetSelectedObject6(idx, -1)
                            If TypeOf selObj Is DisplayDimension Then
                                Dim dispDim As DisplayDimension = selObj
                                found += 1
                                selectedDims.Add(dispDim)
                            End If
                        Next
                        If found > 0 Then
                            DDNFunctions.ClearSelectedDispDimensions(swModel, _ConsoleView, selectedDims)
                        Else
                            _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.DrawingDimensionsNumbering.NO_SELECTED_DIMENSION_DETECTED_MESSAGE, Color.Red)
                        End If
                End Select
            Else
                _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.OnlyAvaiableOnSwDocuments(swDocumentTypes_e.swDocDRAWING), Color.Red)
            End If
        Catch ex As Exception
            ' Only the exception message reaches the console. Because of this catch, a failure in
            ' any branch still leads to Finish.
            _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Color.Red)
        End Try
        _ConsoleView.Finish()
    End Sub

    Public Sub SetCurrentConfig(config As MCEToolConfig) Implements IMCETool.SetCurrentConfig
        currentConfig = config
        ' The keys DIRECTION and CODE_FORMAT must match the property names built in
        ' GetDefaultConfig. Until this runs, both fields hold their enum's zero value, and Execute
        ' passes those to the numbering calls.
        currentOrderType = CType(currentConfig.GetPropertyValue("DIRECTION", True), ViewObjectHelper.Direction_e)
        currentCodeFormat = CType(currentConfig.GetPropertyValue("CODE_FORMAT", True), ViewObjectHelper.CodeFormat_e)
    End Sub

    Public Function GetLocale() As Object Implements IMCETool.GetLocale
        Return LocalesManager.CurrentLocale.SECTIONS.TOOLS.DrawingDimensionsNumbering
    End Function

    Public Function GetConsoleView() As Object Implements IMCETool.GetConsoleView
        Return _ConsoleView
    End Function

    ''' <summary>
    ''' Builds two single-choice option properties whose options carry the enum values as integers.
    ''' The defaults are clockwise direction and numeric-step code format.
    ''' </summary>
    Public Function GetDefaultConfig() As MCEToolConfig Implements IMCETool.GetDefaultConfig
        Dim defaultConfig As New MCEToolConfig With {.Name = LocalesManager.CurrentLocale.SECTIONS.TOOLS.DEFAULT_CONFIGURATION_TITLE}
        Dim properties As New List(Of MCProperty)

        Dim directionProperty As New MCProperty With {.Name = "DIRECTION", .Type = MCPropertyType_e.Option, .OptionsLogic = MCPropertyOptionsLogic_e.Single}
        directionProperty.Options = New List(Of MCProperty) From {
            New MCProperty With {.Name = "DIRECTION_LEFT_TO_RIGHT_OPT", .Type = MCPropertyType_e.IntNumber, .Value = ViewObjectHelper.Direction_e.LeftToRight},
            New MCProperty With {.Name = "DIRECTION_LEFT_TO_RIGHT_TOP_TO_BOTTOM_OPT", .Type = MCPropertyType_e.IntNumber, .Value = ViewObjectHelper.Direction_e.LeftToRight_TopToBottom},
            New MCProperty With {.Name = "DIRECTION_CLOCKWISE_OPT", .Type = MCPropertyType_e.IntNumber, .Value = ViewObjectHelper.Direction_e.ClockWise},
            New MCProperty With {.Name = "DIRECTION_COUNTERCLOCKWISE_OPT", .Type = MCPropertyType_e.IntNumber, .Value = ViewObjectHelper.Direction_e.CounterClockWise}
        }
        ' First throws if no option has this name, so the literal must match an option name above.
        ' The stored default is the option MCProperty itself, not its enum number.
        directionProperty.Value = directionProperty.Options.Where(Function(prop) prop.Name = "DIRECTION_CLOCKWISE_OPT").First()
        properties.Add(directionProperty)

        Dim codeFormatProperty As New MCProperty With {.Name = "CODE_FORMAT", .Type = MCPropertyType_e.Option, .OptionsLogic = MCPropertyOptionsLogic_e.Single}
        codeFormatProperty.Options = New List(Of MCProperty) From {
            New MCProperty With {.Name = "CODE_FORMAT_NUMERICSTEP_OPT", .Type = MCPropertyType_e.IntNumber, .Value = ViewObjectHelper.CodeFormat_e.NumericStep},
            New MCProperty With {.Name = "CODE_FORMAT_ALPHAGROUP_OPT", .Type = MCPropertyType_e.IntNumber, .Value = ViewObjectHelper.CodeFormat_e.AlphaGroup}
        }
        codeFormatProperty.Value = codeFormatProperty.Options.Where(Function(prop) prop.Name = "CODE_FORMAT_NUMERICSTEP_OPT").First()
        properties.Add(codeFormatProperty)

        defaultConfig.Properties = properties
        Return defaultConfig
    End Function

    Public Function GetMainView() As Object Implements IMCETool.GetMainView
        Return _MainView
    End Function

End Class
