' Reports whether the focus map of an ArcMap application holds at least one valid feature layer of
' a given kind, for enabling commands and tools. Each function takes the map from the
' application's document and walks its layers, including those nested in group layers. It passes
' over invalid layers and layers that are not feature layers, and stops at the first match.
' Visibility is not checked, so hidden layers count. The polygon tests can optionally count
' annotation classes.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase

''' <summary>Contains enabling functions for commands, tools, etc.</summary>
''' 
Public NotInheritable Class SolvofenEnabling


    ''' Public Functions '''''''''''''''''''''''''''''''''''''''''

    '''<summary>Does the map layers contain annotation</summary>
    ''' 
    Public Shared Function HasAnnotationLayer(ByVal application As ESRI.ArcGIS.Framework.IApplication) As Boolean

        ' Stays False for an empty map or when no layer matches.
        Dim hasLayers As Boolean = False

        ' Assumes the application's document implements IMxDocument.
        Dim doc As ESRI.ArcGIS.ArcMapUI.IMxDocument = application.Document
        Dim map As IMap = doc.FocusMap

        If map.LayerCount = 0 Then
            Return hasLayers
        End If

        ' A Nothing UID with recursive set to True lists every layer in the map, descending into
        ' group layers.
        Dim enumLayer As IEnumLayer = map.Layers(Nothing, True)
        enumLayer.Reset()

        Dim featLayer As IFeatureLayer2 = Nothing
        Dim featClass As IFeatureClass = Nothing
        Dim layer As ILayer = enumLayer.Next

        Do Until layer Is Nothing
            ' Only valid feature layers are tested; raster layers and group layers themselves are
            ' passed over.
            If layer.Valid = True AndAlso TypeOf layer Is IFeatureLayer2 Then
                featLayer = layer
                featClass = featLayer.FeatureClass
                ' Matches on feature type rather than shape type, so any annotation feature class
                ' counts.
                If featClass.FeatureType = ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation Then
                    hasLayers = True
                    Exit Do
                End If
            End If
            layer = enumLayer.Next
        Loop

        ' Clearing these references does not change the result.
        layer = Nothing
        featClass = Nothing
        featLayer = Nothing
        enumLayer = Nothing
        map = Nothing
        doc = Nothing

        Return hasLayers

    End Function

    '''<summary>Does the map layers contain points</summary>
    ''' 
    Public Shared Function HasPointLayer(ByVal application As ESRI.ArcGIS.Framework.IApplication) As Boolean

        ' Stays False for an empty map or when no point layer is found.
        Dim hasLayers As Boolean = False

        Dim doc As ESRI.ArcGIS.ArcMapUI.IMxDocument = application.Document
        Dim map As IMap = doc.FocusMap

        If map.LayerCount = 0 Then
            Return hasLayers
        End If

        Dim enumLayer As IEnumLayer = map.Layers(Nothing, True)
        enumLayer.Reset()

        Dim featLayer As IFeatureLayer2 = Nothing
        Dim featClass As IFeatureClass = Nothing
        Dim layer As ILayer = enumLayer.Next

        Do Until layer Is Nothing
            If layer.Valid = True AndAlso TypeOf layer Is IFeatureLayer2 Then
                featLayer = layer
                featClass = featLayer.FeatureClass
                ' Only the single point shape type matches; a multipoint layer does not make this
                ' return True.
                If featClass.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint Then
                    hasLayers = True
                    Exit Do
                End If

            End If
            layer = enumLayer.Next
        Loop

        layer = Nothing
        featClass = Nothing
        featLayer = Nothing
        enumLayer = Nothing
        map = Nothing
        doc = Nothing

        Return hasLayers

    End Function

    '''<summary>Does the map layers contain polygons</summary>
    ''' 
    Public Shared Function HasPolygonLayer(ByVal application As ESRI.ArcGIS.Framework.IApplication, Optional ByVal includeAnnoFeatures As Boolean = False) As Boolean

        ' Stays False for an empty map or when no qualifying polygon layer is found.
        Dim hasLayers As Boolean = False

        Dim doc As ESRI.ArcGIS.ArcMapUI.IMxDocument = application.Document
        Dim map As IMap = doc.FocusMap

        If map.LayerCount = 0 Then
            Return hasLayers
        End If

        Dim enumLayer As IEnumLayer = map.Layers(Nothing, True)
        enumLayer.Reset()

        Dim featLayer As IFeatureLayer2 = Nothing
        Dim featClass As IFeatureClass = Nothing
        Dim layer As ILayer = enumLayer.Next

        Do Until layer Is Nothing
            If layer.Valid = True AndAlso TypeOf layer Is IFeatureLayer2 Then
                featLayer = layer
                featClass = featLayer.FeatureClass
                If featClass.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon Then
                    ' With includeAnnoFeatures True, any polygon class matches. With False, a
                    ' polygon class that is annotation is skipped and the walk goes on, so a map
                    ' whose only polygon layers are annotation returns False.
                    If includeAnnoFeatures Then
                        hasLayers = True
                        Exit Do
                    Else
                        If featClass.FeatureType <> ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation Then
                            hasLayers = True
                            Exit Do
                        End If
                    End If
                End If
            End If
            layer = enumLayer.Next
        Loop

        layer = Nothing
        featClass = Nothing
        featLayer = Nothing
        enumLayer = Nothing
        map = Nothing
        doc = Nothing

        Return hasLayers

    End Function

    '''<summary>Does the map layers contain polylines</summary>
    ''' 
    Public Shared Function HasPolylineLayer(ByVal application As ESRI.ArcGIS.Framework.IApplication) As Boolean

        ' Stays False for an empty map or when no polyline layer is found.
        Dim hasLayers As Boolean = False

        Dim doc As ESRI.ArcGIS.ArcMapUI.IMxDocument = application.Document
        Dim map As IMap = doc.FocusMap

        If map.LayerCount = 0 Then
            Return hasLayers
        End If

        Dim enumLayer As IEnumLayer = map.Layers(Nothing, True)
        enumLayer.Reset()

        Dim featLayer As IFeatureLayer2 = Nothing
        Dim featClass As IFeatureClass = Nothing
        Dim layer As ILayer = enumLayer.Next

        Do Until layer Is Nothing
            If layer.Valid = True AndAlso TypeOf layer Is IFeatureLayer2 Then
                featLayer = layer
                featClass = featLayer.FeatureClass
                ' Polyline shape type only; polygon and annotation layers do not match.
                If featClass.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline Then
                    hasLayers = True
                    Exit Do
                End If

            End If
            layer = enumLayer.Next
        Loop

        layer = Nothing
        featClass = Nothing
        featLayer = Nothing
        enumLayer = Nothing
        map = Nothing
        doc = Nothing

        Return hasLayers

    End Function

    '''<summary>Does the map layers contain polygons or polylines</summary>
    ''' 
    Public Shared Function HasPolygonPolylineLayer(ByVal application As ESRI.ArcGIS.Framework.IApplication, Optional ByVal includeAnnoFeatures As Boolean = False) As Boolean

        ' Stays False for an empty map or when no layer of either kind qualifies.
        Dim hasLayers As Boolean = False

        Dim doc As ESRI.ArcGIS.ArcMapUI.IMxDocument = application.Document
        Dim map As IMap = doc.FocusMap

        If map.LayerCount = 0 Then
            Return hasLayers
        End If

        Dim enumLayer As IEnumLayer = map.Layers(Nothing, True)
        enumLayer.Reset()

        Dim featLayer As IFeatureLayer2 = Nothing
        Dim featClass As IFeatureClass = Nothing
        Dim layer As ILayer = enumLayer.Next

        Do Until layer Is Nothing
            If layer.Valid = True AndAlso TypeOf layer Is IFeatureLayer2 Then
                featLayer = layer
                featClass = featLayer.FeatureClass
                ' Polygons follow the same annotation rule as HasPolygonLayer, while polylines
                ' match with no annotation check. Example: a map with one annotation layer and one
                ' polyline layer returns True even with includeAnnoFeatures False, because the
                ' walk continues past the annotation layer to the polyline one.
                If featClass.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon Then
                    If includeAnnoFeatures Then
                        hasLayers = True
                        Exit Do
                    Else
                        If featClass.FeatureType <> ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation Then
                            hasLayers = True
                            Exit Do
                        End If
                    End If
                ElseIf featClass.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline Then
                    hasLayers = True
                    Exit Do
                End If
            End If
            layer = enumLayer.Next
        Loop

        layer = Nothing
        featClass = Nothing
        featLayer = Nothing
        enumLayer = Nothing
        map = Nothing
        doc = Nothing

        Return hasLayers

    End Function

End Class
