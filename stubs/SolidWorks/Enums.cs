// Stand-in for the SolidWorks API (the CAD host), written for this project.
// swconst: the enumerations the add-in names, numbered as the real API numbers them.
// Names the real API does not have (the add-in's own spellings) are marked below.
namespace SolidWorks.Interop.swconst
{
    public enum swChamferType_e
    {
        swChamferAngleDistance = 1,
        swChamferDistanceDistance = 2,
        swChamferEqualDistance = 16
    }

    public enum swDocumentTypes_e
    {
        swDocNONE = 0,
        swDocPART = 1,
        swDocDRAWING = 3,
        // Not in the real API: the add-in passes it to its own CoordinateSystem.DoNotShow.
        swDocSKETCH = 8
    }

    public enum swEndConditions_e
    {
        swEndCondBlind = 0,
        swEndCondThroughAll = 1,
        swEndCondThroughNext = 2
    }

    public enum swInConfigurationOpts_e
    {
        swThisConfiguration = 1,
        swAllConfiguration = 2
    }

    public enum swLengthUnit_e
    {
        swMM = 0,
        swMETER = 2,
        swINCHES = 3
    }

    // The add-in names no member; it only converts 1 to this type.
    public enum swManipulatorCursor_e
    {
    }

    public enum swManipulatorType_e
    {
        swTriadManipulator = 0
    }

    public enum swParamType_e
    {
        swParamTypeDouble = 0,
        swParamTypeString = 1,
        swParamTypeInteger = 2
    }

    // Not in the real API under this name: the add-in's filter list spelling; values as swSelectType_e.
    public enum swSelectFilters_e
    {
        swSelFACES = 2
    }

    public enum swSelectType_e
    {
        swSelNOTHING = 0,
        swSelEDGES = 1,
        swSelFACES = 2,
        swSelVERTICES = 3,
        swSelDATUMPLANES = 4,
        swSelATTRIBUTES = 8,
        swSelSKETCHES = 9,
        swSelSKETCHSEGS = 10,
        swSelSKETCHPOINTS = 11,
        swSelDRAWINGVIEWS = 12,
        swSelDIMENSIONS = 14,
        swSelNOTES = 15,
        swSelBODYFEATURES = 22,
        swSelARROWS = 49
    }

    public enum swSetValueInConfiguration_e
    {
        swSetValue_InThisConfiguration = 1,
        swSetValue_InAllConfigurations = 2
    }

    public enum swSetValueReturnStatus_e
    {
        swSetValue_Successful = 0,
        swSetValue_InvalidValue = 2
    }

    public enum swTempBodySelectOptions_e
    {
        swTempBodySelectOptionNone = 0
    }

    public enum swUserPreferenceToggle_e
    {
        swInputDimValOnCreate = 10,
        // Not in the real API: the add-in's spellings of "selection through transparency";
        // all four stand for the API's swDisplayEnableSelectionThroughTransparency.
        swDisplaySelectionThrough = 204,
        swEnableSelectThruTransparency = 204,
        swSketchSelectionThruTransparency = 204,
        swDetailingSelectionThruTransparency = 204
    }

    public enum swWindowState_e
    {
        swWindowMaximized = 1
    }
}
