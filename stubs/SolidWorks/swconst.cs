// Stand-in for the CAD host's constants API (SolidWorks.Interop.swconst): only the enum values the
// add-in names.
namespace SolidWorks.Interop.swconst
{
    public enum swDocumentTypes_e { swDocNONE = 0, swDocPART = 1, swDocASSEMBLY = 2, swDocDRAWING = 3 }

    public enum swFileLoadError_e { swGenericError = 1, swFileNotFoundError = 2, swFutureVersion = 8192, swFileWithSameTitleAlreadyOpen = 65536 }

    public enum swFileLoadWarning_e { }

    public enum swActivateDocError_e { swGenericActivateError = 1 }

    public enum swOpenDocOptions_e { swOpenDocOptions_Silent = 1 }

    public enum swSaveAsOptions_e { swSaveAsOptions_Silent = 1 }

    public enum swCustomInfoType_e { swCustomInfoText = 30 }

    public enum swSetValueInConfiguration_e { swSetValue_InAllConfigurations = 2, swSetValue_InSpecificConfigurations = 3 }

    public enum swUserUnitsType_e { swLengthUnit = 0, swAngleUnit = 1 }

    // What the selection manager reports for the things the stand-in lets one select.
    public enum swSelectType_e { swSelNOTHING = 0, swSelFACES = 2, swSelDIMENSIONS = 14, swSelCOMPONENTS = 20, swSelBODYFEATURES = 22 }
}
