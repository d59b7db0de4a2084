' Shared module for a SolidWorks-driven program that holds global settings as strings, fixed
' feature and custom-information names, and helper routines that act on an open model through
' those names. HolderRedoMate rebuilds a coordinate mate inside the holder's move/copy body
' feature and then always hands over to RotateHolder. RotateHolder turns the holder body about the
' bounding-box coordinate system's third axis, pivoting at the holder coordinate system's origin.
' Both find their features only by the names in the constants region, so a document whose features
' carry other names is left unchanged. The module also has a character-shifting routine and a
' separator-tolerant number parser used on the string settings.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Module Geral

    Public DefOriginSW As String = "Origin"
    Public DefNameConventionSep As String = "_"

    Public regKey As Microsoft.Win32.RegistryKey
    Public ServerName As String
    Public ServerPort As String
    Public ComputerID As String
    Public LicenseID As String
    Public ConnectionString As String
    Public DefBaseDir As String
    Public DefEDMMacroTargetFolder As String
    Public ConnectToBD As String
    Public MacroLocalFolder As String

    ''' <summary>
    ''' Nine entries of a 3x3 matrix; GetMAtrix3x3 copies n11..n33 into L11..L33 one for one, so the
    ''' first digit is the row and the second the column.
    ''' </summary>
    Public Structure Matrix3
        Dim L11 As Double
        Dim L12 As Double
        Dim L13 As Double
        Dim L21 As Double
        Dim L22 As Double
        Dim L23 As Double
        Dim L31 As Double
        Dim L32 As Double
        Dim L33 As Double
    End Structure

    Public Function GetMAtrix3x3(ByVal n11 As Double, ByVal n12 As Double, ByVal n13 As Double, ByVal n21 As Double, ByVal n22 As Double, ByVal n23 As Double, ByVal n31 As Double, ByVal n32 As Double, ByVal n33 As Double) As Matrix3
        GetMAtrix3x3.L11 = n11
        GetMAtrix3x3.L12 = n12
        GetMAtrix3x3.L13 = n13
        GetMAtrix3x3.L21 = n21
        GetMAtrix3x3.L22 = n22
        GetMAtrix3x3.L23 = n23
        GetMAtrix3x3.L31 = n31
        GetMAtrix3x3.L32 = n32
        GetMAtrix3x3.L33 = n33
    End Function

    ''' <summary>
    ''' Shifts each character up by its one-based position. Empty input gives an empty string.
    ''' </summary>
    Public Function encripta(ByVal texto As String) As String
        Dim i As Integer
        Dim ban As Integer
        Dim car As String
        car = ""
        For i = 0 To texto.Length - 1
            ' For "ab", 'a' moves by 1 to 'b' and 'b' moves by 2 to 'd', giving "bd".
            ban = Asc(texto.Chars(i)) + i + 1
            car = car & Chr(ban)
        Next
        encripta = car
    End Function

    ''' <summary>
    ''' Returns s_hdd as it stands; s_mac has no effect on the result.
    ''' </summary>
    Public Function Gera_Chave(ByVal s_mac As String, ByVal s_hdd As String) As String
        Gera_Chave = s_hdd
    End Function

    ''' <summary>
    ''' Every field is a string, so numbers must be converted, for example with StringToDouble.
    ''' Being a structure, DrawingInfo is copied when assigned to a local, so edits to the copy do
    ''' not reach the shared value.
    ''' </summary>
    Public Structure EDMDrawingInformation
        Dim DrawingLocationTopX As String
        Dim DrawingLocationTopY As String
        Dim DrawingLocationBottomX As String
        Dim DrawingLocationBottomY As String
        Dim EDMPointsPerPage As String
        Dim EDMPointsStartY As String
        Dim EDMPointsIncrementY As String
        Dim EDMPoints_CodeX As String
        Dim EDMPoints_PointXX As String
        Dim EDMPoints_PointYX As String
        Dim EDMPoints_PointZX As String
        Dim EDMPoints_PointCX As String
        Dim ShowCotaOrigin As String
        Dim ShowCotaOriginLow As String
        Dim ShowCotaOriginTop As String
        Dim ShowCotaFlat As String
        Dim ShowCotaRef As String
        Dim ShowCotaOriginInProj As String
        Dim ShowNoteBox As String
    End Structure

    ''' <summary>
    ''' These defaults are kept as strings even when numeric; StringToDouble accepts either decimal
    ''' separator and falls back to 0.
    ''' </summary>
    Public DefBaseHeight As String
    Public DefBaseOffset As String
    Public DefRefHeight As String
    Public DefRefOffset As String
    Public DefMaterialID As String
    Public DefHolderID As String
    Public DefRefChanferQuad As String
    Public DefQtRough As String
    Public DefQtSemiF As String
    Public DefQtFinish As String
    Public DefGapRough As String
    Public DefGapSemiF As String
    Public DefGapFinish As String
    Public DefRefChanferDist As String
    Public ISIPartDocTemplate As String
    Public TemplateName As String
    Public FirstView As String

    Public EDMSaveParaSolid As String
    Public EDMSaveIges As String
    Public EDMSaveStep As String
    Public EDMSaveSTL As String
    Public EDMNeutralCS As String
    Public EDMstlCS As String
    Public EDMigesCS As String
    Public EDMSaveAs As String

    Public DrawingInfo As EDMDrawingInformation

    Public EDMDShow4Views As String
    Public EDMDNormalViewStyle As String
    Public EDMDIsoViewStyle As String
    Public EDMDSaveAsPDF As String
    Public EDMDiMoldHolderDirectory As String

    Public EDMTransformD As String

    Public CMM_CoordinateSystem As String

    ''' <summary>
    ''' A class rather than a structure, so items taken from a list are references and changing
    ''' Permission changes the stored item.
    ''' </summary>
    Public Class LicensedFeature
        Public sldView As String
        Public Permission As Boolean
    End Class

    ''' <summary>
    ''' The array literal builds a new ten-element array on each call, so a caller can change its
    ''' copy without affecting later calls.
    ''' </summary>
    Public Function GetMaterialDef() As Double()
        Return {0, 0, 0, 1, 1, 1, 0.31, 0.95, 0.0, 0.0}
    End Function

    Private DoWarning As Boolean = True
    Private LicensedFeatures As List(Of LicensedFeature) = New List(Of LicensedFeature)

#Region "Constants Comuns"
    ''' <summary>
    ''' The values are the stored custom-information names, and RotateHolder reads
    ''' FieldHolderRotation by its value. Changing a value stops data written under the old name
    ''' from being found.
    ''' </summary>
    Public Const FieldKind As String = "Kind"
    Public Const FieldPartName As String = "PartName"
    Public Const FieldCDimX As String = "BBDimensionX"
    Public Const FieldCDimY As String = "BBDimensionY"
    Public Const FieldCDimZ As String = "BBDimensionZ"
    Public Const FieldFDimX As String = "DimensionX"
    Public Const FieldFDimY As String = "DimensionY"
    Public Const FieldFDimZ As String = "DimensionZ"
    Public Const FieldQtAcab As String = "QtFinish"
    Public Const FieldQtSemiAcab As String = "QtSemiFinish"
    Public Const FieldQtDesb As String = "QtRough"
    Public Const FieldGapAcab As String = "GapFinish"
    Public Const FieldGapSemiAcab As String = "GapSemiFinish"
    Public Const FieldGapDesb As String = "GapRough"
    Public Const FieldBaseOffset As String = "BaseOffset"
    Public Const FieldBaseDimZ As String = "BaseDimZ"
    Public Const FieldRefOffset As String = "DefOffset"
    Public Const FieldRefDimZ As String = "DefDimZ"
    Public Const FieldMaterialCode As String = "MaterialCode"
    Public Const FieldMaterialID As String = "MaterialID"
    Public Const FieldBlankTemplateID As String = "BlankTemplateID"
    Public Const FieldBlankTemplateCode As String = "BlankTemplateCode"
    Public Const FieldHolderCode As String = "HolderCode"
    Public Const FieldHolderRotation As String = "HolderRot"
    Public Const FieldHolderID As String = "HolderID"
    Public Const FieldMestraZ As String = "MestraZ"
    Public Const FieldPartTypeID As String = "PartTypeID"
    Public Const FieldPartTypeCode As String = "PartTypeCode"
    Public Const FieldRoutineID As String = "RoutineID"
    Public Const FieldRoutineCode As String = "RoutineCode"

    ''' <summary>
    ''' These names are matched against feature, sketch and body names in the model. Renaming one
    ''' makes the lookups return Nothing, and the routines then skip their work.
    ''' </summary>
    Public Const EDM_PART_FOLDER As String = "ISI_Information"
    Public Const EDM_PART_CAM_CONFIG As String = "ISI_CAM_Config"
    Public Const EDM_PART_HOLDER_DELETE As String = "ISI_HOLDER_DELETE"
    Public Const EDM_PART_BBOX_CS_NAME As String = "ISI_BoundingBox_Origin"
    Public Const EDM_PART_ORIGIN_CS_NAME As String = "ISI_Origin"
    Public Const EDM_PART_HOLDER_CS_NAME As String = "ISI_Holder_Origin"
    Public Const EDM_PART_HOLDER_MATE As String = "ISI_HMATE"
    Public Const EDM_PART_HOLDER_ROT As String = "ISI_HROT"
    Public Const EDM_PART_MAXSTOCKBOX_SKETCH As String = "Max_Stock_Block1"
    Public Const EDM_PART_STOCKBOX_SKETCH As String = "Stock_Box_Sketch1"
    Public Const EDM_PART_STOCKBOX_EXTRUDE As String = "Stock_Box_Ext1"
    Public Const EDM_PART_STOCKBOX_PLANE As String = "Stock_Box_Plane1"
    Public Const EDM_HOLDER_BODY As String = "ISI_HOLDER"
    Public Const EDM_SKETCH_ORIENTATION As String = "ISI_ORIENTATION"


#End Region

    Public NomePesquisa As String
    Public ConfigPesquisa As String
    ''' <summary>
    ''' Re-creates the coordinate mate that ties the holder body to the holder coordinate system,
    ''' then applies HolderRot. m receives the new mate only when all three features are found.
    ''' </summary>
    Private Sub HolderRedoMate(ByRef MDoc As ModelDoc2, ByRef m As Mate2, IsEletrode As Boolean, ByRef HolderFeat As Feature, HolderRot As Double)
        Dim HMate As Feature = Nothing
        Dim HolderCS As Feature = ModelDoc_GetFeatureByName(MDoc, EDM_PART_HOLDER_CS_NAME, False, Nothing, "")
        ' The mate feature is searched for only when this derived holder feature exists, and that
        ' feature is passed to the lookup. Electrodes use the "_EL" mate and parts the "_P" mate.
        Dim HolderDel As Feature = ModelDoc_GetFeatureByName(MDoc, "CS-ISI_HOLDER", True, Nothing, "Derived")
        If Not HolderDel Is Nothing Then
            If IsEletrode Then
                HMate = ModelDoc_GetFeatureByName(MDoc, "ISI_HMATE_EL", False, HolderDel, "")
            Else
                HMate = ModelDoc_GetFeatureByName(MDoc, "ISI_HMATE_P", False, HolderDel, "")
            End If
        End If
        If (Not HolderCS Is Nothing) And (Not HolderDel Is Nothing) And (Not HMate Is Nothing) Then
            Dim HMateFD As MoveCopyBodyFeatureData = HMate.GetDefinition
            ' The first Select2 replaces the selection and the second appends to it. Both entities
            ' must be selected for AddMate, which is given Nothing as its entity list.
            HolderCS.Select2(False, 1)
            HolderDel.Select2(True, 1)
            Dim [error] As Integer
            m = HMateFD.AddMate(Nothing, swMateType_e.swMateCOORDINATE, swMateAlign_e.swMateAlignCLOSEST, 0, 0, [error])
            ' The mate added to HMateFD takes effect only after the definition is written back to
            ' the feature.
            HMate.ModifyDefinition(HMateFD, MDoc, Nothing)
            MDoc.ClearSelection2(True)
        End If

        ' Runs even when the mate could not be rebuilt, so the rotation is still refreshed.
        RotateHolder(MDoc, HolderRot, IsEletrode)

    End Sub
    Public Sub RotateHolder(MDoc As ModelDoc2, TargetAngle As Double, IsEletrode As Boolean)
        ' A passed 500000 takes the stored HolderRot value; it is checked before the sign flip,
        ' so the stored value is flipped for a part too.
        If TargetAngle = 500000 Then TargetAngle = GetCustomInformation(MDoc, "", FieldHolderRotation, "0")
        ' Electrodes and parts rotate in opposite senses: 90 stays 90 for an electrode and becomes
        ' -90 for a part.
        If Not IsEletrode Then TargetAngle = -TargetAngle
        Dim ErrorCode
        Dim bb As Feature = ModelDoc_GetFeatureByName(MDoc, EDM_PART_BBOX_CS_NAME, False, Nothing, "")
        Dim bbData As CoordinateSystemFeatureData
        Dim h As Feature
        Dim hData As CoordinateSystemFeatureData
        h = ModelDoc_GetFeatureByName(MDoc, EDM_PART_HOLDER_CS_NAME, False, Nothing, "")
        ' Without either coordinate system the routine leaves the model unchanged.
        If Not bb Is Nothing AndAlso Not h Is Nothing Then
            bbData = bb.GetDefinition
            hData = h.GetDefinition

            Dim hm As Feature
            Dim hmData As MoveCopyBodyFeatureData

            hm = ModelDoc_GetFeatureByName(MDoc, EDM_PART_HOLDER_ROT, False, Nothing, "")
            If Not hm Is Nothing Then
                hmData = hm.GetDefinition
                hmData.TransformType = 2

                Dim v(2) As Double
                ' Entries 6 to 8 of the transform array are the third row of its rotation part,
                ' the bounding box's third axis. Rounding to four places turns values such as
                ' 0.99999999 into 1.
                v(0) = Math.Round(bbData.Transform.ArrayData(6), 4)
                v(1) = Math.Round(bbData.Transform.ArrayData(7), 4)
                v(2) = Math.Round(bbData.Transform.ArrayData(8), 4)

                ' Worked example: a part at 90 degrees has TargetAngle -90, so R = -1.5708; with
                ' the axis (0, 0, 1), TransformZ = -1.5708 and TransformX = TransformY = 0.
                Dim R As Double = TargetAngle * (Math.PI / 180)
                hmData.TransformX = R * v(0)
                hmData.TransformY = R * v(1)
                hmData.TransformZ = R * v(2)

                ' The degree values are converted straight back, so the stored components stay
                ' equal to R times the axis.
                Dim RX As Double = hmData.TransformX * (180 / Math.PI)
                Dim RY As Double = hmData.TransformY * (180 / Math.PI)
                Dim RZ As Double = hmData.TransformZ * (180 / Math.PI)

                hmData.TransformX = RX * (Math.PI / 180)
                hmData.TransformY = RY * (Math.PI / 180)
                hmData.TransformZ = RZ * (Math.PI / 180)
                ' Entries 9 to 11 are the translation of the holder coordinate system, so the body
                ' pivots about that origin.
                hmData.RotationOriginX = hData.Transform.ArrayData(9)
                hmData.RotationOriginY = hData.Transform.ArrayData(10)
                hmData.RotationOriginZ = hData.Transform.ArrayData(11)
                hm.ModifyDefinition(hmData, MDoc, ErrorCode)
            End If

        End If
    End Sub
    Public Function GetSubStructure(ByVal FIleName As String) As String
        Return ""
    End Function
    ''' <summary>
    ''' Hides the stock-box sketches, preset and CMM point sketches, the stock-box plane, stock-box
    ''' extrude bodies and the three coordinate systems. The hiding is done through
    ''' ModelDoc_ShowHide* calls with a type tag for each kind.
    ''' </summary>
    Private Sub HideFeat(swModel As ModelDoc2)

        ModelDoc_ShowHideSketch(swModel, EDM_PART_MAXSTOCKBOX_SKETCH, "SKETCH", True)
        ModelDoc_ShowHideSketch(swModel, EDM_PART_STOCKBOX_SKETCH, "SKETCH", True)
        ModelDoc_ShowHideSketch(swModel, "ISI_PRESET_POINTS", "SKETCH", True)
        ModelDoc_ShowHideSketch(swModel, "ISI_CMM_POINTS", "SKETCH", True)
        ModelDoc_ShowHideCoordinateSystem(swModel, EDM_PART_STOCKBOX_PLANE, "PLANE", True)

        ' The cast requires a part document. -1 requests all body types, and the second argument
        ' limits the result to visible bodies.
        Dim bodies As Object = DirectCast(swModel, PartDoc).GetBodies2(-1, True)
        For b As Integer = 0 To UBound(bodies)
            Dim swBody As Body2 = CType(bodies(b), Body2)
            ' Any body whose name contains the extrude name is hidden, including names with
            ' prefixes or suffixes.
            If swBody.Name.Contains(EDM_PART_STOCKBOX_EXTRUDE) Then
                ModelDoc_ShowHideBody(swModel, swBody.Name, "SOLIDBODY", True)
            End If
        Next b

        ModelDoc_ShowHideCoordinateSystem(swModel, EDM_PART_BBOX_CS_NAME, "COORDSYS", True)
        ModelDoc_ShowHideCoordinateSystem(swModel, EDM_PART_ORIGIN_CS_NAME, "COORDSYS", True)
        ModelDoc_ShowHideCoordinateSystem(swModel, EDM_PART_HOLDER_CS_NAME, "COORDSYS", True)



    End Sub
    ''' <summary>
    ''' Parses a number written with either "." or ",", returning 0 for empty, Nothing or unparsable
    ''' input.
    ''' </summary>
    Public Function StringToDouble(ByVal Str As String) As Double

        Dim TempResult As Double = 0

        If Str <> "" And Not Str Is Nothing Then 'is not nothing
            ' A newly created NumberFormatInfo uses "." as its decimal separator, so the Else
            ' branch runs and commas become dots: "3,5" becomes "3.5" and gives 3.5.
            Dim LClNumFormat As New System.Globalization.NumberFormatInfo

            If LClNumFormat.NumberDecimalSeparator = "," Then
                Str = Replace(Str, ".", ",")
            Else
                Str = Replace(Str, ",", ".")
            End If

            ' NumberStyles.Any also allows signs, currency symbols and group separators. "1,234.5"
            ' becomes "1.234.5", fails to parse and yields 0.
            If Double.TryParse(Str.ToString, System.Globalization.NumberStyles.Any, LClNumFormat, TempResult) = False = True Then
                TempResult = 0
            End If
        End If
        Return TempResult
    End Function
End Module
