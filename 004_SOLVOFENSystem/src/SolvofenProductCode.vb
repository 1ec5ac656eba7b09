''' <summary>
''' The products of the system. Names that stand for one product are one value: the alias members
''' follow the fullest name, so ToString of an alias gives the fullest name.
''' </summary>
Public Enum SolvofenProductCode
    ''' <summary>Also written Farms.</summary>
    FARMS = 1
    ParcelBuilder = 2
    PBA = ParcelBuilder
    SolvofenRSC = ParcelBuilder
    Common_Farms_Report_Viewer = 3
    solvofenFarmsReportViewer = Common_Farms_Report_Viewer
    MDM = 4
    ESRI_GIS = 5
    CbmTools = 6
    CbmAdmin = 7
    EditingTools = 8
    UtilityTools = 9
    WorkflowTools = 10
    MappingSuite = 11
    MappingTools = 12
    AnnotationTools = 13
    CartographyTools = 14
    MapPageTools = 15
    LegacyAnnotationTools = 16
    LegacyEditingTools = 17
End Enum

''' <summary>
''' The forms SolvofenProductInformation.GetDisplayVersion can give the version in.
''' </summary>
Public Enum SolvofenVersionDisplayFormats
    ''' <summary>The product name, the word Version and the version number, e.g. "FARMS Version 1.0.0".</summary>
    ProductName_VersionText_VersionNumber = 0
End Enum
