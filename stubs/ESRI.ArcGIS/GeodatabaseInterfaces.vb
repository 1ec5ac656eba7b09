' Stands in for ArcGIS Desktop's ArcObjects (ESRI.ArcGIS.Geodatabase): the enums and interfaces of the
' geodatabase library that the callers use. The classes that implement them open SQLite files
' (see GeodatabaseWorkspace.vb).

Namespace ESRI.ArcGIS.Geodatabase

#Region "Enums"
    Public Enum esriFieldType
        esriFieldTypeSmallInteger = 0
        esriFieldTypeInteger = 1
        esriFieldTypeSingle = 2
        esriFieldTypeDouble = 3
        esriFieldTypeString = 4
        esriFieldTypeDate = 5
        esriFieldTypeOID = 6
        esriFieldTypeGeometry = 7
        esriFieldTypeBlob = 8
        esriFieldTypeRaster = 9
        esriFieldTypeGUID = 10
        esriFieldTypeGlobalID = 11
        esriFieldTypeXML = 12
    End Enum

    Public Enum esriDatasetType
        esriDTAny = 1
        esriDTFeatureDataset = 4
        esriDTFeatureClass = 5
        esriDTTable = 10
    End Enum

    Public Enum esriWorkspaceType
        esriFileSystemWorkspace = 0
        esriLocalDatabaseWorkspace = 1
        esriRemoteDatabaseWorkspace = 2
    End Enum

    Public Enum esriFeatureType
        esriFTSimple = 1
        esriFTAnnotation = 11
    End Enum

    Public Enum esriVersionAccess
        esriVersionAccessPrivate = 0
        esriVersionAccessProtected = 1
        esriVersionAccessPublic = 2
    End Enum

    Public Enum esriSpatialRelEnum
        esriSpatialRelIntersects = 1
    End Enum

    Public Enum esriTableNameErrorType
        esriIsSQLReservedWord = 1
        esriHasInvalidCharacter = 2
        esriHasInvalidStartingCharacter = 4
        esriInvalidTableNameLength = 8
    End Enum
#End Region

#Region "Workspaces"
    Public Interface IWorkspace
        ReadOnly Property Type() As esriWorkspaceType
        ReadOnly Property PathName() As String
        ReadOnly Property ConnectionProperties() As ESRI.ArcGIS.esriSystem.IPropertySet
        ReadOnly Property DatasetNames(ByVal datasetType As esriDatasetType) As IEnumDatasetName
    End Interface

    Public Interface IFeatureWorkspace
        Function OpenFeatureClass(ByVal name As String) As IFeatureClass
        Function OpenTable(ByVal name As String) As ITable
        Function OpenFeatureDataset(ByVal name As String) As IFeatureDataset
    End Interface

    Public Interface IFeatureWorkspaceAnno
        Function CreateAnnotationClass(ByVal name As String, ByVal fields As IFields, ByVal CLSID As ESRI.ArcGIS.esriSystem.UID, ByVal EXTCLSID As ESRI.ArcGIS.esriSystem.UID, ByVal shapeFieldName As String, ByVal configKeyword As String, ByVal dstFeatureDataset As IFeatureDataset, ByVal srcFeatureClass As IFeatureClass, ByVal annoProperties As Object, ByVal referenceScale As Object, ByVal symbolCollection As Object, ByVal autoCreate As Boolean) As IFeatureClass
    End Interface

    Public Interface ISQLSyntax
        Sub ParseTableName(ByVal fullName As String, ByRef dbName As String, ByRef ownerName As String, ByRef tableName As String)
    End Interface

    Public Interface IWorkspaceEdit
        Sub StartEditing(ByVal withUndoRedo As Boolean)
        Sub StopEditing(ByVal saveEdits As Boolean)
        Function IsBeingEdited() As Boolean
        Sub StartEditOperation()
        Sub StopEditOperation()
        Sub AbortEditOperation()
    End Interface

    Public Interface IWorkspaceEdit2
        Inherits IWorkspaceEdit
        ReadOnly Property IsInEditOperation() As Boolean
    End Interface

    Public Interface IDatasetEdit
        Function IsBeingEdited() As Boolean
    End Interface

    Public Interface IVersionedWorkspace
        ReadOnly Property Versions() As IEnumVersionInfo
    End Interface

    ''' <summary>
    ''' Has no members in this stub, unlike ArcObjects, whose IVersion exposes members such as
    ''' VersionName and CreateVersion.
    ''' </summary>
    Public Interface IVersion
    End Interface

    Public Interface IVersionInfo
        ReadOnly Property VersionName() As String
        ReadOnly Property Access() As esriVersionAccess
        Function IsOwner() As Boolean
    End Interface

    Public Interface IEnumVersionInfo
        Sub Reset()
        Function [Next]() As IVersionInfo
    End Interface
#End Region

#Region "Datasets"
    Public Interface IDataset
        ReadOnly Property Name() As String
        ReadOnly Property Workspace() As IWorkspace
    End Interface

    Public Interface IGeoDataset
        ReadOnly Property SpatialReference() As ESRI.ArcGIS.Geometry.ISpatialReference
    End Interface

    Public Interface IFeatureDataset
        Inherits IDataset
    End Interface

    Public Interface IDatasetName
        ReadOnly Property Name() As String
        ReadOnly Property Type() As esriDatasetType
        ReadOnly Property SubsetNames() As IEnumDatasetName
    End Interface

    Public Interface IEnumDatasetName
        Sub Reset()
        Function [Next]() As IDatasetName
    End Interface

    ''' <summary>
    ''' Empty in this stub, while the ArcObjects interface has members such as RequiredFields and
    ''' InstanceCLSID.
    ''' </summary>
    Public Interface IObjectClassDescription
    End Interface

    Public Interface IFeatureClassDescription
        Inherits IObjectClassDescription
    End Interface
#End Region

#Region "Classes and tables"
    Public Interface IClass
        ReadOnly Property Fields() As IFields
        ReadOnly Property CLSID() As ESRI.ArcGIS.esriSystem.UID
        ReadOnly Property EXTCLSID() As ESRI.ArcGIS.esriSystem.UID
        ReadOnly Property Extension() As Object
    End Interface

    Public Interface ITable
        Inherits IClass
        Function Search(ByVal queryFilter As IQueryFilter, ByVal recycling As Boolean) As ICursor
        Function RowCount(ByVal queryFilter As IQueryFilter) As Integer
    End Interface

    Public Interface IObjectClass
        Inherits IClass
    End Interface

    Public Interface IFeatureClass
        Inherits IObjectClass
        ReadOnly Property ShapeType() As ESRI.ArcGIS.Geometry.esriGeometryType
        ReadOnly Property FeatureType() As esriFeatureType
        ReadOnly Property ShapeFieldName() As String
        Function Search(ByVal filter As IQueryFilter, ByVal recycling As Boolean) As IFeatureCursor
        Function CreateFeature() As IFeature
    End Interface

    Public Interface ISubtypes
        ReadOnly Property HasSubtype() As Boolean
        Property SubtypeFieldName() As String
        ReadOnly Property SubtypeFieldIndex() As Integer
        ReadOnly Property Subtypes() As IEnumSubtype
        Property DefaultSubtypeCode() As Integer
        Sub AddSubtype(ByVal subtypeCode As Integer, ByVal subtypeName As String)
        ReadOnly Property Domain(ByVal subtypeCode As Integer, ByVal fieldName As String) As IDomain
    End Interface

    Public Interface IEnumSubtype
        Sub Reset()
        Function [Next](ByRef subtypeCode As Integer) As String
    End Interface
#End Region

#Region "Rows and features"
    Public Interface IRowBuffer
        Property Value(ByVal index As Integer) As Object
        ReadOnly Property Fields() As IFields
    End Interface

    Public Interface IRow
        Inherits IRowBuffer
        ReadOnly Property OID() As Integer
        Sub Store()
        Sub Delete()
    End Interface

    Public Interface IObject
        Inherits IRow
        ReadOnly Property [Class]() As IObjectClass
    End Interface

    Public Interface IFeature
        Inherits IObject
        Property Shape() As ESRI.ArcGIS.Geometry.IGeometry
        ReadOnly Property ShapeCopy() As ESRI.ArcGIS.Geometry.IGeometry
        ReadOnly Property Extent() As ESRI.ArcGIS.Geometry.IEnvelope
        ReadOnly Property FeatureType() As esriFeatureType
    End Interface

    Public Interface IFeatureBuffer
        Inherits IRowBuffer
        Property Shape() As ESRI.ArcGIS.Geometry.IGeometry
    End Interface

    Public Interface ICursor
        Function NextRow() As IRow
    End Interface

    Public Interface IFeatureCursor
        Function NextFeature() As IFeature
    End Interface

    Public Interface IEnumFeature
        Sub Reset()
        Function [Next]() As IFeature
    End Interface

    Public Interface IQueryFilter
        Property WhereClause() As String
        Property OutputSpatialReference(ByVal fieldName As String) As ESRI.ArcGIS.Geometry.ISpatialReference
    End Interface

    Public Interface ISpatialFilter
        Inherits IQueryFilter
        Property Geometry() As ESRI.ArcGIS.Geometry.IGeometry
        Property GeometryField() As String
        Property SpatialRel() As esriSpatialRelEnum
    End Interface

    Public Interface ISelectionSet
        ReadOnly Property Count() As Integer
        Sub Add(ByVal OID As Integer)
        ReadOnly Property IDs() As IEnumIDs
    End Interface

    Public Interface IEnumIDs
        Sub Reset()
        Function [Next]() As Integer
    End Interface

    Public Interface ISelectionSet2
        Inherits ISelectionSet
        Sub Search(ByVal queryFilter As IQueryFilter, ByVal recycling As Boolean, ByRef cursor As ICursor)
    End Interface
#End Region

#Region "Fields and domains"
    Public Interface IFields
        ReadOnly Property FieldCount() As Integer
        ReadOnly Property Field(ByVal index As Integer) As IField
        Function FindField(ByVal name As String) As Integer
    End Interface

    Public Interface IFields2
        Inherits IFields
        Sub FindFieldIgnoreQualification(ByVal sqlSyntax As ISQLSyntax, ByVal name As String, ByRef index As Integer)
    End Interface

    Public Interface IField
        ReadOnly Property Name() As String
        ReadOnly Property AliasName() As String
        ReadOnly Property Type() As esriFieldType
        ReadOnly Property Length() As Integer
        ReadOnly Property Editable() As Boolean
        ReadOnly Property Domain() As IDomain
        ReadOnly Property GeometryDef() As IGeometryDef
    End Interface

    Public Interface IField2
        Inherits IField
    End Interface

    Public Interface IGeometryDef
        ReadOnly Property HasZ() As Boolean
    End Interface

    Public Interface IDomain
        ReadOnly Property Name() As String
    End Interface

    Public Interface ICodedValueDomain
        Inherits IDomain
        ReadOnly Property CodeCount() As Integer
        Overloads ReadOnly Property Name(ByVal index As Integer) As String
        ReadOnly Property Value(ByVal index As Integer) As Object
    End Interface

    Public Interface IFieldChecker
        Property InputWorkspace() As IWorkspace
        Function ValidateTableName(ByVal tableName As String, ByRef fixedName As String) As Integer
    End Interface
#End Region

End Namespace
