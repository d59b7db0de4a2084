// Stand-in for the CAD system's constants interop (SolidWorks.Interop.swconst): only the enums
// and members this project calls. The numbers are this stand-in's own.
namespace SolidWorks.Interop.swconst
{
    public enum swDocumentTypes_e { swDocNONE = 0, swDocPART = 1, swDocASSEMBLY = 2, swDocDRAWING = 3 }

    public enum swComponentSuppressionState_e { swComponentSuppressed = 0, swComponentLightweight = 1, swComponentFullyResolved = 2, swComponentResolved = 3 }

    public enum swCustomInfoGetResult_e { swCustomInfoGetResult_CachedValue = 0, swCustomInfoGetResult_NotPresent = 1, swCustomInfoGetResult_ResolvedValue = 2 }

    public enum swInterfaceBrightnessTheme_e { swInterfaceBrightnessTheme_Light = 1, swInterfaceBrightnessTheme_Medium = 2, swInterfaceBrightnessTheme_Dark = 3 }

    public enum swUserPreferenceIntegerValue_e { swInterfaceBrightnessTheme = 1 }

    public enum swVisibilityState_e { swVisibilityStateHide = 1, swVisibilityStateShown = 2 }
}
