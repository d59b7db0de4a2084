' Wraps a bounding-box "stock" tool for SolidWorks parts behind the IMCETool interface. The host
' calls Load to hand over the application, SetCurrentConfig to copy a chosen MCEToolConfig into
' private fields, and then Execute, which reads those fields. Execute builds a BoxProperties for
' the active part and calls CreateBoundingBox. That method adds a numbered configuration, deletes
' or suppresses earlier boxes, computes dimensions, weight and mass, draws a cubic or cylindrical
' stock shape and fills the shared results form. Console, config and results views live as long as
' the tool instance and are reused across runs.
Imports SybeTia.CCLib.Models
Imports SybeTia.CCLib.Helpers
Imports SybeTia.CCLib
Imports SybeTia.CCLib.Const
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

''' <summary>
''' Fixes the COM identity of the class with a constant GUID, so changing it gives the tool a
''' different identity.
''' </summary>
<Runtime.InteropServices.Guid("9AB9369F-3953-42BB-A0B9-FAE3F9DFBAB1")>
Friend Class StockBox
    Implements [Interface].IMCETool

    ''' <summary>
    ''' The numeric values of these enums (0, 1, 2) are what the Option properties in
    ''' GetDefaultConfig carry and SetCurrentConfig reads back, so reordering members changes which
    ''' option maps to which behaviour.
    ''' </summary>
    Enum ShapeFormat_e
        Cubic
        Cilindric
    End Enum

    Enum WeightUnit_e
        Kg
        g
    End Enum

    Enum SketchAction_e
        Remake
        AddNew
    End Enum

    ''' <summary>
    ''' Passed to DrawBoxCylinder through CInt, so X, Y and Z arrive as 0, 1 and 2.
    ''' </summary>
    Enum CilindricDirection_e
        X
        Y
        Z
    End Enum

    ''' <summary>
    ''' Must run before Execute, which reads swAppInstance to find the active part.
    ''' </summary>
    Public Sub Load(SwApp As SldWorks) Implements [Interface].IMCETool.Load
        swAppInstance = SwApp
    End Sub

    ''' <summary>
    ''' The settings menu is built with a reference back to this tool.
    ''' </summary>
    Public Property _ConfigView As New toolSettingsMenu(Me)
    Dim swAppInstance As SldWorks

    Dim currentConfig As MCEToolConfig

    Public Property _ConsoleView As New MCEProgressConsole(5)

    ''' <summary>
    ''' One results form serves every run; each Execute overwrites its fields and its lastBox.
    ''' </summary>
    Public Property _MainView As New FrmStockBoxResults

    ''' <summary>
    ''' Replaced on every successful Execute; CreateBoundingBox, WriteResults and the Format/Draw
    ''' helpers all read it, so they only work after Execute has assigned it.
    ''' </summary>
    Dim box As BoxProperties

    'PARAMETROS

    Dim CREATE_SOLID_ENABLED As Boolean
    ''' <summary>
    ''' Until SetCurrentConfig runs, these enum fields hold 0, which is Kg, Cubic, Remake and X.
    ''' </summary>
    Dim WEIGHT_UNIT As WeightUnit_e
    Dim STOCK_SHAPE As ShapeFormat_e
    Dim _ToolData As CLib.Models.Tool

    ''' <summary>
    ''' Whatever Title the caller supplies is replaced by the localized tool title before the value
    ''' is stored.
    ''' </summary>
    Property ToolData As CLib.Models.Tool Implements [Interface].IMCETool.ToolData
        Set(value As CLib.Models.Tool)
            value.Title = LocalesManager.CurrentLocale.SECTIONS.TOOLS.StockBox.TITLE
            _ToolData = value
        End Set
        Get
            Return _ToolData
        End Get
    End Property

    'APOIO PARA EXECUÇÃO

    Dim CUBIC_EXCESS_X_PLUS As Integer
    ''' <summary>
    ''' SetCurrentConfig stores each MINUS excess negated and each PLUS excess as entered, so a
    ''' configured 5 becomes -5 here and +5 for the matching PLUS field.
    ''' </summary>
    Dim CUBIC_EXCESS_X_MINUS As Integer
    Dim CUBIC_EXCESS_Y_PLUS As Integer
    Dim CUBIC_EXCESS_Y_MINUS As Integer
    Dim CUBIC_EXCESS_Z_PLUS As Integer
    Dim CUBIC_EXCESS_Z_MINUS As Integer
    Dim CILINDRIC_Z_PLUS As Integer
    Dim CILINDRIC_Z_MINUS As Integer
    Dim CILINDRIC_DIAMETER As Integer
    Dim CILINDRIC_AXE_DIRECTION As CilindricDirection_e
    Dim SKETCH_ACTION As SketchAction_e
    Dim boolstatus As Boolean
    Public Function GetLocale() As Object Implements [Interface].IMCETool.GetLocale
        Return LocalesManager.CurrentLocale.SECTIONS.TOOLS.StockBox
    End Function

    ''' <summary>
    ''' Defaults are: kg, cubic shape, solid creation on, every excess and cylinder value 0, sketch
    ''' action AddNew and cylinder axis X; each Option property's Value is one of its own Options
    ''' objects, picked by name.
    ''' </summary>
    Public Function GetDefaultConfig() As MCEToolConfig Implements [Interface].IMCETool.GetDefaultConfig
        Dim cfg As New MCEToolConfig With {
            .Name = LocalesManager.CurrentLocale.SECTIONS.TOOLS.DEFAULT_CONFIGURATION_TITLE
        }

        With cfg

            ' Dependencies name the option entry (for example STOCK_SHAPE_CUBIC_OPT), not the
            ' parent STOCK_SHAPE property.
            .Properties = New List(Of MCProperty) From {
            New MCProperty With {.Name = "WEIGHT_UNIT", .Type = MCPropertyType_e.Option, .OptionsLogic = MCPropertyOptionsLogic_e.Single,
                 .Options = {
                    New MCProperty With {.Name = "WEIGHT_UNIT_KG", .Type = MCPropertyType_e.IntNumber, .Value = WeightUnit_e.Kg},
                    New MCProperty With {.Name = "WEIGHT_UNIT_G", .Type = MCPropertyType_e.IntNumber, .Value = WeightUnit_e.g}
                    }.ToList,
                .Value = .Options.Where(Function(PROP) PROP.Name = "WEIGHT_UNIT_KG").First},
            New MCProperty With {.Name = "STOCK_SHAPE", .Type = MCPropertyType_e.Option, .OptionsLogic = MCPropertyOptionsLogic_e.Single,
                .Options = {
                    New MCProperty With {.Name = "STOCK_SHAPE_CUBIC_OPT", .Type = MCPropertyType_e.IntNumber, .Value = StockBox.ShapeFormat_e.Cubic},
                    New MCProperty With {.Name = "STOCK_SHAPE_CILINDRIC_OPT", .Type = MCPropertyType_e.IntNumber, .Value = StockBox.ShapeFormat_e.Cilindric}
                    }.ToList,
               .Value = .Options.Where(Function(PROP) PROP.Name = "STOCK_SHAPE_CUBIC_OPT").First},
            New MCProperty With {.Name = "CREATE_SOLID_ENABLED", .Type = MCPropertyType_e.Boolean, .Value = True},
            New MCProperty With {.Name = "CUBIC_EXCESS_X_PLUS", .Type = MCPropertyType_e.IntNumber, .Dependencies = {"STOCK_SHAPE_CUBIC_OPT"}.ToList, .Value = 0},
            New MCProperty With {.Name = "CUBIC_EXCESS_X_MINUS", .Type = MCPropertyType_e.IntNumber, .Dependencies = {"STOCK_SHAPE_CUBIC_OPT"}.ToList, .Value = 0},
            New MCProperty With {.Name = "CUBIC_EXCESS_Y_PLUS", .Type = MCPropertyType_e.IntNumber, .Dependencies = {"STOCK_SHAPE_CUBIC_OPT"}.ToList, .Value = 0},
            New MCProperty With {.Name = "CUBIC_EXCESS_Y_MINUS", .Type = MCPropertyType_e.IntNumber, .Dependencies = {"STOCK_SHAPE_CUBIC_OPT"}.ToList, .Value = 0},
            New MCProperty With {.Name = "CUBIC_EXCESS_Z_PLUS", .Type = MCPropertyType_e.IntNumber, .Dependencies = {"STOCK_SHAPE_CUBIC_OPT"}.ToList, .Value = 0},
            New MCProperty With {.Name = "CUBIC_EXCESS_Z_MINUS", .Type = MCPropertyType_e.IntNumber, .Dependencies = {"STOCK_SHAPE_CUBIC_OPT"}.ToList, .Value = 0},
            New MCProperty With {.Name = "SKETCH_ACTION", .Type = MCPropertyType_e.Option, .OptionsLogic = MCPropertyOptionsLogic_e.Single, .Options = {
                                                        New MCProperty With {.Name = "SKETCH_ACTION_REMAKE_OPT", .Type = MCPropertyType_e.IntNumber, .Value = StockBox.SketchAction_e.Remake},
                                                        New MCProperty With {.Name = "SKETCH_ACTION_ADDNEW_OPT", .Type = MCPropertyType_e.IntNumber, .Value = StockBox.SketchAction_e.AddNew}
                                                        }.ToList,
                                                                        .Value = .Options.Where(Function(PROP) PROP.Name = "SKETCH_ACTION_ADDNEW_OPT").First},
            New MCProperty With {.Name = "CILINDRIC_Z_PLUS", .Type = MCPropertyType_e.IntNumber, .Dependencies = {"STOCK_SHAPE_CILINDRIC_OPT"}.ToList, .Value = 0},
            New MCProperty With {.Name = "CILINDRIC_Z_MINUS", .Type = MCPropertyType_e.IntNumber, .Dependencies = {"STOCK_SHAPE_CILINDRIC_OPT"}.ToList, .Value = 0},
            New MCProperty With {.Name = "CILINDRIC_DIAMETER", .Type = MCPropertyType_e.IntNumber, .Dependencies = {"STOCK_SHAPE_CILINDRIC_OPT"}.ToList, .Value = 0},
            New MCProperty With {.Name = "CILINDRIC_AXE_DIRECTION", .Type = MCPropertyType_e.Option, .OptionsLogic = MCPropertyOptionsLogic_e.Single, .Options = {
                                                        New MCProperty With {.Name = "CILINDRIC_AXE_DIRECTION_X_OPT", .Type = MCPropertyType_e.IntNumber, .Value = StockBox.CilindricDirection_e.X},
                                                        New MCProperty With {.Name = "CILINDRIC_AXE_DIRECTION_Y_OPT", .Type = MCPropertyType_e.IntNumber, .Value = StockBox.CilindricDirection_e.Y},
                                                        New MCProperty With {.Name = "CILINDRIC_AXE_DIRECTION_Z_OPT", .Type = MCPropertyType_e.IntNumber, .Value = StockBox.CilindricDirection_e.Z}
                                                        }.ToList,
           .Value = .Options.Where(Function(PROP) PROP.Name = "CILINDRIC_AXE_DIRECTION_X_OPT").First, .Dependencies = {"STOCK_SHAPE_CILINDRIC_OPT"}.ToList}
            }

        End With

        Return cfg
    End Function

    ''' <summary>
    ''' Every run resets the console and ends with Finish, even after an error; any exception is
    ''' shown as a red console message rather than rethrown.
    ''' </summary>
    Public Sub Execute() Implements [Interface].IMCETool.Execute
        _ConsoleView.Reset()

        Try

            _ConsoleView.AddMessage(Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.EXECUTION_VERIFYING_CURRENT_DOCUMENT_MESSAGE, Color.Empty)

            'Obtém o documento activo para iniciar o processo
            Dim swDoc As ModelDoc2 = SWFunctions.ModelDoc_getDoc(swAppInstance, swDocumentTypes_e.swDocPART)
            ' Only a part document is accepted; for any other case a red message is shown and
            ' nothing is built.
            If swDoc Is Nothing Then
                _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.OnlyAvaiableOnSwDocuments(swDocumentTypes_e.swDocPART), Color.Red)
            Else
                ' A fresh BoxProperties is made for each run, so box data never carries over from
                ' a previous Execute.
                box = New BoxProperties(swDoc, Nothing, Nothing, False)

                CreateBoundingBox()
            End If

        Catch ex As Exception
            _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Color.Red)
        End Try

        _ConsoleView.Finish()

    End Sub

    ''' <summary>
    ''' The second GetPropertyValue argument is True for every Option-type property and False for
    ''' every scalar one.
    ''' </summary>
    Public Sub SetCurrentConfig(config As MCEToolConfig) Implements [Interface].IMCETool.SetCurrentConfig
        currentConfig = config

        STOCK_SHAPE = currentConfig.GetPropertyValue("STOCK_SHAPE", True)
        WEIGHT_UNIT = currentConfig.GetPropertyValue("WEIGHT_UNIT", True)
        CREATE_SOLID_ENABLED = currentConfig.GetPropertyValue("CREATE_SOLID_ENABLED", False)

        ' Values go through CDbl then CInt, which rounds to the nearest even on halves: 2.5
        ' becomes 2 and 3.5 becomes 4, so excesses end up whole numbers.
        CUBIC_EXCESS_X_MINUS = CInt(CDbl(currentConfig.GetPropertyValue("CUBIC_EXCESS_X_MINUS", False)) * -1)
        CUBIC_EXCESS_X_PLUS = CInt(CDbl(currentConfig.GetPropertyValue("CUBIC_EXCESS_X_PLUS", False)))
        CUBIC_EXCESS_Y_MINUS = CInt(CDbl(currentConfig.GetPropertyValue("CUBIC_EXCESS_Y_MINUS", False)) * -1)
        CUBIC_EXCESS_Y_PLUS = CInt(CDbl(currentConfig.GetPropertyValue("CUBIC_EXCESS_Y_PLUS", False)))
        CUBIC_EXCESS_Z_MINUS = CInt(CDbl(currentConfig.GetPropertyValue("CUBIC_EXCESS_Z_MINUS", False)) * -1)
        CUBIC_EXCESS_Z_PLUS = CInt(CDbl(currentConfig.GetPropertyValue("CUBIC_EXCESS_Z_PLUS", False)))

        SKETCH_ACTION = currentConfig.GetPropertyValue("SKETCH_ACTION", True)
        ' Unlike the cubic MINUS values, CILINDRIC_Z_MINUS is stored without negation.
        CILINDRIC_DIAMETER = CInt(CDbl(currentConfig.GetPropertyValue("CILINDRIC_DIAMETER", False)))
        CILINDRIC_Z_MINUS = CInt(CDbl(currentConfig.GetPropertyValue("CILINDRIC_Z_MINUS", False)))
        CILINDRIC_Z_PLUS = CInt(CDbl(currentConfig.GetPropertyValue("CILINDRIC_Z_PLUS", False)))
        CILINDRIC_AXE_DIRECTION = currentConfig.GetPropertyValue("CILINDRIC_AXE_DIRECTION", True)

    End Sub

    ''' <summary>
    ''' The config list is pushed into the menu before the same menu instance is returned.
    ''' </summary>
    Public Function GetConfigView(cfgs As List(Of MCEToolConfig)) As Object Implements [Interface].IMCETool.GetConfigView
        _ConfigView.SetCfgs(cfgs)

        Return Me._ConfigView
    End Function

    Public Function GetConsoleView() As Object Implements [Interface].IMCETool.GetConsoleView
        Return Me._ConsoleView
    End Function

    Public Function GetMainView() As Object Implements [Interface].IMCETool.GetMainView
        Return Me._MainView
    End Function

    ''' <summary>
    ''' Runs only when the numbered configuration can be added. Its order matters: old boxes are
    ''' handled first, then measurements, drawing, hiding the plane, the custom property and finally
    ''' the results text.
    ''' </summary>
    Private Sub CreateBoundingBox()

        ' The configuration name embeds box.Num, e.g. Num = 3 gives "Config_Stock_Box3".
        If SWFunctions.ModelDoc_AddConfiguration(box.Doc, "Config_Stock_Box" & CStr(box.Num)) Then

            ' Num above 1 means boxes 1 to Num-1 already exist in the part.
            If box.Num > 1 Then '2°Box ou superior

                ' Remake removes every earlier box; the else branch only suppresses them, so the
                ' new box stands alone in its configuration while the old ones stay in the model.
                If SKETCH_ACTION = SketchAction_e.Remake Then

                    box.Doc.ClearSelection2(True)

                    ' With Num = 3 this loop clears the sketch, extrude, base sketch and plane
                    ' named with suffixes 1 and 2, plus their configurations.
                    For NumIni As Integer = 1 To box.Num - 1

                        SWFunctions.ModelDoc_DeleteComponent(box.Doc, "Max_Stock_Block" & CStr(NumIni), "SKETCH")
                        SWFunctions.ModelDoc_DeleteComponent(box.Doc, "Stock_Box_Ext" & CStr(NumIni), "SKETCH")
                        SWFunctions.ModelDoc_DeleteComponent(box.Doc, "Stock_Box_Sketch" & CStr(NumIni), "SKETCH")
                        SWFunctions.ModelDoc_DeleteComponent(box.Doc, "Stock_Box_Plane" & CStr(NumIni), "SKETCH")

                        box.Doc.DeleteConfiguration2("Config_Stock_Box" & CStr(NumIni))
                    Next
                    ' After a remake the box is numbered 1 again.
                    box.Num = 1
                Else
                    For NumIni As Integer = 1 To box.Num - 1
                        SWFunctions.ModelDoc_SuppressComponent(box.Doc, "Max_Stock_Block" & CStr(NumIni), "SKETCH")
                        SWFunctions.ModelDoc_SuppressComponent(box.Doc, "Stock_Box_Ext" & CStr(NumIni), "SKETCH")
                        SWFunctions.ModelDoc_SuppressComponent(box.Doc, "Stock_Box_Sketch" & CStr(NumIni), "SKETCH")
                        SWFunctions.ModelDoc_SuppressComponent(box.Doc, "Stock_Box_Plane" & CStr(NumIni), "SKETCH")
                    Next
                End If
            End If

            ' The arguments alternate Double.MinValue and Double.MaxValue per axis, the usual
            ' seeds for a running maximum and minimum.
            box.CalculaMaxMins(Double.MinValue, Double.MaxValue, Double.MinValue, Double.MaxValue, Double.MinValue, Double.MaxValue) 'em metros
            box.CalculaDimensoesFinais(CUBIC_EXCESS_X_PLUS, CUBIC_EXCESS_X_MINUS, CUBIC_EXCESS_Y_PLUS,
                                       CUBIC_EXCESS_Y_MINUS, CUBIC_EXCESS_Z_PLUS, CUBIC_EXCESS_Z_MINUS) '(em metros)
            ' Density comes from a document user preference; an unexplained index selects it.
            box.Density = box.Doc.GetUserPreferenceDoubleValue(7) ' em kg/m3
            ' An empty mass-properties array makes the console show a red message; Mass is then
            ' not assigned here, and the run goes on.
            If UBound(box.Doc.GetMassProperties) < 0 Then
                _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.StockBox.NO_SOLIDS_TO_PROCESS_BODY_HAS_NO_MASS, Color.Red)
            Else
                box.Mass = box.Doc.GetMassProperties(5)
            End If

            ' Example: 0.1 × 0.05 × 0.02 m gives 0.0001 m³; times a density of 7800 this yields
            ' 0.78 as the block weight.
            box.Weight = box.Length * box.Height * box.Width * box.Density

            box.Doc.ClearSelection2(True)

            ' Both drawing methods write txDims, which the cylinder branch below reads.
            If STOCK_SHAPE = ShapeFormat_e.Cubic Then
                DrawCubicShape(Me._MainView)
            Else
                DrawCylShape(Me._MainView)
            End If

            ' For a cylinder, or when a solid is made, the box plane is selected and reference
            ' geometry is blanked.
            If CREATE_SOLID_ENABLED Or STOCK_SHAPE = ShapeFormat_e.Cilindric Then
                box.Doc.ClearSelection2(True)
                box.Plane.Select(True)
                box.Doc.BlankRefGeom()
            End If
            box.Doc.GraphicsRedraw2()

            ' Adiciona um campo com as dimensões à Caixa, para importação

            If STOCK_SHAPE = ShapeFormat_e.Cilindric Then
                ' This must run before WriteResults, which overwrites txDims with L x W x H; here
                ' it still holds the diameter text from DrawCylShape.
                Dim TxtDims As String = Me._MainView.txDims.Text
                ' Deleting first makes the add replace any earlier StockSize value instead of
                ' clashing with it.
                box.DelCustomProp("StockSize")
                box.AddCustomProp("StockSize", TxtDims)
            End If

            ' Only in AddNew mode with earlier boxes: a "Config_Stock_Box_All" configuration is
            ' rebuilt from scratch, and all earlier boxes are unsuppressed there.
            If box.Num > 1 And SKETCH_ACTION = StockBox.SketchAction_e.AddNew Then
                box.Doc.DeleteConfiguration2("Config_Stock_Box_All")
                box.Doc.AddConfiguration3("Config_Stock_Box_All", "Stock Box All ", "", 0)
                ' Each feature is selected alone (append False) and unsuppressed, and the
                ' selection is cleared before the next one.
                For NumIni As Integer = 1 To box.Num - 1
                    boolstatus = box.Doc.Extension.SelectByID2("Max_Stock_Block" & CStr(NumIni), "SKETCH", 0, 0, 0, False, 0, Nothing, 0)
                    box.Doc.EditUnsuppress2()
                    box.Doc.ClearSelection2(True)
                    boolstatus = box.Doc.Extension.SelectByID2("Stock_Box_Ext" & CStr(NumIni), "BODYFEATURE", 0, 0, 0, False, 0, Nothing, 0)
                    box.Doc.EditUnsuppress2()
                    box.Doc.ClearSelection2(True)
                    boolstatus = box.Doc.Extension.SelectByID2("Stock_Box_Sketch" & CStr(NumIni), "SKETCH", 0, 0, 0, False, 0, Nothing, 0)
                    box.Doc.EditUnsuppress2()
                    box.Doc.ClearSelection2(True)
                    boolstatus = box.Doc.Extension.SelectByID2("Stock_Box_Plane" & CStr(NumIni), "SKETCH", 0, 0, 0, False, 0, Nothing, 0)
                    box.Doc.EditUnsuppress2()
                    box.Doc.ClearSelection2(True)
                Next
            End If
            ' Called last so the results form reflects the final box values.
            WriteResults((Me._MainView))
        End If
    End Sub

    ''' <summary>
    ''' Block weight and part mass both go through FormatWeight; dimensions are ordered length,
    ''' width, height.
    ''' </summary>
    Private Sub WriteResults(FrmRes As FrmStockBoxResults)
        FrmRes.txBlockWeight.Text = FormatWeight(box.Weight)
        FrmRes.txFinalWeight.Text = FormatWeight(box.Mass)
        FrmRes.txDims.Text = $"{FormatLength(box.Length)} x {FormatLength(box.Width)} x {FormatLength(box.Height)}"
        FrmRes.lastBox = box
    End Sub


    ''' <summary>
    ''' Converts metres to the document's length unit and formats with the document's decimal count;
    ''' e.g. 0.125 m in mm with 2 decimals gives "125.00 mm".
    ''' </summary>
    Private Function FormatLength(valueInMeters As Double) As String

        Dim ext As ModelDocExtension = box.Doc.Extension

        ' #####################################
        ' Pega a unidade de linha do documento
        ' ######################################
        Dim lengthUnit As swLengthUnit_e = ext.GetUserPreferenceInteger(47, 0)


        ' Casas decimais 
        Dim decimais As Integer = ext.GetUserPreferenceInteger(49, 0)


        ' ################################
        ' Conversão linear para a unidade do solidworks
        ' #################################

        Dim lengthValue As Double
        Dim lengthSuffix As String

        ' The integer preference is cast to swLengthUnit_e and picks the factor and suffix.
        Select Case lengthUnit
            Case swLengthUnit_e.swMM
                lengthValue = valueInMeters * 1000.0
                lengthSuffix = "mm"

            Case swLengthUnit_e.swCM
                lengthValue = valueInMeters * 100.0
                lengthSuffix = "cm"

            Case swLengthUnit_e.swMETER
                lengthValue = valueInMeters
                lengthSuffix = "m"

            Case swLengthUnit_e.swINCHES
                lengthValue = valueInMeters / 0.0254
                lengthSuffix = "in"

            Case swLengthUnit_e.swFEET
                lengthValue = valueInMeters / 0.3048
                lengthSuffix = "ft"

            ' Feet-and-inches is shown as plain inches, the same as swINCHES.
            Case swLengthUnit_e.swFEETINCHES
                lengthValue = valueInMeters / 0.0254
                lengthSuffix = "in"

            Case swLengthUnit_e.swMICRON
                lengthValue = valueInMeters * 1000000.0
                lengthSuffix = "µm"

            Case swLengthUnit_e.swMIL
                lengthValue = valueInMeters / 0.0000254
                lengthSuffix = "mil"

            Case swLengthUnit_e.swANGSTROM
                lengthValue = valueInMeters * 10000000000.0
                lengthSuffix = "Å"

            Case swLengthUnit_e.swNANOMETER
                lengthValue = valueInMeters * 1000000000.0
                lengthSuffix = "nm"

            Case swLengthUnit_e.swUIN
                lengthValue = valueInMeters / 0.0000000254
                lengthSuffix = "µin"

            ' Any unit not listed here falls back to millimetres.
            Case Else
                'Default a milimetros
                lengthValue = valueInMeters * 1000.0
                lengthSuffix = "mm"

        End Select

        ' Retorna valor da linha na unidade default e com casas decimais indicadas
        Return lengthValue.ToString($"F{decimais}") + " " + lengthSuffix


    End Function


    ''' <summary>
    ''' Converts kilograms to the document's mass unit with its digit count; e.g. 1.5 kg in pounds
    ''' with 2 digits gives 3.30693… and so "3.31 lb".
    ''' </summary>
    Private Function FormatWeight(valueInKg As Double) As String

        Dim ext As ModelDocExtension = box.Doc.Extension
        '###########################################################################
        ' Pega a unidade de peso e decimais do documento
        '###########################################################################

        Dim massUnit As swUnitsMassPropMass_e = ext.GetUserPreferenceInteger(259, 0)
        ' Sets the F format precision used in the return below.
        Dim massDigits As Integer = ext.GetUserPreferenceInteger(261, 0)

        ' ################################
        ' Conversão para a unidade de peso do solidworks
        ' #################################

        Dim massValue As Double
        Dim massSuffix As String

        Select Case massUnit
            Case swUnitsMassPropMass_e.swUnitsMassPropMass_Kilograms
                massValue = valueInKg
                massSuffix = "kg"

            Case swUnitsMassPropMass_e.swUnitsMassPropMass_Grams
                massValue = valueInKg * 1000.0
                massSuffix = "g"

            Case swUnitsMassPropMass_e.swUnitsMassPropMass_Milligrams
                massValue = valueInKg * 1000000.0
                massSuffix = "mg"

            Case swUnitsMassPropMass_e.swUnitsMassPropMass_Pounds
                massValue = valueInKg * 2.20462262185
                massSuffix = "lb"

            ' Unlisted mass units fall back to kilograms unchanged.
            Case Else
                massValue = valueInKg
                massSuffix = "kg"

        End Select

        '###########################################################################
        ' Retorna o peso do documento com base em casas decimais e simbolo de massa
        '###########################################################################
        Return massValue.ToString($"F{massDigits}") + " " + massSuffix

    End Function

    'cria uma caixa rectangular, definida a partir do box extraido.
    Private Function DrawCubicShape(frmRes As FrmStockBoxResults) As Boolean
        'Cria caixa
        box.DrawBox()
        ' Cubic dimensions text comes from BoxProperties itself, not from FormatLength.
        frmRes.txDims.Text = box.getDimensionAsString()

        ' Only the outline is drawn unless solid creation is enabled.
        If CREATE_SOLID_ENABLED Then
            box.CreateSolidCubicForBB()
        End If

        Return True
    End Function

    'cria uma caixa rectangular tangente a um cilindro
    Private Function DrawCylShape(frmRes As FrmStockBoxResults) As Boolean
        'Cria cilindro
        box.DrawBoxCylinder(CInt(CILINDRIC_AXE_DIRECTION), CILINDRIC_Z_MINUS, CILINDRIC_Z_PLUS, CILINDRIC_DIAMETER)

        ' Indica dimensões do varão obtido

        frmRes.txDims.Text = "Ø" & CStr(box.Diameter * box.ConvFactor) & "mm - " & CStr(box.FinalDiameter * box.ConvFactor) & "mm  "

        ' Both drawing helpers always return True, so callers get no failure signal from them.
        Return True
    End Function

End Class
