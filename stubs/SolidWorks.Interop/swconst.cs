// Stand-in for the CAD system's constants interop (SolidWorks.Interop.swconst): only the enums
// and members this project calls. The numbers are this stand-in's own.
namespace SolidWorks.Interop.swconst
{
    public enum swDocumentTypes_e { swDocNONE = 0, swDocPART = 1, swDocASSEMBLY = 2, swDocDRAWING = 3, swDocSDM = 4 }

    public enum swComponentSuppressionState_e { swComponentSuppressed = 0, swComponentLightweight = 1, swComponentFullyResolved = 2, swComponentResolved = 3, swComponentInternalIdMismatch = 5 }

    public enum swCustomInfoGetResult_e { swCustomInfoGetResult_CachedValue = 0, swCustomInfoGetResult_NotPresent = 1, swCustomInfoGetResult_ResolvedValue = 2 }

    public enum swInterfaceBrightnessTheme_e { swInterfaceBrightnessTheme_Light = 1, swInterfaceBrightnessTheme_Medium = 2, swInterfaceBrightnessTheme_Dark = 3 }

    public enum swUserPreferenceIntegerValue_e { swInterfaceBrightnessTheme = 1, swStepAP = 2, swDxfMultiSheetOption = 3 }

    public enum swVisibilityState_e { swVisibilityStateHide = 1, swVisibilityStateShown = 2 }

    // The executer's (016) enums.
    public enum swBOMConfigurationAnchorType_e { swBOMConfigurationAnchor_TopLeft = 1 }
    public enum swBodyType_e { swAllBodies = -1, swSolidBody = 0, swSheetBody = 1 }
    public enum swBomType_e { swBomType_TopLevelOnly = 1, swBomType_PartsOnly = 2, swBomType_Indented = 3 }
    public enum swConfigurationOptions2_e { swConfigOption_UseAlternateName = 2 }
    public enum swCustomInfoAddResult_e { swCustomInfoAddResult_AddSucceeded = 0, swCustomInfoAddResult_FailedGeneralFailure = 1, swCustomInfoAddResult_FailedMismatchExistingType = 2, swCustomInfoAddResult_FailedMismatchSpecificType = 3, swCustomInfoAddResult_MismatchEquivalentTypes = 4 }
    public enum swCustomInfoType_e { swCustomInfoUnknown = 0, swCustomInfoNumber = 3, swCustomInfoDouble = 5, swCustomInfoYesOrNo = 11, swCustomInfoText = 30, swCustomInfoDate = 64, swCustomInfoNumberUnknown = 65 }
    public enum swCustomPropertyAddOption_e { swCustomPropertyOnlyIfNew = 0, swCustomPropertyDeleteAndAdd = 1, swCustomPropertyReplaceValue = 2 }
    public enum swCustomPropAddOption_e { swCustomPropertyOnlyIfNew = 0, swCustomPropertyDeleteAndAdd = 1, swCustomPropertyReplaceValue = 2 }
    public enum swCutListType_e { swSolidBodyCutList = 1, swSheetmetalCutlist = 2, swWeldmentCutlist = 3, swGenericCutlist = 4 }
    public enum swDeleteSelectionOptions_e { swDelete_Absorbed = 1, swDelete_Children = 2 }
    public enum swDimensionParamType_e { swDimensionParamTypeDoubleLinear = 1, swDimensionParamTypeDoubleAngular = 2 }
    public enum swDimensionTextParts_e { swDimensionTextAll = 0, swDimensionTextPrefix = 1, swDimensionTextSuffix = 2, swDimensionTextCalloutAbove = 3, swDimensionTextCalloutBelow = 4 }
    public enum swDrawingViewTypes_e { swDrawingSheet = 1, swDrawingSectionView = 2, swDrawingDetailView = 3, swDrawingProjectedView = 4, swDrawingAuxiliaryView = 5, swDrawingStandardView = 6, swDrawingNamedView = 7, swDrawingRelativeView = 8 }
    public enum swDwgPaperSizes_e { }
    public enum swExportDataFileType_e { swExportPdfData = 1 }
    public enum swDxfMultisheet_e { swDxfActiveSheetOnly = 1 }
    public enum swExportDataSheetsToExport_e { swExportData_ExportCurrentSheet = 1, swExportData_ExportAllSheets = 2, swExportData_ExportSpecifiedSheets = 3 }
    public enum swExportToDWG_e { swExportToDWG_ExportSheetMetal = 1, swExportToDWG_ExportSelectedFacesOrLoops = 2 }
    public enum swFileSaveError_e { }
    public enum swFeatureSuppressionAction_e { swSuppressFeature = 0, swUnSuppressFeature = 1 }
    public enum swInConfigurationOpts_e { swThisConfiguration = 1, swAllConfiguration = 2, swSpecifyConfiguration = 3 }
    public enum swLengthUnit_e { swMM = 0, swCM = 1, swMETER = 2, swINCHES = 3, swFEET = 4, swFEETINCHES = 5, swANGSTROM = 6, swNANOMETER = 7, swMICRON = 8, swMIL = 9, swUIN = 10 }
    public enum swMateAlign_e { swMateAlignALIGNED = 0, swMateAlignANTI_ALIGNED = 1, swMateAlignCLOSEST = 2 }
    public enum swMateType_e { swMateCOORDINATE = 20 }
    public enum swMessageBoxBtn_e { swMbAbortRetryIgnore = 1, swMbOk = 2, swMbOkCancel = 3, swMbRetryCancel = 4, swMbYesNo = 5, swMbYesNoCancel = 6 }
    public enum swMessageBoxIcon_e { swMbWarning = 1, swMbInformation = 2, swMbQuestion = 3, swMbStop = 4 }
    public enum swMessageBoxResult_e { swMbHitAbort = 1, swMbHitIgnore = 2, swMbHitNo = 3, swMbHitOk = 4, swMbHitRetry = 5, swMbHitYes = 6, swMbHitCancel = 7 }
    public enum swMoveLocation_e { swMoveBefore = 1, swMoveAfter = 2, swMoveToFolder = 3 }
    public enum swNumberingType_e { }
    public enum swOpenDocOptions_e { swOpenDocOptions_Silent = 1, swOpenDocOptions_ReadOnly = 2 }
    public enum swRebuildOnActivation_e { swUserDecision = 0, swDontRebuildActiveDoc = 1, swRebuildActiveDoc = 2 }
    public enum swSaveAsOptions_e { swSaveAsOptions_Silent = 1, swSaveAsOptions_Copy = 2, swSaveAsOptions_SaveReferenced = 4 }
    public enum swSaveAsVersion_e { swSaveAsCurrentVersion = 0 }
    public enum swSelectType_e { swSelNOTHING = 0, swSelEDGES = 1, swSelFACES = 2, swSelVERTICES = 3, swSelDATUMPLANES = 4, swSelSKETCHES = 9, swSelSKETCHSEGS = 10, swSelSKETCHPOINTS = 11, swSelDRAWINGVIEWS = 12, swSelDIMENSIONS = 14, swSelNOTES = 15, swSelCOMPONENTS = 20, swSelBODYFEATURES = 22, swSelSHEETS = 50, swSelANNOTATIONTABLES = 98, swSelSOLIDBODIES = 76 }
    public enum swSheetMarginLocation_e { swSheetMarginTop = 0, swSheetMarginBottom = 1, swSheetMarginRight = 2, swSheetMarginLeft = 3 }
    public enum swSketchSegmentType_e { swSketchLINE = 0, swSketchARC = 1 }
    public enum swTableAnnotationType_e { swTableAnnotation_General = 0, swTableAnnotation_BillOfMaterials = 2 }
    public enum swTableItemInsertPosition_e { swTableItemInsertPosition_Before = 1, swTableItemInsertPosition_After = 2 }
    public enum swTextJustification_e { swTextJustificationLeft = 1, swTextJustificationCenter = 2, swTextJustificationRight = 3 }
    public enum swTolType_e { swTolNONE = 0 }
    public enum swUnitsMassPropMass_e { swUnitsMassPropMass_Milligrams = 1, swUnitsMassPropMass_Grams = 2, swUnitsMassPropMass_Kilograms = 3, swUnitsMassPropMass_Pounds = 4 }
    public enum swViewEntityType_e { swViewEntityType_Edge = 1, swViewEntityType_Vertex = 2, swViewEntityType_SilhouetteEdge = 3 }
    public enum swWzdHoleTypes_e { }
}
