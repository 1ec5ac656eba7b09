Imports ESRI.ArcGIS.Geodatabase
Imports SOLVOFEN.AO.Framework

Namespace AOGeodatabase

    ''' <summary>
    ''' A15 (SolvofenWorkspace) and the geodatabase side of A10 (SolvofenSchema) on a geodatabase file.
    ''' </summary>
    Public Class WorkspaceSchemaTests
        Inherits GeodatabaseTestData

        ''' <summary>
        ''' These tests use the GeodatabaseTestData file to check how SolvofenWorkspace looks up and
        ''' validates table names, and how SolvofenSchema copies subtypes and annotation class
        ''' schemas between classes. Export results are checked through a new workspace from Open(),
        ''' so they must have been written to the file rather than only held in the opened objects.
        ''' The refusal cases check that nothing is created: a Nothing result and an absent name.
        ''' </summary>
        <Fact>
        Public Sub NameExistsFindsTablesAtTopLevelAndInsideFeatureDatasets()
            ' The quotes let the stored table name carry the owner prefix "gis.".
            Execute("CREATE TABLE ""gis.Wells"" (OBJECTID INTEGER PRIMARY KEY, Shape POINT)")
            Dim workspace As New SolvofenWorkspace(DirectCast(Open(), IWorkspace))

            Assert.True(workspace.NameExists("Parcels"))
            Assert.True(workspace.NameExists("Roads"))
            ' Case and the owner prefix of the stored name are ignored.
            Assert.True(workspace.NameExists("WELLS"))
            ' A feature dataset's own name is not a table name.
            Assert.False(workspace.NameExists("Transport"))
            Assert.False(workspace.NameExists("Hydrants"))
            ' A blank name matches nothing.
            Assert.False(workspace.NameExists("  "))
        End Sub

        <Fact>
        Public Sub ValidateTableNameCorrectsTheNameAndGivesTheChecksCode()
            Dim workspace As New SolvofenWorkspace(DirectCast(Open(), IWorkspace))
            Dim name As String = "Select"

            ' The result is a set of error flags, and the ByRef name is corrected in place: the
            ' reserved word "Select" becomes "Select_".
            Assert.Equal(esriTableNameErrorType.esriIsSQLReservedWord, CType(workspace.ValidateTableName(name), esriTableNameErrorType))
            Assert.Equal("Select_", name)

            name = "2nd parcels"
            ' Both flags are raised at once: the space becomes an underscore and the leading digit
            ' gets a "T", giving "T2nd_parcels".
            Assert.Equal(esriTableNameErrorType.esriHasInvalidCharacter Or esriTableNameErrorType.esriHasInvalidStartingCharacter, CType(workspace.ValidateTableName(name), esriTableNameErrorType))
            Assert.Equal("T2nd_parcels", name)

            ' Without a workspace the name stays as it is.
            name = "Select"
            ' Without a workspace the call returns -99 and leaves the name unchanged.
            Assert.Equal(-99, New SolvofenWorkspace(Nothing).ValidateTableName(name))
            Assert.Equal("Select", name)
        End Sub

        <Fact>
        Public Sub ExportSubtypesCopiesSubtypesToTheTargetsIntegerField()
            Dim featureWorkspace As IFeatureWorkspace = Open()
            ' The source's subtype field Kind is SMALLINT, and Roads also has an INTEGER field
            ' named Kind to receive the subtypes.
            SolvofenSchema.ExportSubtypes(featureWorkspace.OpenFeatureClass("Parcels"), featureWorkspace.OpenFeatureClass("Roads"))

            ' The file keeps them: a new workspace reads them back.
            Dim target As ISubtypes = DirectCast(Open().OpenFeatureClass("Roads"), ISubtypes)
            Assert.True(target.HasSubtype)
            Assert.Equal("Kind", target.SubtypeFieldName)
            ' The default code 2, Town, comes from the source row marked IsDefault.
            Assert.Equal(2, target.DefaultSubtypeCode)
            Dim code As Integer = 0
            Dim subtypes As IEnumSubtype = target.Subtypes
            Assert.Equal("Farm", subtypes.Next(code))
            Assert.Equal(1, code)
            Assert.Equal("Town", subtypes.Next(code))
            ' After codes 1 and 2 the enumeration returns an empty name to mark its end.
            Assert.Equal("", subtypes.Next(code))
        End Sub

        <Fact>
        Public Sub ExportSubtypesLeavesATargetWhoseFieldOfThatNameIsNotInteger()
            ' Here Kind is VARCHAR, so the export leaves Wells without subtypes and raises no
            ' error.
            Execute("CREATE TABLE Wells (OBJECTID INTEGER PRIMARY KEY, Kind VARCHAR(10), Shape POINT)")
            Dim featureWorkspace As IFeatureWorkspace = Open()

            SolvofenSchema.ExportSubtypes(featureWorkspace.OpenFeatureClass("Parcels"), featureWorkspace.OpenFeatureClass("Wells"))

            Assert.False(DirectCast(Open().OpenTable("Wells"), ISubtypes).HasSubtype)
        End Sub

        <Fact>
        Public Sub ExportAnnotationSchemaCreatesAnEmptyAnnotationClassInTheTargetDataset()
            ' One annotation row and a class row with reference scale 1200 and units 3 make
            ' ParcelAnno an annotation class to copy.
            Execute("CREATE TABLE ParcelAnno (OBJECTID INTEGER PRIMARY KEY, TextString VARCHAR(80), AnnotationClassID INTEGER, Shape ANNOTATION)",
                          "INSERT INTO ParcelAnno VALUES (1, 'A-1', 0, '1 1, 4 1, 4 2, 1 2')",
                          "CREATE TABLE GDB_AnnotationClasses (ClassName TEXT, ReferenceScale REAL, Units INTEGER)",
                          "INSERT INTO GDB_AnnotationClasses VALUES ('ParcelAnno', 1200, 3)")
            Dim featureWorkspace As IFeatureWorkspace = Open()
            Dim source As IFeatureClass = featureWorkspace.OpenFeatureClass("ParcelAnno")

            ' The export creates RoadAnno inside Transport with the source's fields but none of
            ' its rows.
            Dim target As IFeatureClass = SolvofenSchema.ExportAnnotationSchema(source, featureWorkspace.OpenFeatureDataset("Transport"), "RoadAnno")

            Assert.Equal(esriFeatureType.esriFTAnnotation, target.FeatureType)
            Assert.Equal(New String() {"OBJECTID", "TextString", "AnnotationClassID", "Shape"}, Enumerable.Range(0, target.Fields.FieldCount).Select(Function(i) target.Fields.Field(i).Name).ToArray)
            Assert.Equal(0, DirectCast(target, ITable).RowCount(Nothing))
            ' The reference scale and its units are stored with the new class.
            Dim extension As ESRI.ArcGIS.Carto.IAnnotationClassExtension = CType(Open().OpenFeatureClass("RoadAnno").Extension, ESRI.ArcGIS.Carto.IAnnotationClassExtension)
            Assert.Equal(1200.0, extension.ReferenceScale)
            ' The stored units value 3 reads back as esriFeet.
            Assert.Equal(ESRI.ArcGIS.esriSystem.esriUnits.esriFeet, extension.ReferenceScaleUnits)
            ' The new class is inside the feature dataset.
            Dim transport As IDatasetName = DirectCast(featureWorkspace, IWorkspace).DatasetNames(esriDatasetType.esriDTFeatureDataset).Next
            Dim subsets As IEnumDatasetName = transport.SubsetNames
            Assert.Equal("Roads", subsets.Next.Name)
            Assert.Equal("RoadAnno", subsets.Next.Name)
        End Sub

        <Fact>
        Public Sub ExportAnnotationSchemaRefusesASimpleSourceOrABlankName()
            Dim featureWorkspace As IFeatureWorkspace = Open()
            Dim transport As IFeatureDataset = featureWorkspace.OpenFeatureDataset("Transport")

            ' Parcels is a simple class, so both calls return Nothing, the second also having a
            ' blank name.
            Assert.Null(SolvofenSchema.ExportAnnotationSchema(featureWorkspace.OpenFeatureClass("Parcels"), transport, "ParcelAnno"))
            Assert.Null(SolvofenSchema.ExportAnnotationSchema(featureWorkspace.OpenFeatureClass("Parcels"), transport, " "))
            Assert.False(New SolvofenWorkspace(DirectCast(featureWorkspace, IWorkspace)).NameExists("ParcelAnno"))
        End Sub

    End Class

End Namespace
