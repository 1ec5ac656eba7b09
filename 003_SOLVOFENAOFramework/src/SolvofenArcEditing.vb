' Creates features from a geometry collection inside an edit session and copies editable attribute
' values from one feature to another. CreateFeatures needs the editor passed to the constructor to
' be in the editing state, and the feature class's workspace to already be inside an edit
' operation. It never starts, stops or aborts that operation, so the caller owns it and decides
' whether to keep or discard what was stored. The two shared TransferFeatureValues overloads do
' not use the editor and copy values by field index.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem

''' <summary>Contains methods for editing features.</summary>
''' 
Public NotInheritable Class SolvofenArcEditing

    ''' <summary>
    ''' Read by CreateFeatures for the edit state and the map spatial reference; when it is Nothing,
    ''' CreateFeatures returns Nothing.
    ''' </summary>
    Private _editor As ESRI.ArcGIS.Editor.IEditor3 = Nothing

    ''' Constructor''''''''''''''''''''''''''''''
    Public Sub New(ByVal editor As ESRI.ArcGIS.Editor.IEditor3)
        _editor = editor
    End Sub

    '''<summary>Creates a feature. If geometry Z is mismatched, function will force M or Z.</summary>
    '''<param name="featureClass">An IFeatureClass.</param>
    '''<param name="geometries">An IGeometryCollection.</param>
    '''<returns>An ISet of Created Features.</returns>
    ''' 
    Public Function CreateFeatures(ByVal featureClass As IFeatureClass, ByVal geometries As IGeometryCollection) As ISet

        Dim returnSet As ISet = Nothing
        ' A missing editor, or one not in the editing state, gives Nothing rather than an empty
        ' set, so callers must test for Nothing.
        If _editor Is Nothing Then Return returnSet

        If _editor.EditState <> ESRI.ArcGIS.Editor.esriEditState.esriStateEditing Then Return Nothing

        ' Z awareness of every new shape follows the geometry definition returned by
        ' SolvofenGeometry.CheckZGeometryDef; when that returns Nothing, each shape is set not Z
        ' aware.
        Dim geomDef As IGeometryDef = SolvofenGeometry.CheckZGeometryDef(featureClass)
        Dim zAware As Boolean = False
        If Not geomDef Is Nothing Then zAware = geomDef.HasZ

        Dim dataset As IDataset = featureClass
        Dim wkEdit As IWorkspaceEdit2 = dataset.Workspace
        ' Returns Nothing unless the caller has already begun an edit operation on this workspace.
        If wkEdit.IsInEditOperation = False Then Return Nothing

        Dim feature As IFeature = Nothing
        Dim newGeometry As IGeometry = Nothing
        Dim geometryZAware As IZAware = Nothing

        returnSet = New SetClass
        For i As Integer = 0 To (geometries.GeometryCount - 1)
            newGeometry = geometries.Geometry(i)
            ' A geometry whose type differs from the class shape type is skipped without error, so
            ' the set can hold fewer features than the input count, or none at all.
            If newGeometry.GeometryType = featureClass.ShapeType Then
                With newGeometry
                    ' Each shape takes the map's spatial reference and is snapped to it before it
                    ' is stored.
                    .SpatialReference = _editor.Map.SpatialReference
                    .SnapToSpatialReference()
                End With
                geometryZAware = newGeometry
                geometryZAware.ZAware = zAware

                ' If creating or storing any feature fails, the set built so far is emptied and
                ' the exception is passed on; features stored earlier in the loop are not removed
                ' here.
                Try
                    feature = featureClass.CreateFeature
                    feature.Shape = geometryZAware
                    feature.Store()
                Catch ex As Exception
                    returnSet.RemoveAll()
                    returnSet = Nothing
                    Throw ex
                End Try

                returnSet.Add(feature)
            End If
        Next i

        Return returnSet

    End Function

    '''<param name="sourceFeature">An IFeature from the source.</param>
    '''<param name="targetFeature">An IFeature from the target.</param>
    ''' 
    Public Shared Sub TransferFeatureValues(ByVal sourceFeature As ESRI.ArcGIS.Geodatabase.IFeature, _
                                            ByRef targetFeature As ESRI.ArcGIS.Geodatabase.IFeature)
        'Transfers all the attributes from one feature to another.

        If sourceFeature.Class Is targetFeature.Class = False Then Return

        ' Returns above without copying when the two features belong to different classes, which
        ' also keeps the field order the same on both sides for the copy by index. Non-editable
        ' fields, the object ID and the shape are left as they are on the target. Example: with
        ' fields OBJECTID, SHAPE and NAME, only NAME is copied.
        Dim sourceFields As ESRI.ArcGIS.Geodatabase.IFields2 = sourceFeature.Fields
        Dim sourceField As ESRI.ArcGIS.Geodatabase.IField2 = Nothing

        For iFieldCopy As Integer = 0 To sourceFields.FieldCount - 1
            sourceField = sourceFields.Field(iFieldCopy)
            If sourceField.Editable Then
                If sourceField.Type <> esriFieldType.esriFieldTypeOID And _
                   sourceField.Type <> esriFieldType.esriFieldTypeGeometry Then

                    targetFeature.Value(iFieldCopy) = sourceFeature.Value(iFieldCopy)

                End If
            End If
        Next iFieldCopy

        sourceField = Nothing
        sourceFields = Nothing

    End Sub
    '''<param name="sourceFeature">An IFeature from the source.</param>
    '''<param name="targetFeature">An IFeatureBuffer from the target.</param>
    Public Shared Sub TransferFeatureValues(ByVal sourceFeature As ESRI.ArcGIS.Geodatabase.IFeature, _
                                            ByRef targetFeature As ESRI.ArcGIS.Geodatabase.IFeatureBuffer)
        'Transfers all the attributes from one feature to another.

        Dim sourceFields As ESRI.ArcGIS.Geodatabase.IFields2 = sourceFeature.Fields
        ' Unlike the IFeature overload, no class check is made, so the buffer's fields must line
        ' up index for index with the source's. A buffer from another class gets each value
        ' written to whichever field has the same index.
        Dim sourceField As ESRI.ArcGIS.Geodatabase.IField2 = Nothing

        For iFieldCopy As Integer = 0 To sourceFields.FieldCount - 1
            sourceField = sourceFields.Field(iFieldCopy)
            If sourceField.Editable Then
                If sourceField.Type <> esriFieldType.esriFieldTypeOID And _
                   sourceField.Type <> esriFieldType.esriFieldTypeGeometry Then

                    targetFeature.Value(iFieldCopy) = sourceFeature.Value(iFieldCopy)

                End If
            End If
        Next iFieldCopy

        sourceField = Nothing
        sourceFields = Nothing

    End Sub

End Class
