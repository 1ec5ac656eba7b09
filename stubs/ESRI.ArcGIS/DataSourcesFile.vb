' Stands in for ArcGIS Desktop's ArcObjects (ESRI.ArcGIS.DataSourcesFile): the one interface the callers test for.

Namespace ESRI.ArcGIS.DataSourcesFile

    ''' <summary>A CAD drawing layer (none are made here; callers only test for it).</summary>
    Public Interface ICadDrawingLayers
    End Interface

End Namespace
