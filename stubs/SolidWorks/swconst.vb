' Stand-in for SolidWorks' constants (SolidWorks.Interop.swconst): only the values the add-in uses.
Namespace SolidWorks.Interop.swconst
    Public Enum swDocumentTypes_e
        swDocNONE = 0
        swDocPART = 1
        swDocASSEMBLY = 2
    End Enum

    Public Enum swOpenDocOptions_e
        swOpenDocOptions_Silent = 1
    End Enum

    Public Enum swCustomInfoType_e
        swCustomInfoText = 30
    End Enum

    Public Enum swComponentSuppressionState_e
        swComponentSuppressed = 0
        swComponentLightweight = 1
        swComponentFullyResolved = 2
    End Enum
End Namespace
