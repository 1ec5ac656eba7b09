Namespace Net

    ''' <summary>
    ''' Display names, descriptions and versions of the products, for captions, messages and about
    ''' dialogs.
    ''' </summary>
    Public NotInheritable Class SolvofenProductInformation

        ''' <summary>
        ''' The constructor is private and every member is Shared, so code outside the class calls
        ''' the functions on the type and never makes an instance.
        ''' </summary>
        Private Sub New()
        End Sub

#Region "Public Methods"

        ''' <summary>
        ''' The product's display name, as used in captions and messages.
        ''' </summary>
        Public Shared Function GetProductName(productCode As SolvofenProductCode) As String
            ' Each listed code maps to a fixed display name. A code that has no case here leaves
            ' the Select without returning and reaches the fallback below.
            Select Case productCode
                Case SolvofenProductCode.FARMS : Return "FARMS"
                Case SolvofenProductCode.ParcelBuilder : Return "Parcel Builder"
                Case SolvofenProductCode.Common_Farms_Report_Viewer : Return "FARMS Report Viewer"
                Case SolvofenProductCode.MDM : Return "MDM"
                Case SolvofenProductCode.ESRI_GIS : Return "GIS"
                Case SolvofenProductCode.CbmTools : Return "CBM Tools"
                Case SolvofenProductCode.CbmAdmin : Return "CBM Admin"
                Case SolvofenProductCode.EditingTools : Return "Editing Tools"
                Case SolvofenProductCode.UtilityTools : Return "Utility Tools"
                Case SolvofenProductCode.WorkflowTools : Return "Workflow Tools"
                Case SolvofenProductCode.MappingSuite : Return "Mapping Suite"
                Case SolvofenProductCode.MappingTools : Return "Mapping Tools"
                Case SolvofenProductCode.AnnotationTools : Return "Annotation Tools"
                Case SolvofenProductCode.CartographyTools : Return "Cartography Tools"
                Case SolvofenProductCode.MapPageTools : Return "Map Page Tools"
                Case SolvofenProductCode.LegacyAnnotationTools : Return "Legacy Annotation Tools"
                Case SolvofenProductCode.LegacyEditingTools : Return "Legacy Editing Tools"
            End Select
            ' This fallback returns the enum member's own name, so an unlisted member still gets a
            ' readable caption. A numeric value with no member comes out as its digits, for
            ' example "42".
            Return productCode.ToString
        End Function

        ''' <summary>
        ''' A sentence saying what the product does.
        ''' </summary>
        Public Shared Function GetProductDescription(productCode As SolvofenProductCode) As String
            ' The cases are the same product codes as in GetProductName, each mapped to a single
            ' sentence of description text.
            Select Case productCode
                Case SolvofenProductCode.FARMS : Return "Overlays parcels with soils and land use to assess farmland for taxation."
                Case SolvofenProductCode.ParcelBuilder : Return "Builds and maintains the parcel fabric and its parcel numbers."
                Case SolvofenProductCode.Common_Farms_Report_Viewer : Return "Shows the farmland assessment reports of a parcel or date range."
                Case SolvofenProductCode.MDM : Return "Manages the shared data of the products."
                Case SolvofenProductCode.ESRI_GIS : Return "The geographic information system the products extend."
                Case SolvofenProductCode.CbmTools : Return "Tools for maintaining the cadastral base map."
                Case SolvofenProductCode.CbmAdmin : Return "Administration of the cadastral base map."
                Case SolvofenProductCode.EditingTools : Return "Tools for editing features."
                Case SolvofenProductCode.UtilityTools : Return "General utility tools for map data."
                Case SolvofenProductCode.WorkflowTools : Return "Tools for managing editing workflows."
                Case SolvofenProductCode.MappingSuite : Return "The suite of mapping, annotation, cartography and map page tools."
                Case SolvofenProductCode.MappingTools : Return "Tools for making maps."
                Case SolvofenProductCode.AnnotationTools : Return "Tools for placing and editing annotation."
                Case SolvofenProductCode.CartographyTools : Return "Tools for cartographic finishing of maps."
                Case SolvofenProductCode.MapPageTools : Return "Tools for laying out map pages."
                Case SolvofenProductCode.LegacyAnnotationTools : Return "The earlier annotation tools."
                Case SolvofenProductCode.LegacyEditingTools : Return "The earlier editing tools."
            End Select
            ' Unlisted codes get an empty string rather than their member name, so callers must be
            ' ready to show or skip a blank description.
            Return ""
        End Function

        ''' <summary>
        ''' The version of this library, which the products share, in the requested format.
        ''' </summary>
        Public Shared Function GetDisplayVersion(productCode As SolvofenProductCode, format As SolvofenVersionDisplayFormats) As String
            ' The version is read from the assembly that holds this class, not from the product's
            ' own assembly. Every product code therefore gets the same number, and productCode
            ' changes only the name part of the text.
            Dim version As Version = GetType(SolvofenProductInformation).Assembly.GetName().Version
            Dim versionNumber As String = String.Concat(version.Major, ".", version.Minor, ".", version.Build)
            ' Only one format value has its own case here. Every other format falls through and
            ' returns the bare number.
            Select Case format
                Case SolvofenVersionDisplayFormats.ProductName_VersionText_VersionNumber
                    ' For FARMS with version 2.3.15 this gives "FARMS Version 2.3.15". The name
                    ' comes from GetProductName, so an unlisted code uses its member name.
                    Return String.Concat(GetProductName(productCode), " Version ", versionNumber)
            End Select
            ' This is the result for any format other than the one handled above, for example
            ' "2.3.15" on its own.
            Return versionNumber
        End Function

#End Region

    End Class

End Namespace
