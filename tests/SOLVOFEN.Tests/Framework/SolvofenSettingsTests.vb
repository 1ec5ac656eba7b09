Imports SOLVOFEN.AO.Framework
Imports SOLVOFEN.AO.Framework.Farms
Imports SOLVOFEN.solvofenSystem
Imports SOLVOFEN.solvofenSystem.Net

Namespace AOFramework

    ''' <summary>
    ''' A11: SolvofenSettings reading a FARMS project's and a ParcelBuilder project's setup tables.
    ''' </summary>
    Public Class SolvofenSettingsTests
        Inherits TestKit

        ''' <summary>
        ''' The tests fill a FARMS project's and a ParcelBuilder project's setup tables with
        ''' InsertSetting rows, keyed by product, user ("Any" or the current user), section and
        ''' name. They then read those rows back through the shared SolvofenSettings functions.
        ''' Per-user rows are stored encrypted with the product code's name as the second argument,
        ''' and only login and version are taken from them. The second test checks the empty answers
        ''' given for the wrong product, a missing row, a closed connection or a Nothing project.
        ''' Both projects are opened anew for each test instance.
        ''' </summary>
        Private ReadOnly _farms As SolvofenProject = OpenProject("farms", SolvofenProductCode.FARMS, True)
        Private ReadOnly _pba As SolvofenProject = OpenProject("pba", SolvofenProductCode.ParcelBuilder, True)

        <Fact>
        Public Sub SettingsAreReadFromTheFarmsAndParcelBuilderSetupTables()
            With _farms.SetupTable
                .InsertSetting("FARMS", "Any", "FARMS", "CountyName", "String", "Champaign")
                .InsertSetting("FARMS", "Any", "FARMS", "StateCode", "String", "IL")
                .InsertSetting("FARMS", "Any", "Overlay", "ParcelLayerPinField", "String", "PARCELNO")
                ' The whole ParcelBuilder project is stored as XML, and GetPbaProject rebuilds
                ' from it a project with the same database name and type.
                .InsertSetting("FARMS", "Any", "FARMS", "PBAConnection", "String", Setup.SetupTestData.ToXml(_pba.Clone))
                Dim identities As New SolvofenFarmsPbaIdentities
                identities.Deserialize("")
                identities("PIN") = "PARCEL_ID"
                ' The mapping is stored as its serialized string, and GetFarmsPbaIdentities reads
                ' PIN back as PARCEL_ID.
                .InsertSetting("FARMS", "Any", "FARMS", "PBAParcelTableColumns", "String", identities.Serialize)

                ' Parcels stored in the plain form, Soils as XML (remote, database login: its login
                ' and version come from the user's encrypted copy).
                .InsertSetting("FARMS", "Any", "OverlayLayers", "Parcels", "String", "FEATURECLASS=Parcels|CONNECTION=parcels.mdb|LABELFIELD=PARCELNO|FIELDS=PARCELNO:PIN")
                Dim soils As New FarmsOverlayLayer With {.LayerIdentifier = "Soils", .GDBType = ESRI.ArcGIS.Geodatabase.esriWorkspaceType.esriRemoteDatabaseWorkspace,
                                                         .ConnectionInfo = "DATABASE=soils.mdb", .FeatureclassName = "Soils", .LabelField = "MUSYM"}
                .InsertSetting("FARMS", "Any", "OverlayLayers", "Soils", "String", Setup.SetupTestData.ToXml(soils))
                Dim userName As String = Environment.UserName
                If Not Environment.UserDomainName.Equals("") Then userName = Environment.UserDomainName & "\" & userName
                ' These changes are made after the "Any" row was written, so they appear only in
                ' the user's copy; LabelField "Other" must not replace MUSYM.
                soils.Username = "gis" : soils.Password = "secret" : soils.FeatureclassVersion = "GIS.Edits" : soils.LabelField = "Other"
                .InsertSetting("FARMS", userName, "OverlayLayers", "Soils", "String", SolvofenEncryption.Encrypt(Setup.SetupTestData.ToXml(soils), SolvofenProductCode.FARMS.ToString))
                ' Flood has only a per-user row and no "Any" row, and it is absent from the layers
                ' read back, so a user copy alone does not make a layer.
                .InsertSetting("FARMS", userName, "OverlayLayers", "Flood", "String", SolvofenEncryption.Encrypt(Setup.SetupTestData.ToXml(soils), SolvofenProductCode.FARMS.ToString))
            End With
            With _pba.SetupTable
                ' ParcelBuilder settings use an empty section and their own names, such as COUNTY
                ' rather than CountyName.
                .InsertSetting("ParcelBuilder", "Any", "", "COUNTY", "String", "Piatt")
                .InsertSetting("ParcelBuilder", "Any", "", "STATE", "String", "IN")
                .InsertSetting("ParcelBuilder", "Any", "", "PARCELTABLE", "String", "PARCELS")
                .InsertSetting("ParcelBuilder", "Any", "", "PINGLYPHDATABASE", "String", "County~2~Township~3~Parcel~4")
                .InsertSetting("ParcelBuilder", "Any", "", "INITIALGRANULARITY", "String", "2")
                .InsertSetting("ParcelBuilder", "Any", "", "MAXGRANULARITY", "String", "6")
            End With

            ' The same getter reads either product's setup table, choosing by the project's
            ' product.
            Assert.Equal("Champaign", SolvofenSettings.GetCountyName(_farms))
            Assert.Equal("IL", SolvofenSettings.GetStateCode(_farms))
            Assert.Equal("Piatt", SolvofenSettings.GetCountyName(_pba))
            Assert.Equal("IN", SolvofenSettings.GetStateCode(_pba))
            Assert.Equal("PARCELNO", SolvofenSettings.GetParcelLayerPinField(_farms))
            Assert.Equal("PARCELS", SolvofenSettings.GetParcelTableName(_pba))
            Assert.Equal("PARCEL_ID", SolvofenSettings.GetFarmsPbaIdentities(_farms)("PIN"))

            Dim message As String = Nothing
            ' On success the message comes back as an empty string.
            Dim pba As SolvofenProject = SolvofenSettings.GetPbaProject(_farms, message)
            Assert.Equal("", message)
            Assert.Equal(_pba.DatabaseName, pba.DatabaseName)
            Assert.Equal(SolvofenProductCode.ParcelBuilder, pba.ProjectType)

            Dim layers As Dictionary(Of String, FarmsOverlayLayer) = SolvofenSettings.GetFarmsOverlayLayers(_farms)
            Assert.Equal(New String() {"Parcels", "Soils"}, layers.Keys.ToArray)
            Assert.Equal(FarmsLayerType.ParcelLayer, layers("Parcels").LayerType)
            Assert.Equal("PIN", layers("Parcels").Fields("PARCELNO").OverlayColumnName)
            ' Only login and version are taken from the user's copy.
            Assert.Equal("gis", layers("Soils").Username)
            Assert.Equal("secret", layers("Soils").Password)
            Assert.Equal("GIS.Edits", layers("Soils").FeatureclassVersion)
            Assert.Equal("MUSYM", layers("Soils").LabelField)

            Dim initGranularity As String = "", maxGranularity As String = ""
            ' The granularities are returned through the ByRef arguments; the glyph text split on
            ' '~' gives six segments.
            Dim pin As SolvofenPinFoundry.clsSolvofenPin = SolvofenSettings.GetPbaParcelGlyph(_pba, initGranularity, maxGranularity)
            Assert.Equal("Database", pin.Name)
            Assert.Equal(New String() {"County", "2", "Township", "3", "Parcel", "4"}, pin.Segments.ToArray)
            Assert.Equal("2", initGranularity)
            Assert.Equal("6", maxGranularity)
        End Sub

        <Fact>
        Public Sub WrongProductNoSetupTableOrNoValueGiveEmptyAnswers()
            Dim message As String = ""
            ' Readers meant for one product give Nothing, an empty collection or "" when called
            ' with a project of the other product.
            Assert.Null(SolvofenSettings.GetFarmsPbaIdentities(_pba))
            Assert.Empty(SolvofenSettings.GetFarmsOverlayLayers(_pba))
            Assert.Equal("", SolvofenSettings.GetParcelTableName(_farms))
            Assert.Equal("", SolvofenSettings.GetParcelLayerPinField(_pba))
            ' For a non-FARMS project there is no project, and the message explains why.
            Assert.Null(SolvofenSettings.GetPbaProject(_pba, message))
            Assert.NotEqual("", message)

            ' No PBA connection stored: a new project and no message.
            Assert.Equal("", SolvofenSettings.GetPbaProject(_farms, message).DatabaseName)
            Assert.Equal("", message)
            ' No glyph stored: Nothing, granularities untouched.
            Dim initGranularity As String = "x", maxGranularity As String = "y"
            ' With no glyph row the ByRef granularities keep their incoming values.
            Assert.Null(SolvofenSettings.GetPbaParcelGlyph(_pba, initGranularity, maxGranularity))
            Assert.Equal("x", initGranularity)
            ' Stored identities missing: the standard set.
            Assert.Contains("PIN", SolvofenSettings.GetFarmsPbaIdentities(_farms).Keys)

            ' Once the connection is closed every reader falls back to its empty answer, as it
            ' does for a Nothing project.
            _farms.CloseConnection()
            Assert.Equal("", SolvofenSettings.GetCountyName(_farms))
            Assert.Equal("", SolvofenSettings.GetStateCode(_farms))
            Assert.Null(SolvofenSettings.GetFarmsPbaIdentities(_farms))
            Assert.Empty(SolvofenSettings.GetFarmsOverlayLayers(_farms))
            Assert.Null(SolvofenSettings.GetPbaProject(_farms, message))
            Assert.Equal("", SolvofenSettings.GetCountyName(Nothing))
        End Sub

    End Class

End Namespace
