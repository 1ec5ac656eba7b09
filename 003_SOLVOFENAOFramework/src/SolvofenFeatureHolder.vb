''' <summary>
''' Pairs a feature layer with one of its features, both set only in the constructor and exposed
''' through read-only properties; neither is checked, so either may be Nothing.
''' </summary>
Public NotInheritable Class SolvofenFeatureHolder
    Private _featureLayer As ESRI.ArcGIS.Carto.IFeatureLayer2 = Nothing
    Private _feature As ESRI.ArcGIS.Geodatabase.IFeature = Nothing

    Public Sub New(ByVal inFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer2, ByVal inFeature As ESRI.ArcGIS.Geodatabase.IFeature)
        _featureLayer = inFeatureLayer
        _feature = inFeature
    End Sub

    Public ReadOnly Property FeatureLayer() As ESRI.ArcGIS.Carto.IFeatureLayer2
        Get
            Return _featureLayer
        End Get
    End Property
    Public ReadOnly Property Feature() As ESRI.ArcGIS.Geodatabase.IFeature
        Get
            Return _feature
        End Get
    End Property

End Class
