Namespace AOGeodatabase

    ''' <summary>
    ''' A geodatabase file the tests write: a parcels feature class with a coded-value domain, subtypes and a
    ''' subtype domain, a feature dataset holding a roads class, and a plain table.
    ''' </summary>
    Public Class GeodatabaseTestData
        Inherits TestKit

        ''' <summary>
        ''' Each test of a derived class gets a fresh file with Parcels, Roads and Owners tables.
        ''' The GDB_ tables put Roads in the Transport dataset and give Parcels.Landuse the
        ''' LanduseCodes domain, or FarmUse for subtype 1. They also define the Kind subtypes Farm
        ''' and Town, with Town as the default.
        ''' </summary>
        Public Sub New()
            ' Row 1 has Kind 1 and Landuse AG, so it reads through FarmUse as Cropland. Row 2 has
            ' Kind and Surveyed NULL and Landuse RS, so it falls back to LanduseCodes.
            Execute("CREATE TABLE Parcels (OBJECTID INTEGER PRIMARY KEY, PIN VARCHAR(12), Acres DOUBLE, Kind SMALLINT, Landuse VARCHAR(4), Surveyed DATETIME, Shape POLYGON)",
                    "INSERT INTO Parcels VALUES (1, 'A-1', 2.5, 1, 'AG', '2020-01-02', '0 0, 10 0, 10 10, 0 10')",
                    "INSERT INTO Parcels VALUES (2, 'A-2', 3.5, NULL, 'RS', NULL, '20 20, 30 20, 30 30, 20 30')",
                    "CREATE TABLE Roads (OBJECTID INTEGER PRIMARY KEY, Name VARCHAR(30), Kind INTEGER, Shape POLYLINE)",
                    "CREATE TABLE Owners (OBJECTID INTEGER PRIMARY KEY, Name VARCHAR(30))",
                    "CREATE TABLE GDB_FeatureDatasets (DatasetName TEXT, ClassName TEXT)",
                    "INSERT INTO GDB_FeatureDatasets VALUES ('Transport', 'Roads')",
                    "CREATE TABLE GDB_CodedDomains (DomainName TEXT, Code, CodeName TEXT)",
                    "INSERT INTO GDB_CodedDomains VALUES ('LanduseCodes', 'AG', 'Agriculture'), ('LanduseCodes', 'RS', 'Residential'), ('FarmUse', 'AG', 'Cropland'), ('FarmUse', 'PA', 'Pasture')",
                    "CREATE TABLE GDB_FieldDomains (TableName TEXT, FieldName TEXT, DomainName TEXT, SubtypeCode INTEGER)",
                    "INSERT INTO GDB_FieldDomains VALUES ('Parcels', 'Landuse', 'LanduseCodes', NULL), ('Parcels', 'Landuse', 'FarmUse', 1)",
                    "CREATE TABLE GDB_Subtypes (TableName TEXT, SubtypeField TEXT, SubtypeCode INTEGER, SubtypeName TEXT, IsDefault INTEGER)",
                    "INSERT INTO GDB_Subtypes VALUES ('Parcels', 'Kind', 1, 'Farm', 0), ('Parcels', 'Kind', 2, 'Town', 1)")
        End Sub

    End Class

End Namespace
