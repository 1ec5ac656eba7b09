Imports System.IO
Imports System.Xml.Serialization
Imports SOLVOFEN.AO.Framework
Imports SOLVOFEN.solvofenSystem
Imports SOLVOFEN.solvofenSystem.Net

Namespace SolvofenSystem

    ''' <summary>
    ''' The PBA project stored as XML in a FARMS setup table, as Farms Setup writes it, read back by
    ''' the framework's settings.
    ''' </summary>
    Public Class SystemSettingsTests

        <Fact>
        Public Sub PbaProjectRoundTripsThroughTheSetupTableAsXml()
            Dim file As String = Path.Combine(Path.GetTempPath, "SystemTest_" & Guid.NewGuid.ToString("N") & ".mdb")
            IO.File.WriteAllBytes(file, New Byte() {})
            Dim farms As New SolvofenProject With {.ProjectName = "Lee", .ProjectType = SolvofenProductCode.FARMS, .DatabaseType = DatabaseTypes.Access, .DatabaseName = file}
            farms.OpenConnection("")
            farms.OpenSetupTable("", True)

            Dim pba As New SolvofenProject With {.ProjectName = "Lee", .ProjectType = SolvofenProductCode.SolvofenRSC, .DatabaseType = DatabaseTypes.OracleServer,
                                                 .Instance = "PARCELS", .UserName = "pba", .Password = "pw"}
            Using writer As New StringWriter
                Call New XmlSerializer(pba.GetType).Serialize(writer, pba)
                farms.SetupTable.InsertSetting("FARMS", "Any", "FARMS", "PBAConnection", "String", writer.ToString)
            End Using

            Dim message As String = Nothing
            Dim stored As SolvofenProject = SolvofenSettings.GetPbaProject(farms, message)
            Assert.Equal("", message)
            Assert.Equal(SolvofenProductCode.ParcelBuilder, stored.ProjectType)
            Assert.Equal(DatabaseTypes.Oracle, stored.DatabaseType)
            Assert.Equal("PARCELS", stored.Instance)
            Assert.Equal("PBA", stored.DefaultSchema)
            Assert.Equal("pw", stored.Password)
            Assert.Null(stored.DBConnection)

            farms.CloseConnection()
            Assert.Null(SolvofenSettings.GetPbaProject(farms, message))
        End Sub

    End Class

End Namespace
