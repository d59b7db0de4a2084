''' <summary>
''' Builds a stock block around a SolidWorks part: it takes the body extents, shifts them by offsets
''' into a final box, draws that box or an enclosing cylinder as a 3D sketch, extrudes it into a
''' solid and writes its sizes as custom properties. The instance keeps the state shared between
''' calls: CalculaMaxMins and CalculaDimensoesFinais fill the extent and size fields, DrawBox or
''' DrawBoxCylinder fill SkPoint, and CreateSolidCubicForBB and CreateSolidCilinder read SkPoint(0)
''' to SkPoint(2) back to build a plane and an extrusion. For the box, the order is CalculaMaxMins,
''' CalculaDimensoesFinais, optionally ForcaDimensoesFinais, then DrawBox before
''' CreateSolidCubicForBB. Every generated feature carries the suffix Num, found at construction,
''' and is filed under the folder feature given to the constructor.
''' </summary>
Public Class BoxProperties
#Region "Properties"
    ''' <summary>
    ''' Stored by CalculaMaxMins exactly as passed, in the document's internal units.
    ''' CalculaDimensoesFinais adds the offsets to these to get the F fields.
    ''' </summary>
    Public SW_XMax As Double 'Coordenadas X maior e menor obtidas do solidworks
    Public SW_XMin As Double
    Public SW_YMax As Double 'Coordenadas Y maior e menor obtidas do solidworks
    Public SW_YMin As Double
    Public SW_ZMax As Double 'Coordenadas Z maior e menor obtidas do solidworks
    Public SW_ZMin As Double

    ''' <summary>
    ''' The final box bounds, SW extent plus offset. DrawBox, DrawBoxCylinder and
    ''' CalculaDimensoesCilindro read them, and ForcaDimensoesFinais may move them again.
    ''' </summary>
    Public FXMax As Double 'Coordenada X maior Final
    Public FXMin As Double 'Coordenada X menor Final
    Public FYMax As Double 'Coordenada Y maior Final
    Public FYMin As Double 'Coordenada Y menor Final
    Public FZMax As Double 'Coordenada Z maior Final
    Public FZMin As Double 'Coordenada Z menor Final

    ''' <summary>
    ''' Offsets already divided by ConvFactor, so they share units with the SW fields. The Minus
    ''' values are added to the minimum bounds, not subtracted.
    ''' </summary>
    Public XPlus As Double
    Public XMinus As Double
    Public YPlus As Double
    Public YMinus As Double
    Public ZPlus As Double
    Public ZMinus As Double

    ''' <summary>
    ''' Written by GetValorF from the F bounds. Length goes with X, Height with Y and Width with Z.
    ''' </summary>
    Public Height As Double 'Altura, Comprimento e Largura já com os Offsets
    Public Length As Double
    Public Width As Double

    Public Density As Double
    ''' <summary>
    ''' Weight is set by CalculaDimensoesCilindro. SetCustomProperties writes both Mass and Weight
    ''' in Kg or g.
    ''' </summary>
    Public Mass As Double
    Public Weight As Double

    ''' <summary>
    ''' Added without conversion to the axis end coordinates in DrawBoxCylinder, so they stretch the
    ''' cylinder's end points past the box along the chosen direction.
    ''' </summary>
    Public CylZPlus As Double
    Public CylZMinus As Double
    Public Diameter As Double
    Public FinalDiameter As Double
    ''' <summary>
    ''' Factor from SWFunctions.GetConvFactor. Values coming in are divided by it, and
    ''' getDimensionAsString multiplies by it on the way out.
    ''' </summary>
    Public ConvFactor As Double
    ''' <summary>
    ''' Suffix for every feature name built here (Max_Stock_Block, Stock_Box_Sketch,
    ''' Stock_Box_Plane, Stock_Box_Ext). GetNum sets it to the first index that has no
    ''' Max_Stock_Block sketch.
    ''' </summary>
    Public Num As Integer

    ''' <summary>
    ''' DrawBox fills indices 0 to 26 and the cylinder methods fill 0 to 9. The plane and rectangle
    ''' code reads only 0 to 2, so those three must be set first.
    ''' </summary>
    Public SkPoint(27) As SolidWorks.Interop.sldworks.SketchPoint 'Objetos dos pontos criados
    Public SkSeg(12) As SolidWorks.Interop.sldworks.SketchSegment 'Objetos das linhas criadas

    ''' <summary>
    ''' Folder feature that receives every created sketch, plane and extrusion.
    ''' </summary>
    Private Folder As SolidWorks.Interop.sldworks.Feature

    Public Doc As SolidWorks.Interop.sldworks.ModelDoc2
    Public Part As SolidWorks.Interop.sldworks.PartDoc
    Public CSFeatData As SolidWorks.Interop.sldworks.CoordinateSystemFeatureData
    ''' <summary>
    ''' Late-bound so that CriaPlanoBase can set Name and call Select on whatever
    ''' CreatePlaneThru3Points3 returns. CreateSolidCubicForBB passes it to ConvertPointRfP.
    ''' </summary>
    Public Plane As Object
#End Region

#Region "Functions and Sub"

    ''' <summary>
    ''' Returns the active configuration's name, or an empty string when there is none. Custom
    ''' properties are read and written through that name.
    ''' </summary>
    Public Function GetConfigName() As String
        Dim confname As String = ""
        If Doc.ConfigurationManager.ActiveConfiguration IsNot Nothing Then
            confname = Doc.ConfigurationManager.ActiveConfiguration.Name
        End If
        Return confname
    End Function

    ''' <summary>
    ''' Deletes the property in the active configuration only, and returns what SWFunctions reports.
    ''' </summary>
    Public Function DelCustomProp(ByVal PropName As String) As Boolean
        Return SWFunctions.DeleteCustomInformation(Doc, GetConfigName(), PropName)
    End Function

    ''' <summary>
    ''' Adds the property to the active configuration. The value is always passed as a string.
    ''' </summary>
    Public Function AddCustomProp(ByVal PropName As String, ByVal PropValue As String) As Boolean
        Return SWFunctions.AddCustomInformation(Doc, GetConfigName(), PropName, 30, PropValue)
    End Function

    ''' <summary>
    ''' Produces "L (x) x H (y) x W (z)" in display units. Each bracket holds the sum of the
    ''' absolute offsets on that axis. For example, with Length 0.105, ConvFactor 1000, XPlus 0.005
    ''' and XMinus -0.003, the first part is "105 (8)".
    ''' </summary>
    Public Function getDimensionAsString() As String
        Return Length * ConvFactor & " (" & Math.Abs(Math.Abs(XPlus) + Math.Abs(XMinus)) * ConvFactor & ")" & " x " & Height * ConvFactor & " (" & Math.Abs(Math.Abs(YPlus) + Math.Abs(YMinus)) * ConvFactor & ")" & " x " & Width * ConvFactor & " (" & Math.Abs(Math.Abs(ZPlus) + Math.Abs(ZMinus)) * ConvFactor & ")"
    End Function

    ''' <summary>
    ''' Records the extents passed in. It then hands every body except those prefixed ISI_HOLDER to
    ''' SWFunctions.ProcessBodies together with this instance, which gives that routine access to
    ''' the fields.
    ''' </summary>
    Public Sub CalculaMaxMins(ByVal MaxX As Double, ByVal MinX As Double, ByVal MaxY As Double, ByVal MinY As Double, ByVal MaxZ As Double, ByVal MinZ As Double)
        SW_XMax = MaxX
        SW_XMin = MinX
        SW_YMax = MaxY
        SW_YMin = MinY
        SW_ZMax = MaxZ
        SW_ZMin = MinZ

        Dim pBoxMax As Object
        Dim strProcBodyName As String
        Dim holderbodies As List(Of SolidWorks.Interop.sldworks.Body2) = New List(Of SolidWorks.Interop.sldworks.Body2)
        ' Solid bodies of the part; the PartDoc cast assumes Doc is a part document.
        pBoxMax = CType(Doc, SolidWorks.Interop.sldworks.PartDoc).GetBodies2(-1, True)
        For i As Integer = 0 To UBound(pBoxMax)
            Dim swBody As SolidWorks.Interop.sldworks.Body2 = pBoxMax(i)
            strProcBodyName = ""
            ' The prefix is taken only when the name is longer than the marker, so a body named
            ' exactly ISI_HOLDER keeps an empty prefix and is still added to the list.
            If swBody.Name.Length > "ISI_HOLDER".Length Then strProcBodyName = swBody.Name.Substring(0, "ISI_HOLDER".Length)
            If Not strProcBodyName = "ISI_HOLDER" Then holderbodies.Add(swBody)
        Next i

        ' calculo do max & min 'sem bodies do tipo holder
        SWFunctions.ProcessBodies(holderbodies, Me)

        ' calcula box statistics
        Dim ret As Object = CType(Doc, SolidWorks.Interop.sldworks.PartDoc).GetPartBox(True)
    End Sub

    ''' <summary>
    ''' Distance between two coordinates, with the case chosen by sign. Max 5 and Min 2 give 3. Max
    ''' -1 and Min -4 give |1 - 4| = 3. Max 3 and Min -2 give 5. When Max is negative and Min is
    ''' positive, the result is 0.
    ''' </summary>
    Private Function GetValorF(ByVal VMax As Double, ByVal VMin As Double) As Double
        If VMax >= 0 And VMin >= 0 Then
            GetValorF = Math.Abs(Math.Abs(VMax) - Math.Abs(VMin))
        ElseIf VMax <= 0 And VMin <= 0 Then
            GetValorF = Math.Abs(Math.Abs(VMax) - Math.Abs(VMin))
        ElseIf VMax >= 0 And VMin <= 0 Then
            GetValorF = Math.Abs(Math.Abs(VMax) + Math.Abs(VMin))
        Else
            GetValorF = 0
        End If
    End Function 'Get a valid measure X depending if the scale is negative or positive

    ''' <summary>
    ''' Converts the six offsets from display units, adds each one to the matching stored extent,
    ''' and derives Length, Height and Width. For example, with ConvFactor 1000, SW_XMax 0.1 and
    ''' PlusX 5, the result is FXMax 0.105.
    ''' </summary>
    Public Sub CalculaDimensoesFinais(ByVal PlusX As Double, ByVal MinusX As Double, ByVal PlusY As Double, ByVal MinusY As Double, ByVal PlusZ As Double, ByVal MinusZ As Double) 'Calcula as Coordenadas e o Comprimento, Largura e Altura Final

        Me.XPlus = PlusX / Me.ConvFactor
        Me.XMinus = MinusX / Me.ConvFactor
        Me.YPlus = PlusY / Me.ConvFactor
        Me.YMinus = MinusY / Me.ConvFactor
        Me.ZPlus = PlusZ / Me.ConvFactor
        Me.ZMinus = MinusZ / Me.ConvFactor

        ' A negative MinusX widens the box on the minimum side, because it is added here, not
        ' subtracted.
        Me.FXMax = SW_XMax + Me.XPlus
        Me.FXMin = SW_XMin + Me.XMinus
        Me.FYMax = SW_YMax + Me.YPlus
        Me.FYMin = SW_YMin + Me.YMinus
        Me.FZMax = SW_ZMax + Me.ZPlus
        Me.FZMin = SW_ZMin + Me.ZMinus

        Me.Length = GetValorF(Me.FXMax, Me.FXMin)
        Me.Height = GetValorF(Me.FYMax, Me.FYMin)
        Me.Width = GetValorF(Me.FZMax, Me.FZMin)
    End Sub

    ''' <summary>
    ''' Resizes the box to the given totals in display units. The X and Y differences are split
    ''' evenly between both sides, so the box stays centred. The Z difference goes entirely onto
    ''' FZMax. For example, Length 0.1 with TotX 120 and ConvFactor 1000 gives Difx 0.01 on each
    ''' side, and the new Length is 0.12.
    ''' </summary>
    Public Sub ForcaDimensoesFinais(ByVal TotX As Double, ByVal TotY As Double, ByVal TotZ As Double)
        Dim Difx As Double = ((TotX / ConvFactor) - Me.Length) / 2
        Dim DifY As Double = ((TotY / ConvFactor) - Me.Height) / 2

        Me.FXMax = Me.FXMax + Difx
        Me.FXMin = Me.FXMin - Difx
        Me.FYMax = Me.FYMax + DifY
        Me.FYMin = Me.FYMin - DifY

        Me.FZMax = Me.FZMax + ((TotZ / ConvFactor) - Me.Width)

        ' Sizes are recomputed from the moved bounds, not set directly, so GetValorF's sign rules
        ' still apply.
        Me.Length = GetValorF(Me.FXMax, Me.FXMin)
        Me.Height = GetValorF(Me.FYMax, Me.FYMin)
        Me.Width = GetValorF(Me.FZMax, Me.FZMin)
    End Sub

    ''' <summary>
    ''' Finds the named feature and deletes it through the selection. When no such feature exists,
    ''' nothing happens.
    ''' </summary>
    Public Sub DeleteFeature(ByVal Name As String)
        Dim myFeature As SolidWorks.Interop.sldworks.Feature
        myFeature = SWFunctions.ModelDoc_GetFeatureByName(Doc, Name, False, Nothing, "")
        If Not myFeature Is Nothing Then
            ' Passing False replaces any earlier selection, so DeleteSelection removes only this
            ' feature.
            myFeature.Select(False)
            Doc.DeleteSelection(False)
        End If
    End Sub

    'Funções de Criação de Objetos
    Public Sub New(ByVal PartDocument As SolidWorks.Interop.sldworks.ModelDoc2, ByRef Parentfeature As SolidWorks.Interop.sldworks.Feature, ByRef CS As SolidWorks.Interop.sldworks.Feature, ByVal DeleteIfExists As Boolean)
        ' Part refers to the same object as Doc viewed as a PartDoc. That cast requires a part
        ' document.
        Me.Doc = PartDocument
        Me.Part = Me.Doc
        Me.ConvFactor = SWFunctions.GetConvFactor(Doc)
        Me.Folder = Parentfeature
        ' Deletes the index-1 features from an earlier run before GetNum searches for a free
        ' index. This lets a rebuild reuse suffix 1 when no higher-numbered blocks exist.
        If DeleteIfExists Then
            Dim StockSizeCustomInfoName As String = "BaseOffset"
            Dim Value As String = SWFunctions.GetCustomInformation(Me.Doc, "", StockSizeCustomInfoName, "")

            Me.DeleteFeature("Max_Stock_Block1")
            Value = SWFunctions.GetCustomInformation(Me.Doc, "", StockSizeCustomInfoName, "")

            Me.DeleteFeature("Stock_Box_Ext1")
            Me.DeleteFeature("Stock_Box_Sketch1")
            Me.DeleteFeature("Stock_Box_Plane1")
        End If
        ' Must run after the deletions, so that a removed Max_Stock_Block1 makes index 1 free
        ' again.
        GetNum()
        ' A null coordinate system leaves CSFeatData as Nothing, and DrawBox passes it to
        ' ConvertPoint as it is.
        If CS Is Nothing Then
            Me.CSFeatData = Nothing
        Else
            Me.CSFeatData = CS.GetDefinition
        End If
    End Sub

    ''' <summary>
    ''' Probes Max_Stock_Block1, Max_Stock_Block2 and so on by trying to select each sketch. It
    ''' stops at the first name that cannot be selected: with blocks 1 and 2 present, Num ends at 3.
    ''' </summary>
    Private Sub GetNum()
        Num = 1
        Dim blnFnd As Boolean = True
        Do While blnFnd
            blnFnd = Doc.Extension.SelectByID2("Max_Stock_Block" & Num, "SKETCH", 0, 0, 0, False, 0, Nothing, 0)
            If blnFnd Then Num = Num + 1
        Loop
    End Sub

    ''' <summary>
    ''' Needs DrawBox to have run, because the plane and the rectangle both come from the box
    ''' corners SkPoint(0) to SkPoint(2), which all lie on the FZMax face. It returns True on every
    ''' path, including when the rectangle or the extrusion was not created.
    ''' </summary>
    Public Function CreateSolidCubicForBB() As Boolean
        'cria plano base
        Me.CriaPlanoBase()
        'inseri sketch in plane created
        Dim swSketchMgr As SolidWorks.Interop.sldworks.SketchManager = Doc.SketchManager
        ' The plane left selected by CriaPlanoBase decides where this sketch is opened.
        swSketchMgr.InsertSketch(True)
        Doc.ClearSelection2(True)

        Dim P0X As Double
        Dim P0Y As Double
        Dim P0Z As Double
        ' Each corner is taken through SWFunctions.ConvertPointRfP against the new plane before it
        ' is used as a sketch coordinate. The same conversion is done for all three corners.
        SWFunctions.ConvertPointRfP(Me.Plane, Me.SkPoint(0).X, Me.SkPoint(0).Y, Me.SkPoint(0).Z, P0X, P0Y, P0Z, False)

        Dim P1X As Double
        Dim P1Y As Double
        Dim P1Z As Double
        SWFunctions.ConvertPointRfP(Me.Plane, Me.SkPoint(1).X, Me.SkPoint(1).Y, Me.SkPoint(1).Z, P1X, P1Y, P1Z, False)

        Dim p2X As Double
        Dim p2Y As Double
        Dim p2Z As Double
        SWFunctions.ConvertPointRfP(Me.Plane, Me.SkPoint(2).X, Me.SkPoint(2).Y, Me.SkPoint(2).Z, p2X, p2Y, p2Z, False)

        'creates rectangule
        Dim myPoint As SolidWorks.Interop.sldworks.SketchPoint
        myPoint = swSketchMgr.CreatePoint(P0X, P0Y, P0Z)
        Dim myPoint1 As SolidWorks.Interop.sldworks.SketchPoint
        myPoint1 = swSketchMgr.CreatePoint(P1X, P1Y, P1Z)
        Dim myPoint2 As SolidWorks.Interop.sldworks.SketchPoint
        myPoint2 = swSketchMgr.CreatePoint(p2X, p2Y, p2Z)

        ' The three corners are fixed before the rectangle is drawn through them.
        Doc.ClearSelection2(True)
        myPoint.Select(False)
        myPoint1.Select(True)
        myPoint2.Select(True)
        Doc.SketchAddConstraints("sgFIXED")

        Dim swFeat As SolidWorks.Interop.sldworks.Feature
        ' With three points given, the fourth corner follows from them, so the rectangle matches
        ' the box's face.
        Dim retObj As Object = swSketchMgr.Create3PointCornerRectangle(P0X, P0Y, P0Z, P1X, P1Y, P1Z, p2X, p2Y, p2Z)
        If Not retObj Is Nothing Then
            swFeat = swSketchMgr.ActiveSketch
            If Not swFeat Is Nothing Then
                ' The active sketch is renamed with the shared suffix so that the constructor's
                ' DeleteFeature calls can find it next time.
                swFeat.Name = "Stock_Box_Sketch" & Me.Num
                SWFunctions.ModelDoc_AddFeatureToFolder(Me.Doc, swFeat, Me.Folder)
                ' The sketch is extruded to Me.Width, which is the box's Z size.
                swFeat = Me.Doc.FeatureManager.FeatureExtrusion2(TRUE, TRUE, TRUE, 0, 0, Me.Width, 0.0#, FALSE, FALSE, FALSE, FALSE, 1.74532925199433E-02, 1.74532925199433E-02, FALSE, FALSE, FALSE, FALSE, FALSE, TRUE, TRUE, 0, 0.0#, FALSE)

                If Not swFeat Is Nothing Then
                    ' Renames the selected extrusion to Stock_Box_Ext plus Num before giving it
                    ' the material from Geral.GetMaterialDef and filing it.
                    Me.Part.SelectedFeatureProperties(0, 0, 0, 0, 0, 0, 0, 1, 0, "Stock_Box_Ext" & Me.Num)
                    swFeat.SetMaterialPropertyValues(Geral.GetMaterialDef())
                    SWFunctions.ModelDoc_AddFeatureToFolder(Me.Doc, swFeat, Me.Folder)
                    Return True
                End If
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Draws the final box as a 3D sketch. It holds 27 points and 12 edge lines, and DrawBox stores
    ''' them in SkPoint and SkSeg for later steps. Coordinates go through SWFunctions.ConvertPoint
    ''' with CSFeatData, so a coordinate system from the constructor affects where they land.
    ''' </summary>
    Public Sub DrawBox() 'Desenha o Bouding Box
        Doc.Insert3DSketch2(True)
        ' Entities are added straight to the database with display switched off while the sketch
        ' is built. Both settings are put back after the last line.
        Doc.SketchManager.AddToDB = True
        Doc.SetDisplayWhenAdded(False)
        Dim HalfX As Double = Me.Length / 2
        Dim HalfY As Double = Me.Height / 2
        Dim HalfZ As Double = Me.Width / 2

        ' Scratch coordinates, one row per point (0 to 26) and one column each for X, Y and Z.
        Dim TempPoint(26, 2) As Double

        'Cubo
        'Parte inferior
        SWFunctions.ConvertPoint(Me.CSFeatData, FXMin, FYMin, FZMax, TempPoint(0, 0), TempPoint(0, 1), TempPoint(0, 2), True)
        SWFunctions.ConvertPoint(Me.CSFeatData, FXMax, FYMin, FZMax, TempPoint(1, 0), TempPoint(1, 1), TempPoint(1, 2), True)
        SWFunctions.ConvertPoint(Me.CSFeatData, FXMax, FYMax, FZMax, TempPoint(2, 0), TempPoint(2, 1), TempPoint(2, 2), True)
        SWFunctions.ConvertPoint(Me.CSFeatData, FXMin, FYMax, FZMax, TempPoint(3, 0), TempPoint(3, 1), TempPoint(3, 2), True)

        'Parte Superior
        SWFunctions.ConvertPoint(Me.CSFeatData, FXMin, FYMin, FZMin, TempPoint(4, 0), TempPoint(4, 1), TempPoint(4, 2), True)
        SWFunctions.ConvertPoint(Me.CSFeatData, FXMax, FYMin, FZMin, TempPoint(5, 0), TempPoint(5, 1), TempPoint(5, 2), True)
        SWFunctions.ConvertPoint(Me.CSFeatData, FXMax, FYMax, FZMin, TempPoint(6, 0), TempPoint(6, 1), TempPoint(6, 2), True)
        SWFunctions.ConvertPoint(Me.CSFeatData, FXMin, FYMax, FZMin, TempPoint(7, 0), TempPoint(7, 1), TempPoint(7, 2), True)

        ' Indices 0 to 3 are the corners at FZMax and 4 to 7 the corners at FZMin. CriaPlanoBase
        ' relies on 0, 1 and 2 being corners of one face.
        Me.SkPoint(0) = Doc.CreatePoint2(TempPoint(0, 0), TempPoint(0, 1), TempPoint(0, 2))
        Me.SkPoint(1) = Doc.CreatePoint2(TempPoint(1, 0), TempPoint(1, 1), TempPoint(1, 2))
        Me.SkPoint(2) = Doc.CreatePoint2(TempPoint(2, 0), TempPoint(2, 1), TempPoint(2, 2))
        Me.SkPoint(3) = Doc.CreatePoint2(TempPoint(3, 0), TempPoint(3, 1), TempPoint(3, 2))
        Me.SkPoint(4) = Doc.CreatePoint2(TempPoint(4, 0), TempPoint(4, 1), TempPoint(4, 2))
        Me.SkPoint(5) = Doc.CreatePoint2(TempPoint(5, 0), TempPoint(5, 1), TempPoint(5, 2))
        Me.SkPoint(6) = Doc.CreatePoint2(TempPoint(6, 0), TempPoint(6, 1), TempPoint(6, 2))
        Me.SkPoint(7) = Doc.CreatePoint2(TempPoint(7, 0), TempPoint(7, 1), TempPoint(7, 2))

        'Create Origin Points
        SWFunctions.ConvertPoint(Me.CSFeatData, HalfX + FXMin, HalfY + FYMin, HalfZ + FZMin, TempPoint(8, 0), TempPoint(8, 1), TempPoint(8, 2), True) 'Center
        SWFunctions.ConvertPoint(Me.CSFeatData, HalfX + FXMin, HalfY + FYMin, (HalfZ + FZMin) + HalfZ, TempPoint(9, 0), TempPoint(9, 1), TempPoint(9, 2), True) 'XL
        SWFunctions.ConvertPoint(Me.CSFeatData, HalfX + FXMin, HalfY + FYMin, (HalfZ + FZMin) - HalfZ, TempPoint(10, 0), TempPoint(10, 1), TempPoint(10, 2), True) 'XL
        SWFunctions.ConvertPoint(Me.CSFeatData, (HalfX + FXMin) - HalfX, HalfY + FYMin, HalfZ + FZMin, TempPoint(11, 0), TempPoint(11, 1), TempPoint(11, 2), True) 'XL
        SWFunctions.ConvertPoint(Me.CSFeatData, (HalfX + FXMin) + HalfX, HalfY + FYMin, HalfZ + FZMin, TempPoint(12, 0), TempPoint(12, 1), TempPoint(12, 2), True) 'XL
        SWFunctions.ConvertPoint(Me.CSFeatData, HalfX + FXMin, (HalfY + FYMin) - HalfY, HalfZ + FZMin, TempPoint(13, 0), TempPoint(13, 1), TempPoint(13, 2), True) 'XL
        SWFunctions.ConvertPoint(Me.CSFeatData, HalfX + FXMin, (HalfY + FYMin) + HalfY, HalfZ + FZMin, TempPoint(14, 0), TempPoint(14, 1), TempPoint(14, 2), True) 'XL

        Me.SkPoint(8) = Doc.CreatePoint2(TempPoint(8, 0), TempPoint(8, 1), TempPoint(8, 2))
        Me.SkPoint(9) = Doc.CreatePoint2(TempPoint(9, 0), TempPoint(9, 1), TempPoint(9, 2))
        Me.SkPoint(10) = Doc.CreatePoint2(TempPoint(10, 0), TempPoint(10, 1), TempPoint(10, 2))
        Me.SkPoint(11) = Doc.CreatePoint2(TempPoint(11, 0), TempPoint(11, 1), TempPoint(11, 2))
        Me.SkPoint(12) = Doc.CreatePoint2(TempPoint(12, 0), TempPoint(12, 1), TempPoint(12, 2))
        Me.SkPoint(13) = Doc.CreatePoint2(TempPoint(13, 0), TempPoint(13, 1), TempPoint(13, 2))
        Me.SkPoint(14) = Doc.CreatePoint2(TempPoint(14, 0), TempPoint(14, 1), TempPoint(14, 2))

        'Cria pontos do cilindro inscrito
        SWFunctions.ConvertPoint(Me.CSFeatData, FXMax - ((FXMax - FXMin) / 2), FYMin, FZMax, TempPoint(15, 0), TempPoint(15, 1), TempPoint(15, 2), True)
        SWFunctions.ConvertPoint(Me.CSFeatData, FXMax - ((FXMax - FXMin) / 2), FYMax, FZMax, TempPoint(16, 0), TempPoint(16, 1), TempPoint(16, 2), True)
        SWFunctions.ConvertPoint(Me.CSFeatData, FXMin, FYMax - ((FYMax - FYMin) / 2), FZMax, TempPoint(17, 0), TempPoint(17, 1), TempPoint(17, 2), True)
        SWFunctions.ConvertPoint(Me.CSFeatData, FXMax, FYMax - ((FYMax - FYMin) / 2), FZMax, TempPoint(18, 0), TempPoint(18, 1), TempPoint(18, 2), True)
        SWFunctions.ConvertPoint(Me.CSFeatData, FXMin, FYMin, FZMax - ((FZMax - FZMin) / 2), TempPoint(19, 0), TempPoint(19, 1), TempPoint(19, 2), True)
        SWFunctions.ConvertPoint(Me.CSFeatData, FXMax, FYMin, FZMax - ((FZMax - FZMin) / 2), TempPoint(20, 0), TempPoint(20, 1), TempPoint(20, 2), True)
        SWFunctions.ConvertPoint(Me.CSFeatData, FXMin, FYMax, FZMax - ((FZMax - FZMin) / 2), TempPoint(21, 0), TempPoint(21, 1), TempPoint(21, 2), True)
        SWFunctions.ConvertPoint(Me.CSFeatData, FXMax, FYMax, FZMax - ((FZMax - FZMin) / 2), TempPoint(22, 0), TempPoint(22, 1), TempPoint(22, 2), True)
        SWFunctions.ConvertPoint(Me.CSFeatData, FXMax - ((FXMax - FXMin) / 2), FYMin, FZMin, TempPoint(23, 0), TempPoint(23, 1), TempPoint(23, 2), True)
        SWFunctions.ConvertPoint(Me.CSFeatData, FXMax - ((FXMax - FXMin) / 2), FYMax, FZMin, TempPoint(24, 0), TempPoint(24, 1), TempPoint(24, 2), True)
        SWFunctions.ConvertPoint(Me.CSFeatData, FXMin, FYMax - ((FYMax - FYMin) / 2), FZMin, TempPoint(25, 0), TempPoint(25, 1), TempPoint(25, 2), True)
        SWFunctions.ConvertPoint(Me.CSFeatData, FXMax, FYMax - ((FYMax - FYMin) / 2), FZMin, TempPoint(26, 0), TempPoint(26, 1), TempPoint(26, 2), True)

        Me.SkPoint(15) = Doc.CreatePoint2(TempPoint(15, 0), TempPoint(15, 1), TempPoint(15, 2))
        Me.SkPoint(16) = Doc.CreatePoint2(TempPoint(16, 0), TempPoint(16, 1), TempPoint(16, 2))
        Me.SkPoint(17) = Doc.CreatePoint2(TempPoint(17, 0), TempPoint(17, 1), TempPoint(17, 2))
        Me.SkPoint(18) = Doc.CreatePoint2(TempPoint(18, 0), TempPoint(18, 1), TempPoint(18, 2))
        Me.SkPoint(19) = Doc.CreatePoint2(TempPoint(19, 0), TempPoint(19, 1), TempPoint(19, 2))
        Me.SkPoint(20) = Doc.CreatePoint2(TempPoint(20, 0), TempPoint(20, 1), TempPoint(20, 2))
        Me.SkPoint(21) = Doc.CreatePoint2(TempPoint(21, 0), TempPoint(21, 1), TempPoint(21, 2))
        Me.SkPoint(22) = Doc.CreatePoint2(TempPoint(22, 0), TempPoint(22, 1), TempPoint(22, 2))
        Me.SkPoint(23) = Doc.CreatePoint2(TempPoint(23, 0), TempPoint(23, 1), TempPoint(23, 2))
        Me.SkPoint(24) = Doc.CreatePoint2(TempPoint(24, 0), TempPoint(24, 1), TempPoint(24, 2))
        Me.SkPoint(25) = Doc.CreatePoint2(TempPoint(25, 0), TempPoint(25, 1), TempPoint(25, 2))
        Me.SkPoint(26) = Doc.CreatePoint2(TempPoint(26, 0), TempPoint(26, 1), TempPoint(26, 2))

        'Guardando Segmentos na base
        Me.SkSeg(0) = Doc.SketchManager.CreateLine(Me.SkPoint(0).X, Me.SkPoint(0).Y, Me.SkPoint(0).Z, Me.SkPoint(1).X, Me.SkPoint(1).Y, Me.SkPoint(1).Z)
        Me.SkSeg(1) = Doc.SketchManager.CreateLine(Me.SkPoint(1).X, Me.SkPoint(1).Y, Me.SkPoint(1).Z, Me.SkPoint(2).X, Me.SkPoint(2).Y, Me.SkPoint(2).Z)
        Me.SkSeg(2) = Doc.SketchManager.CreateLine(Me.SkPoint(2).X, Me.SkPoint(2).Y, Me.SkPoint(2).Z, Me.SkPoint(3).X, Me.SkPoint(3).Y, Me.SkPoint(3).Z)
        Me.SkSeg(3) = Doc.SketchManager.CreateLine(Me.SkPoint(3).X, Me.SkPoint(3).Y, Me.SkPoint(3).Z, Me.SkPoint(0).X, Me.SkPoint(0).Y, Me.SkPoint(0).Z)

        'Guardando Segmentos na tampa do cubo
        Me.SkSeg(4) = Doc.SketchManager.CreateLine(Me.SkPoint(0).X, Me.SkPoint(0).Y, Me.SkPoint(0).Z, Me.SkPoint(4).X, Me.SkPoint(4).Y, Me.SkPoint(4).Z)
        Me.SkSeg(5) = Doc.SketchManager.CreateLine(Me.SkPoint(1).X, Me.SkPoint(1).Y, Me.SkPoint(1).Z, Me.SkPoint(5).X, Me.SkPoint(5).Y, Me.SkPoint(5).Z)
        Me.SkSeg(6) = Doc.SketchManager.CreateLine(Me.SkPoint(2).X, Me.SkPoint(2).Y, Me.SkPoint(2).Z, Me.SkPoint(6).X, Me.SkPoint(6).Y, Me.SkPoint(6).Z)
        Me.SkSeg(7) = Doc.SketchManager.CreateLine(Me.SkPoint(3).X, Me.SkPoint(3).Y, Me.SkPoint(3).Z, Me.SkPoint(7).X, Me.SkPoint(7).Y, Me.SkPoint(7).Z)

        Me.SkSeg(8) = Doc.SketchManager.CreateLine(Me.SkPoint(4).X, Me.SkPoint(4).Y, Me.SkPoint(4).Z, Me.SkPoint(5).X, Me.SkPoint(5).Y, Me.SkPoint(5).Z)
        Me.SkSeg(9) = Doc.SketchManager.CreateLine(Me.SkPoint(5).X, Me.SkPoint(5).Y, Me.SkPoint(5).Z, Me.SkPoint(6).X, Me.SkPoint(6).Y, Me.SkPoint(6).Z)
        Me.SkSeg(10) = Doc.SketchManager.CreateLine(Me.SkPoint(6).X, Me.SkPoint(6).Y, Me.SkPoint(6).Z, Me.SkPoint(7).X, Me.SkPoint(7).Y, Me.SkPoint(7).Z)
        Me.SkSeg(11) = Doc.SketchManager.CreateLine(Me.SkPoint(7).X, Me.SkPoint(7).Y, Me.SkPoint(7).Z, Me.SkPoint(4).X, Me.SkPoint(4).Y, Me.SkPoint(4).Z)
        Doc.SetDisplayWhenAdded(True)
        Doc.SketchManager.AddToDB = False
        ' The sketch is captured while still active, because closing it on the next call leaves no
        ' active sketch.
        Dim swFeature As SolidWorks.Interop.sldworks.Feature = Doc.SketchManager.ActiveSketch
        Doc.Insert3DSketch2(True)
        ' Reselects the closed sketch by name so that the colour, style and rename calls apply to
        ' it.
        Doc.Extension.SelectByID2(swFeature.Name, "SKETCH", 0, 0, 0, False, 0, Nothing, 0)
        Doc.SetLineColor(&HFF0000)
        Doc.SetLineStyle("STITCH")
        Doc.SetLineWidth(0)
        ' The sketch gets the name Max_Stock_Block plus Num, which GetNum probes for and which the
        ' constructor deletes for suffix 1.
        Doc.SelectedFeatureProperties(0, 0, 0, 0, 0, 0, 0, True, False, "Max_Stock_Block" & Num)
        swFeature = SWFunctions.ModelDoc_GetFeatureByName(Doc, "Max_Stock_Block" & Num, False, Nothing, "")
        If Not swFeature Is Nothing Then
            SWFunctions.ModelDoc_AddFeatureToFolder(Doc, swFeature, Folder)
        End If
    End Sub

    ''' <summary>
    ''' Picks the cylinder's cross-section from the two box sizes across the axis (Direction 0 for
    ''' X, 1 for Y, 2 for Z), and the length from the size along it. The diameter is the larger
    ''' cross size plus DiamPlus. For example, a cross-section of 0.04 by 0.03 with DiamPlus 2 and
    ''' ConvFactor 1000 gives Diameter 0.042.
    ''' </summary>
    Private Sub CalculaDimensoesCilindro(ByVal Direction As Integer, ByVal DiamPlus As Double, ByVal CZmin As Double, ByVal CZmax As Double)
        Dim tmpDimx As Double
        Dim tmpDimy As Double
        Dim tmpLenght As Double
        ' Any Direction other than 0, 1 or 2 leaves all three sizes at zero, so Diameter becomes
        ' just DiamPlus / ConvFactor.
        Select Case Direction
            Case 0
                tmpDimx = FZMax - FZMin
                tmpDimy = FYMax - FYMin
                tmpLenght = Me.Length
            Case 1
                tmpDimx = FXMax - FXMin
                tmpDimy = FZMax - FZMin
                tmpLenght = Me.Height
            Case 2
                tmpDimx = FXMax - FXMin
                tmpDimy = FYMax - FYMin
                tmpLenght = Me.Width
        End Select
        If tmpDimx > tmpDimy Then
            Diameter = tmpDimx
        Else
            Diameter = tmpDimy
        End If
        Me.Diameter = Me.Diameter + (DiamPlus / ConvFactor)
        Dim tmpR As Double = Diameter
        ' Weight is pi times the radius squared times the length times Density, using the box
        ' length along the axis before end allowances.
        Me.Weight = Math.PI * (tmpR / 2) * (tmpR / 2) * tmpLenght * (Me.Density)

        CZmin = CZmin / ConvFactor
        CZmax = CZmax / ConvFactor
        ' FinalDiameter becomes the extrusion depth in CreateSolidCilinder: the box length plus
        ' both end allowances after conversion.
        Me.FinalDiameter = tmpLenght + (CZmin) + (CZmax)
    End Sub

    ''' <summary>
    ''' Places ten points on the two end faces of a box along the first axis. Indices 0 to 3 are the
    ''' middles of the face edges, and 4 is the face centre. Indices 5 to 9 repeat this on the V1Max
    ''' face.
    ''' </summary>
    Private Sub CalcCilinderPoints(ByVal V1Max As Double, ByVal V1Min As Double, ByVal V2Max As Double, ByVal V2Min As Double, ByVal V3Max As Double, ByVal V3Min As Double)
        Dim HalfV2 As Double = V2Max - ((V2Max - V2Min) / 2)
        Dim HalfV3 As Double = V3Max - ((V3Max - V3Min) / 2)
        Me.SkPoint(0) = Doc.CreatePoint2(V1Min, HalfV2, V3Min)
        Me.SkPoint(1) = Doc.CreatePoint2(V1Min, HalfV2, V3Max)
        Me.SkPoint(2) = Doc.CreatePoint2(V1Min, V2Max, HalfV3)
        Me.SkPoint(3) = Doc.CreatePoint2(V1Min, V2Min, HalfV3)
        Me.SkPoint(4) = Doc.CreatePoint2(V1Min, HalfV2, HalfV3)
        Me.SkPoint(5) = Doc.CreatePoint2(V1Max, HalfV2, V3Min)
        Me.SkPoint(6) = Doc.CreatePoint2(V1Max, HalfV2, V3Max)
        Me.SkPoint(7) = Doc.CreatePoint2(V1Max, V2Max, HalfV3)
        Me.SkPoint(8) = Doc.CreatePoint2(V1Max, V2Min, HalfV3)
        Me.SkPoint(9) = Doc.CreatePoint2(V1Max, HalfV2, HalfV3)
    End Sub

    ''' <summary>
    ''' Draws the cylinder's guide points in a 3D sketch and then builds the solid. With no
    ''' selection, the cross-section comes from the box bounds. With a selection, the cross-section
    ''' is centred on the measured position of the selection.
    ''' </summary>
    Public Sub DrawBoxCylinder(ByVal Direction As Integer, ByVal CZmin As Double, ByVal CZmax As Double, ByVal DiamPlus As Double) 'Desenha um cilindro dentro do Bouding Box
        CalculaDimensoesCilindro(Direction, DiamPlus, CZmin, CZmax)
        Doc.Insert3DSketch2(True)
        Doc.SketchManager.AddToDB = True
        Doc.SetDisplayWhenAdded(False)

        Dim RelEntY As Double = FYMax
        Dim RelSalY As Double = FYMin
        Dim RelEntZ As Double = FZMax
        Dim RelSalZ As Double = FZMin
        Dim RelEntX As Double = FXMax
        Dim RelSalX As Double = FXMin

        Dim HalfX As Double, HalfY As Double, HalfZ As Double

        ' Only the first selected object is checked. The measure then runs on the current
        ' selection, and the selection is cleared before any sketch points are made.
        If Doc.SelectionManager.GetSelectedObjectCount > 0 AndAlso Not Doc.SelectionManager.GetSelectedObject(1) Is Nothing Then
            Dim tmpMeasure As SolidWorks.Interop.sldworks.Measure = Doc.Extension.CreateMeasure
            tmpMeasure.Calculate(Nothing)
            Doc.ClearSelection2(True)
            ' HalfX, HalfY and HalfZ are the offsets from the box centre to the measured point.
            ' The bounds below are set to the centre plus that offset, plus or minus half the
            ' diameter.
            HalfX = tmpMeasure.X - (FXMax - ((FXMax - FXMin) / 2))
            HalfY = tmpMeasure.Y - (FYMax - ((FYMax - FYMin) / 2))
            HalfZ = tmpMeasure.Z - (FZMax - ((FZMax - FZMin) / 2))

            RelEntX = FXMax - ((FXMax - FXMin) / 2) + (Me.Diameter / 2) + HalfX
            RelSalX = FXMax - ((FXMax - FXMin) / 2) - (Me.Diameter / 2) + HalfX
            RelEntZ = FZMax - ((FZMax - FZMin) / 2) - (Me.Diameter / 2) + HalfZ
            RelSalZ = FZMax - ((FZMax - FZMin) / 2) + (Me.Diameter / 2) + HalfZ

            RelEntY = FYMax - ((FYMax - FYMin) / 2) - (Me.Diameter / 2) + HalfY
            RelSalY = FYMax - ((FYMax - FYMin) / 2) + (Me.Diameter / 2) + HalfY
        End If

        ' The axis coordinates are always replaced by the box bounds extended by CylZPlus and
        ' CylZMinus, so a measured offset moves only the cross-section. Each case places four rim
        ' points and a centre (index 4) on one end and the same five (5 to 9) on the other.
        Select Case Direction
            Case 0
                RelEntX = FXMax + Me.CylZPlus
                RelSalX = FXMin - Me.CylZMinus

                ' The midpoint expression RelSal - (RelSal - RelEnt) / 2 gives the centre
                ' whichever of the two bounds is larger.
                Me.SkPoint(0) = Doc.CreatePoint2(RelSalX, RelSalY - ((RelSalY - RelEntY) / 2), RelEntZ)
                Me.SkPoint(1) = Doc.CreatePoint2(RelSalX, RelSalY - ((RelSalY - RelEntY) / 2), RelSalZ)
                Me.SkPoint(2) = Doc.CreatePoint2(RelSalX, RelSalY, RelSalZ - ((RelSalZ - RelEntZ) / 2))
                Me.SkPoint(3) = Doc.CreatePoint2(RelSalX, RelEntY, RelSalZ - ((RelSalZ - RelEntZ) / 2))
                Me.SkPoint(4) = Doc.CreatePoint2(RelSalX, RelSalY - ((RelSalY - RelEntY) / 2), RelSalZ - ((RelSalZ - RelEntZ) / 2))

                Me.SkPoint(5) = Doc.CreatePoint2(RelEntX, RelSalY - ((RelSalY - RelEntY) / 2), RelEntZ)
                Me.SkPoint(6) = Doc.CreatePoint2(RelEntX, RelSalY - ((RelSalY - RelEntY) / 2), RelSalZ)
                Me.SkPoint(7) = Doc.CreatePoint2(RelEntX, RelSalY, RelSalZ - ((RelSalZ - RelEntZ) / 2))
                Me.SkPoint(8) = Doc.CreatePoint2(RelEntX, RelEntY, RelSalZ - ((RelSalZ - RelEntZ) / 2))
                Me.SkPoint(9) = Doc.CreatePoint2(RelEntX, RelSalY - ((RelSalY - RelEntY) / 2), RelSalZ - ((RelSalZ - RelEntZ) / 2))
            Case 1
                RelSalY = FYMax + Me.CylZPlus
                RelEntY = FYMin - Me.CylZMinus

                Me.SkPoint(0) = Doc.CreatePoint2(RelEntX - ((RelEntX - RelSalX) / 2), RelEntY, RelEntZ)
                Me.SkPoint(1) = Doc.CreatePoint2(RelEntX - ((RelEntX - RelSalX) / 2), RelEntY, RelSalZ)
                Me.SkPoint(2) = Doc.CreatePoint2(RelEntX, RelEntY, RelSalZ - ((RelSalZ - RelEntZ) / 2))
                Me.SkPoint(3) = Doc.CreatePoint2(RelSalX, RelEntY, RelSalZ - ((RelSalZ - RelEntZ) / 2))
                Me.SkPoint(4) = Doc.CreatePoint2(RelEntX - ((RelEntX - RelSalX) / 2), RelEntY, RelSalZ - ((RelSalZ - RelEntZ) / 2))

                Me.SkPoint(5) = Doc.CreatePoint2(RelEntX - ((RelEntX - RelSalX) / 2), RelSalY, RelEntZ)
                Me.SkPoint(6) = Doc.CreatePoint2(RelEntX - ((RelEntX - RelSalX) / 2), RelSalY, RelSalZ)
                Me.SkPoint(7) = Doc.CreatePoint2(RelEntX, RelSalY, RelSalZ - ((RelSalZ - RelEntZ) / 2))
                Me.SkPoint(8) = Doc.CreatePoint2(RelSalX, RelSalY, RelSalZ - ((RelSalZ - RelEntZ) / 2))
                Me.SkPoint(9) = Doc.CreatePoint2(RelEntX - ((RelEntX - RelSalX) / 2), RelSalY, RelSalZ - ((RelSalZ - RelEntZ) / 2))
            Case 2
                RelSalZ = FZMax + Me.CylZPlus
                RelEntZ = FZMin - Me.CylZMinus

                Me.SkPoint(0) = Doc.CreatePoint2(RelEntX - ((RelEntX - RelSalX) / 2), RelEntY, RelEntZ)
                Me.SkPoint(1) = Doc.CreatePoint2(RelEntX - ((RelEntX - RelSalX) / 2), RelSalY, RelEntZ)
                Me.SkPoint(2) = Doc.CreatePoint2(RelEntX, RelSalY - ((RelSalY - RelEntY) / 2), RelEntZ)
                Me.SkPoint(3) = Doc.CreatePoint2(RelSalX, RelSalY - ((RelSalY - RelEntY) / 2), RelEntZ)
                Me.SkPoint(4) = Doc.CreatePoint2(RelEntX - ((RelEntX - RelSalX) / 2), RelSalY - ((RelSalY - RelEntY) / 2), RelEntZ)

                Me.SkPoint(5) = Doc.CreatePoint2(RelEntX - ((RelEntX - RelSalX) / 2), RelSalY, RelSalZ)
                Me.SkPoint(6) = Doc.CreatePoint2(RelEntX - ((RelEntX - RelSalX) / 2), RelEntY, RelSalZ)
                Me.SkPoint(7) = Doc.CreatePoint2(RelEntX, RelSalY - ((RelSalY - RelEntY) / 2), RelSalZ)
                Me.SkPoint(8) = Doc.CreatePoint2(RelSalX, RelSalY - ((RelSalY - RelEntY) / 2), RelSalZ)
                Me.SkPoint(9) = Doc.CreatePoint2(RelEntX - ((RelEntX - RelSalX) / 2), RelSalY - ((RelSalY - RelEntY) / 2), RelSalZ)
        End Select
        ' CreateSolidCilinder closes the 3D sketch left open here, so it must run before any other
        ' sketch is started.
        CreateSolidCilinder(Direction)
    End Sub

    ''' <summary>
    ''' Closes and names the guide sketch. It then opens a plane through the end points SkPoint(0)
    ''' to SkPoint(2), draws a circle of radius Diameter / 2 there, and extrudes it to the depth
    ''' FinalDiameter.
    ''' </summary>
    Private Sub CreateSolidCilinder(ByVal Direction As Integer)
        Doc.SetDisplayWhenAdded(True)
        Doc.SketchManager.AddToDB = False
        Doc.Insert3DSketch2(True)
        ' The guide sketch gets the same Max_Stock_Block name that DrawBox uses, so only one of
        ' the two shapes is expected per suffix.
        Doc.SelectedFeatureProperties(0, 0, 0, 0, 0, 0, 0, True, False, "Max_Stock_Block" & Num)
        Dim swFeature As SolidWorks.Interop.sldworks.Feature
        swFeature = Me.Doc.SketchManager.ActiveSketch
        SWFunctions.ModelDoc_AddFeatureToFolder(Doc, swFeature, Folder)

        'cria plano base
        Me.CriaPlanoBase()
        'inseri sketch in plane created
        Me.Doc.SketchManager.InsertSketch(True)
        ' The circle is centred on the end-face centre SkPoint(4), which lies in the plane because
        ' the plane passes through points on that same end.
        Dim CirSeg As SolidWorks.Interop.sldworks.SketchSegment = Me.Doc.SketchManager.CreateCircleByRadius(Me.SkPoint(4).X, Me.SkPoint(4).Y, Me.SkPoint(4).Z, Me.Diameter / 2)
        swFeature = Me.Doc.SketchManager.ActiveSketch
        swFeature.Name = "Stock_Box_Sketch" & Me.Num
        SWFunctions.ModelDoc_AddFeatureToFolder(Me.Doc, swFeature, Me.Folder)
        ' Existing relations are cleared. The circle's first sketch point and SkPoint(4) are then
        ' made coincident, which ties the circle to the guide sketch.
        Me.Part.SketchConstraintsDelAll()
        CirSeg.GetSketch.GetSketchPoints2(0).Select(False)
        Me.Part.SketchConstraintsDelAll()
        Me.SkPoint(4).Select(True)
        Me.Doc.SketchAddConstraints("sgCOINCIDENT")
        ' Directions 0 and 1 use the same extrusion. Direction 2 passes False as the third
        ' argument instead of True. For any other Direction no extrusion is made, and the later
        ' calls act on the sketch feature.
        If Direction = 0 Then
            swFeature = Me.Doc.FeatureManager.FeatureExtrusion2(True, False, True, 0, 0, Me.FinalDiameter, 0.681, False, False, False, False, 1.74532925199433E-02, 1.74532925199433E-02, False, False, False, False, False, True, True, 0, 0.0#, False)
        End If
        If Direction = 1 Then
            swFeature = Me.Doc.FeatureManager.FeatureExtrusion2(True, False, True, 0, 0, Me.FinalDiameter, 0.681, False, False, False, False, 1.74532925199433E-02, 1.74532925199433E-02, False, False, False, False, False, True, True, 0, 0.0#, False)
        End If
        If Direction = 2 Then
            swFeature = Me.Doc.FeatureManager.FeatureExtrusion2(True, False, False, 0, 0, Me.FinalDiameter, 0.681, False, False, False, False, 1.74532925199433E-02, 1.74532925199433E-02, False, False, False, False, False, True, True, 0, 0.0#, False)
        End If
        ' The extrusion is renamed to Stock_Box_Ext plus Num and given the material from
        ' Geral.GetMaterialDef. Unlike the box path, it is not moved into the folder here.
        Me.Part.SelectedFeatureProperties(0, 0, 0, 0, 0, 0, 0, 1, 0, "Stock_Box_Ext" & Me.Num)
        swFeature.SetMaterialPropertyValues(Geral.GetMaterialDef())
    End Sub

    ''' <summary>
    ''' Needs SkPoint(0) to SkPoint(2) to exist. The plane is named Stock_Box_Plane plus Num and
    ''' filed under the folder.
    ''' </summary>
    Private Sub CriaPlanoBase()
        Doc.ClearSelection2(True)
        Me.SkPoint(0).Select(True)
        Me.SkPoint(1).Select(True)
        Me.SkPoint(2).Select(True)
        Me.Plane = Me.Doc.CreatePlaneThru3Points3(True)
        Me.Plane.Name = "Stock_Box_Plane" & Me.Num
        SWFunctions.ModelDoc_AddFeatureToFolder(Me.Doc, Me.Plane, Me.Folder)
        Doc.ClearSelection2(True)
        ' Leaves only the new plane selected, so that the InsertSketch call that follows opens its
        ' sketch on this plane.
        Me.Plane.Select(False)
    End Sub

    ''' <summary>
    ''' Deletes each property first and then adds it again, so the values are replaced and not
    ''' appended. The sizes are written as stored, without ConvFactor, unlike in
    ''' getDimensionAsString.
    ''' </summary>
    Public Sub SetCustomProperties()
        DelCustomProp("StockSize")
        DelCustomProp("Max-X")
        DelCustomProp("Max-Y")
        DelCustomProp("Max-Z")
        DelCustomProp("GrossWeight")
        DelCustomProp("RealWeight")

        AddCustomProp("StockSize", Me.Length & " x " & Me.Height & " x " & Me.Width)
        ' The Double sizes are turned into text by implicit conversion to the String parameter.
        AddCustomProp("Max-X", Me.Length)
        AddCustomProp("Max-Y", Me.Height)
        AddCustomProp("Max-Z", Me.Width)

        ' Values below 1 are written in grams, rounded to four decimals: 0.75 is written "750 g", and
        ' 0 also takes this branch.
        If Me.Weight >= 1 Then
            AddCustomProp("GrossWeight", CStr(SWFunctions.FormatNumber(Me.Weight)) & " Kg")
        Else
            AddCustomProp("GrossWeight", CStr(SWFunctions.FormatNumber(Me.Weight * 1000)) & " g")
        End If

        ' Mass is not set anywhere in this class, so RealWeight shows whatever value it was given
        ' from outside.
        If Me.Mass >= 1 Then
            AddCustomProp("RealWeight", CStr(SWFunctions.FormatNumber(Me.Mass)) & " Kg")
        Else
            AddCustomProp("RealWeight", CStr(SWFunctions.FormatNumber(Me.Mass * 1000)) & " g")
        End If
    End Sub

#End Region

End Class
