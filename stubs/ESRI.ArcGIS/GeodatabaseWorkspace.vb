' Stands in for ArcGIS Desktop's ArcObjects (ESRI.ArcGIS.Geodatabase): a geodatabase workspace is a SQLite file
' opened through ADO.NET (Mono.Data.Sqlite). Each table of the file is a feature class or a table, its columns
' the fields. The file's own layout:
'   - a column named OBJECTID (or else an INTEGER PRIMARY KEY column) is the OID field; without one the rowid
'     serves as OID;
'   - a column declared POINT, MULTIPOINT, POLYLINE or POLYGON (with " Z" for HasZ) is the shape field and
'     gives the shape type; ANNOTATION makes an annotation class of polygon shape type;
'   - other declared types give the field type: SMALLINT/SHORT, INT/INTEGER/LONG, SINGLE/FLOAT,
'     REAL/DOUBLE/NUMERIC, DATE/DATETIME, BLOB, GUID, GLOBALID, XML, RASTER; anything else is a string
'     whose length is the number in brackets (VARCHAR(20)), else 255;
'   - shapes are stored as text (see GeometryText);
'   - tables named GDB_* are the geodatabase's own and are not listed:
'       GDB_FeatureDatasets(DatasetName, ClassName)        classes inside feature datasets
'       GDB_CodedDomains(DomainName, Code, CodeName)       coded-value domains, in rowid order
'       GDB_FieldDomains(TableName, FieldName, DomainName, SubtypeCode)   SubtypeCode NULL: the field's domain
'       GDB_Subtypes(TableName, SubtypeField, SubtypeCode, SubtypeName, IsDefault)
'       GDB_Versions(VersionName, Owner, Access)           Access PUBLIC, PROTECTED or PRIVATE (or 2, 1, 0)
'       GDB_AnnotationClasses(ClassName, ReferenceScale, Units)   an annotation class's reference scale (esriUnits)

Imports System.Collections.Generic
Imports System.Data.Common
Imports System.Runtime.InteropServices

Namespace ESRI.ArcGIS.Geodatabase

#Region "Workspace"
    ''' <summary>A geodatabase held in a SQLite file.</summary>
    Public Class Workspace
        Implements IWorkspace, IFeatureWorkspace, IFeatureWorkspaceAnno, ISQLSyntax, IWorkspaceEdit2, IVersionedWorkspace

        Private _path As String = ""
        Private _type As esriWorkspaceType
        Private _properties As ESRI.ArcGIS.esriSystem.IPropertySet = Nothing
        Private _connection As DbConnection = Nothing
        Private _classes As New Dictionary(Of String, ObjectClass)(StringComparer.OrdinalIgnoreCase)
        Private _domains As New Dictionary(Of String, CodedValueDomain)(StringComparer.OrdinalIgnoreCase)
        Private _isBeingEdited As Boolean = False
        Private _isInEditOperation As Boolean = False

        ''' <summary>Opens the file; a missing or unreadable file throws.</summary>
        Friend Sub New(ByVal path As String, ByVal type As esriWorkspaceType, ByVal properties As ESRI.ArcGIS.esriSystem.IPropertySet)
            If String.IsNullOrEmpty(path) OrElse Not IO.File.Exists(path) Then
                Throw New COMException("The geodatabase '" & path & "' cannot be found.")
            End If
            _path = path
            _type = type
            _properties = properties
            _connection = DbProviderFactories.GetFactory("Mono.Data.Sqlite").CreateConnection()
            _connection.ConnectionString = "Data Source=" & path
            Try
                _connection.Open()
                ReadRows("SELECT count(*) FROM sqlite_master")
            Catch ex As Exception
                _connection.Dispose()
                Throw New COMException("The geodatabase '" & path & "' cannot be read.", ex)
            End Try
        End Sub

#Region "SQL helpers"
        Friend Shared Function Quote(ByVal name As String) As String
            Return SqlQuote(name)
        End Function

        Friend Function CreateCommand(ByVal sql As String, ByVal ParamArray values() As Object) As DbCommand
            Dim command As DbCommand = _connection.CreateCommand()
            command.CommandText = sql
            For i As Integer = 0 To values.Length - 1
                Dim parameter As DbParameter = command.CreateParameter()
                parameter.ParameterName = "@p" & i
                parameter.Value = If(values(i), DBNull.Value)
                command.Parameters.Add(parameter)
            Next
            Return command
        End Function

        Friend Sub Execute(ByVal sql As String, ByVal ParamArray values() As Object)
            Using command As DbCommand = CreateCommand(sql, values)
                command.ExecuteNonQuery()
            End Using
        End Sub

        Friend Function ReadRows(ByVal sql As String, ByVal ParamArray values() As Object) As List(Of Object())
            Dim rows As New List(Of Object())
            Using command As DbCommand = CreateCommand(sql, values)
                Using reader As DbDataReader = command.ExecuteReader()
                    While reader.Read()
                        Dim row(reader.FieldCount - 1) As Object
                        reader.GetValues(row)
                        rows.Add(row)
                    End While
                End Using
            End Using
            Return rows
        End Function

        Friend Function TableExists(ByVal name As String) As Boolean
            Return ReadRows("SELECT name FROM sqlite_master WHERE type = 'table' AND upper(name) = upper(@p0)", name).Count > 0
        End Function

        ''' <summary>The user tables of the file, in the file's spelling.</summary>
        Friend Function TableNames() As List(Of String)
            Dim names As New List(Of String)
            For Each row As Object() In ReadRows("SELECT name FROM sqlite_master WHERE type = 'table' ORDER BY name")
                Dim name As String = CStr(row(0))
                If Not name.StartsWith("sqlite_", StringComparison.OrdinalIgnoreCase) AndAlso Not name.StartsWith("GDB_", StringComparison.OrdinalIgnoreCase) Then names.Add(name)
            Next
            Return names
        End Function

        ''' <summary>The columns of a table: name, declared type, primary key flag.</summary>
        Friend Function Columns(ByVal tableName As String) As List(Of Object())
            Dim result As New List(Of Object())
            For Each row As Object() In ReadRows("PRAGMA table_info(" & Quote(tableName) & ")")
                result.Add(New Object() {CStr(row(1)), If(IsDBNull(row(2)), "", CStr(row(2))), Convert.ToInt32(row(5))})
            Next
            Return result
        End Function

        Friend Shared Function IsShapeType(ByVal declaredType As String) As Boolean
            Dim word As String = declaredType.Trim.ToUpperInvariant.Split(" "c)(0)
            Return word = "POINT" OrElse word = "MULTIPOINT" OrElse word = "POLYLINE" OrElse word = "POLYGON" OrElse word = "ANNOTATION"
        End Function

        Private Function IsSpatialTable(ByVal tableName As String) As Boolean
            For Each column As Object() In Columns(tableName)
                If IsShapeType(CStr(column(1))) Then Return True
            Next
            Return False
        End Function

        ''' <summary>Class name to feature dataset name, from GDB_FeatureDatasets.</summary>
        Private Function ClassDatasets() As List(Of String())
            Dim result As New List(Of String())
            If TableExists("GDB_FeatureDatasets") Then
                For Each row As Object() In ReadRows("SELECT DatasetName, ClassName FROM GDB_FeatureDatasets ORDER BY rowid")
                    result.Add(New String() {CStr(row(0)), If(IsDBNull(row(1)), "", CStr(row(1)))})
                Next
            End If
            Return result
        End Function

        Friend Function FindTableName(ByVal name As String) As String
            Dim dbName As String = "", ownerName As String = "", tableName As String = ""
            ParseTableName(name, dbName, ownerName, tableName)
            For Each existing As String In TableNames()
                If existing.Equals(tableName, StringComparison.OrdinalIgnoreCase) Then Return existing
            Next
            Return Nothing
        End Function

        Friend Function GetDomain(ByVal domainName As String) As CodedValueDomain
            If String.IsNullOrEmpty(domainName) Then Return Nothing
            Dim domain As CodedValueDomain = Nothing
            If _domains.TryGetValue(domainName, domain) Then Return domain
            If Not TableExists("GDB_CodedDomains") Then Return Nothing
            Dim rows As List(Of Object()) = ReadRows("SELECT Code, CodeName FROM GDB_CodedDomains WHERE upper(DomainName) = upper(@p0) ORDER BY rowid", domainName)
            If rows.Count = 0 Then Return Nothing
            domain = New CodedValueDomain(domainName, rows)
            _domains.Add(domainName, domain)
            Return domain
        End Function

        ''' <summary>The domain of a field, for one subtype or (subtypeCode Nothing) for the field itself.</summary>
        Friend Function FieldDomain(ByVal tableName As String, ByVal fieldName As String, ByVal subtypeCode As Object) As CodedValueDomain
            If Not TableExists("GDB_FieldDomains") Then Return Nothing
            Dim rows As List(Of Object())
            If subtypeCode Is Nothing Then
                rows = ReadRows("SELECT DomainName FROM GDB_FieldDomains WHERE upper(TableName) = upper(@p0) AND upper(FieldName) = upper(@p1) AND SubtypeCode IS NULL", tableName, fieldName)
            Else
                rows = ReadRows("SELECT DomainName FROM GDB_FieldDomains WHERE upper(TableName) = upper(@p0) AND upper(FieldName) = upper(@p1) AND SubtypeCode = @p2", tableName, fieldName, subtypeCode)
            End If
            If rows.Count = 0 OrElse IsDBNull(rows(0)(0)) Then Return Nothing
            Return GetDomain(CStr(rows(0)(0)))
        End Function

        Friend Function PropertyValue(ByVal name As String) As String
            If _properties Is Nothing Then Return ""
            Dim value As Object = Nothing
            Try
                value = _properties.GetProperty(name)
            Catch ex As Exception
                value = Nothing
            End Try
            If value Is Nothing OrElse IsDBNull(value) Then Return ""
            Return value.ToString
        End Function
#End Region

#Region "IWorkspace"
        Public ReadOnly Property Type() As esriWorkspaceType Implements IWorkspace.Type
            Get
                Return _type
            End Get
        End Property

        Public ReadOnly Property PathName() As String Implements IWorkspace.PathName
            Get
                Return _path
            End Get
        End Property

        Public ReadOnly Property ConnectionProperties() As ESRI.ArcGIS.esriSystem.IPropertySet Implements IWorkspace.ConnectionProperties
            Get
                Return _properties
            End Get
        End Property

        ''' <summary>Top-level names: feature datasets (with their classes as subsets) and the classes outside them.</summary>
        Public ReadOnly Property DatasetNames(ByVal datasetType As esriDatasetType) As IEnumDatasetName Implements IWorkspace.DatasetNames
            Get
                Dim names As New List(Of IDatasetName)
                Dim tables As List(Of String) = TableNames()
                Dim datasets As List(Of String()) = ClassDatasets()
                Dim inDataset As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
                Dim datasetList As New List(Of String)
                For Each entry As String() In datasets
                    If Not datasetList.Exists(Function(n) n.Equals(entry(0), StringComparison.OrdinalIgnoreCase)) Then datasetList.Add(entry(0))
                    If entry(1) <> "" Then inDataset.Add(entry(1))
                Next
                If datasetType = esriDatasetType.esriDTAny OrElse datasetType = esriDatasetType.esriDTFeatureDataset Then
                    For Each dsName As String In datasetList
                        Dim subsets As New List(Of IDatasetName)
                        For Each entry As String() In datasets
                            If entry(0).Equals(dsName, StringComparison.OrdinalIgnoreCase) AndAlso tables.Exists(Function(t) t.Equals(entry(1), StringComparison.OrdinalIgnoreCase)) Then
                                subsets.Add(New DatasetName(entry(1), If(IsSpatialTable(entry(1)), esriDatasetType.esriDTFeatureClass, esriDatasetType.esriDTTable), Nothing))
                            End If
                        Next
                        names.Add(New DatasetName(dsName, esriDatasetType.esriDTFeatureDataset, subsets))
                    Next
                End If
                For Each table As String In tables
                    If inDataset.Contains(table) Then Continue For
                    Dim kind As esriDatasetType = If(IsSpatialTable(table), esriDatasetType.esriDTFeatureClass, esriDatasetType.esriDTTable)
                    If datasetType = esriDatasetType.esriDTAny OrElse datasetType = kind Then names.Add(New DatasetName(table, kind, Nothing))
                Next
                Return New ESRI.ArcGIS.esriSystem.ListEnumerator(names)
            End Get
        End Property
#End Region

#Region "IFeatureWorkspace"
        Public Function OpenTable(ByVal name As String) As ITable Implements IFeatureWorkspace.OpenTable
            Dim tableName As String = FindTableName(name)
            If tableName Is Nothing Then Throw New COMException("The table '" & name & "' was not found.")
            Dim result As ObjectClass = Nothing
            If Not _classes.TryGetValue(tableName, result) Then
                If IsSpatialTable(tableName) Then
                    result = New FeatureClass(Me, tableName)
                Else
                    result = New ObjectClass(Me, tableName)
                End If
                _classes.Add(tableName, result)
            End If
            Return result
        End Function

        Public Function OpenFeatureClass(ByVal name As String) As IFeatureClass Implements IFeatureWorkspace.OpenFeatureClass
            Dim result As FeatureClass = TryCast(OpenTable(name), FeatureClass)
            If result Is Nothing Then Throw New COMException("'" & name & "' is not a feature class.")
            Return result
        End Function

        Public Function OpenFeatureDataset(ByVal name As String) As IFeatureDataset Implements IFeatureWorkspace.OpenFeatureDataset
            For Each entry As String() In ClassDatasets()
                If entry(0).Equals(name, StringComparison.OrdinalIgnoreCase) Then Return New FeatureDataset(entry(0), Me)
            Next
            Throw New COMException("The feature dataset '" & name & "' was not found.")
        End Function
#End Region

#Region "IFeatureWorkspaceAnno"
        ''' <summary>
        ''' Creates a table with the given fields (the shape field declared ANNOTATION), records it in the
        ''' feature dataset and stores the reference scale and keeps the annotation properties and symbols on the new class.
        ''' </summary>
        Public Function CreateAnnotationClass(ByVal name As String, ByVal fields As IFields, ByVal CLSID As ESRI.ArcGIS.esriSystem.UID, ByVal EXTCLSID As ESRI.ArcGIS.esriSystem.UID, ByVal shapeFieldName As String, ByVal configKeyword As String, ByVal dstFeatureDataset As IFeatureDataset, ByVal srcFeatureClass As IFeatureClass, ByVal annoProperties As Object, ByVal referenceScale As Object, ByVal symbolCollection As Object, ByVal autoCreate As Boolean) As IFeatureClass Implements IFeatureWorkspaceAnno.CreateAnnotationClass
            ' This stub ignores the CLSID, EXTCLSID, configKeyword, srcFeatureClass and autoCreate
            ' arguments. As a result, no class extension is set and no feature-linked annotation
            ' is tied to a source feature class, as ArcObjects would do when srcFeatureClass is
            ' given. The annotation properties and symbol collection are only kept on the returned
            ' object, not written to the file.
            If FindTableName(name) IsNot Nothing Then Throw New COMException("The table '" & name & "' already exists.")
            Dim columns As New List(Of String)
            For i As Integer = 0 To fields.FieldCount - 1
                Dim fld As IField = fields.Field(i)
                Dim declared As String
                If fld.Name.Equals(shapeFieldName, StringComparison.OrdinalIgnoreCase) OrElse fld.Type = esriFieldType.esriFieldTypeGeometry Then
                    declared = "ANNOTATION"
                Else
                    declared = Field.DeclaredType(fld.Type, fld.Length)
                End If
                columns.Add(Quote(fld.Name) & " " & declared)
            Next
            Execute("CREATE TABLE " & Quote(name) & " (" & String.Join(", ", columns.ToArray) & ")")
            If dstFeatureDataset IsNot Nothing Then
                Execute("CREATE TABLE IF NOT EXISTS GDB_FeatureDatasets (DatasetName TEXT, ClassName TEXT)")
                Execute("INSERT INTO GDB_FeatureDatasets (DatasetName, ClassName) VALUES (@p0, @p1)", dstFeatureDataset.Name, name)
            End If
            Dim scale As ESRI.ArcGIS.Carto.IGraphicsLayerScale = TryCast(referenceScale, ESRI.ArcGIS.Carto.IGraphicsLayerScale)
            If scale IsNot Nothing Then
                Execute("CREATE TABLE IF NOT EXISTS GDB_AnnotationClasses (ClassName TEXT, ReferenceScale REAL, Units INTEGER)")
                Execute("INSERT INTO GDB_AnnotationClasses (ClassName, ReferenceScale, Units) VALUES (@p0, @p1, @p2)", name, scale.ReferenceScale, CInt(scale.Units))
            End If
            Dim result As FeatureClass = CType(OpenFeatureClass(name), FeatureClass)
            result.AnnoProperties = annoProperties
            result.SymbolCollection = symbolCollection
            Return result
        End Function
#End Region

#Region "ISQLSyntax"
        ''' <summary>Splits database.owner.table (or owner.table, or table) into its parts.</summary>
        Public Sub ParseTableName(ByVal fullName As String, ByRef dbName As String, ByRef ownerName As String, ByRef tableName As String) Implements ISQLSyntax.ParseTableName
            Dim parts As String() = If(fullName, "").Split("."c)
            dbName = ""
            ownerName = ""
            tableName = parts(parts.Length - 1)
            If parts.Length >= 2 Then ownerName = parts(parts.Length - 2)
            If parts.Length >= 3 Then dbName = parts(parts.Length - 3)
        End Sub
#End Region

#Region "IWorkspaceEdit2"
        ''' <summary>An edit session is a transaction on the file; StopEditing commits or rolls it back.</summary>
        Public Sub StartEditing(ByVal withUndoRedo As Boolean) Implements IWorkspaceEdit.StartEditing
            ' The withUndoRedo argument is ignored in this stub, because an edit session is always
            ' a single SQLite transaction. In ArcObjects, this flag decides whether the edit
            ' operations of the session can be undone and redone.
            If _isBeingEdited Then Throw New COMException("The workspace is already being edited.")
            Execute("BEGIN")
            _isBeingEdited = True
        End Sub

        Public Sub StopEditing(ByVal saveEdits As Boolean) Implements IWorkspaceEdit.StopEditing
            If Not _isBeingEdited Then Throw New COMException("The workspace is not being edited.")
            Execute(If(saveEdits, "COMMIT", "ROLLBACK"))
            _isBeingEdited = False
            _isInEditOperation = False
        End Sub

        Public Function IsBeingEdited() As Boolean Implements IWorkspaceEdit.IsBeingEdited
            Return _isBeingEdited
        End Function

        ''' <summary>An edit operation is a savepoint inside the edit session.</summary>
        Public Sub StartEditOperation() Implements IWorkspaceEdit.StartEditOperation
            If Not _isBeingEdited Then Throw New COMException("The workspace is not being edited.")
            If _isInEditOperation Then Throw New COMException("An edit operation is already open.")
            Execute("SAVEPOINT editoperation")
            _isInEditOperation = True
        End Sub

        Public Sub StopEditOperation() Implements IWorkspaceEdit.StopEditOperation
            If Not _isInEditOperation Then Throw New COMException("No edit operation is open.")
            Execute("RELEASE editoperation")
            _isInEditOperation = False
        End Sub

        Public Sub AbortEditOperation() Implements IWorkspaceEdit.AbortEditOperation
            If Not _isInEditOperation Then Throw New COMException("No edit operation is open.")
            Execute("ROLLBACK TO editoperation")
            Execute("RELEASE editoperation")
            _isInEditOperation = False
        End Sub

        Public ReadOnly Property IsInEditOperation() As Boolean Implements IWorkspaceEdit2.IsInEditOperation
            Get
                Return _isInEditOperation
            End Get
        End Property
#End Region

#Region "IVersionedWorkspace"
        ''' <summary>The versions recorded in GDB_Versions; none when the table is missing.</summary>
        Public ReadOnly Property Versions() As IEnumVersionInfo Implements IVersionedWorkspace.Versions
            Get
                Dim result As New List(Of IVersionInfo)
                If TableExists("GDB_Versions") Then
                    Dim user As String = PropertyValue("USER")
                    For Each row As Object() In ReadRows("SELECT VersionName, Owner, Access FROM GDB_Versions ORDER BY rowid")
                        Dim access As esriVersionAccess = esriVersionAccess.esriVersionAccessPrivate
                        Dim accessText As String = If(IsDBNull(row(2)), "", row(2).ToString.Trim.ToUpperInvariant)
                        If accessText = "PUBLIC" OrElse accessText = "2" Then
                            access = esriVersionAccess.esriVersionAccessPublic
                        ElseIf accessText = "PROTECTED" OrElse accessText = "1" Then
                            access = esriVersionAccess.esriVersionAccessProtected
                        End If
                        Dim owner As String = If(IsDBNull(row(1)), "", CStr(row(1)))
                        result.Add(New VersionInfo(CStr(row(0)), access, user <> "" AndAlso owner.Equals(user, StringComparison.OrdinalIgnoreCase)))
                    Next
                End If
                Return New ESRI.ArcGIS.esriSystem.ListEnumerator(result)
            End Get
        End Property
#End Region

    End Class
#End Region

    Friend Module GeodatabaseSql
        ''' <summary>A table or column name quoted for SQL.</summary>
        Friend Function SqlQuote(ByVal name As String) As String
            Return """" & name.Replace("""", """""") & """"
        End Function
    End Module

#Region "Dataset names, feature datasets, versions"
    Public Class DatasetName
        Implements IDatasetName

        Private _name As String
        Private _type As esriDatasetType
        Private _subsets As List(Of IDatasetName)

        Friend Sub New(ByVal name As String, ByVal type As esriDatasetType, ByVal subsets As List(Of IDatasetName))
            _name = name
            _type = type
            _subsets = If(subsets, New List(Of IDatasetName))
        End Sub

        Public ReadOnly Property Name() As String Implements IDatasetName.Name
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property Type() As esriDatasetType Implements IDatasetName.Type
            Get
                Return _type
            End Get
        End Property

        Public ReadOnly Property SubsetNames() As IEnumDatasetName Implements IDatasetName.SubsetNames
            Get
                Return New ESRI.ArcGIS.esriSystem.ListEnumerator(_subsets)
            End Get
        End Property
    End Class

    ''' <summary>A named dataset of a workspace (a feature dataset, or a table's base).</summary>
    Public Class DatasetBase
        Implements IDataset

        Friend _name As String
        Friend _workspace As Workspace

        Friend Sub New(ByVal name As String, ByVal workspace As Workspace)
            _name = name
            _workspace = workspace
        End Sub

        Public ReadOnly Property Name() As String Implements IDataset.Name
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property Workspace() As IWorkspace Implements IDataset.Workspace
            Get
                Return _workspace
            End Get
        End Property
    End Class

    Public Class FeatureDataset
        Inherits DatasetBase
        Implements IFeatureDataset

        Friend Sub New(ByVal name As String, ByVal workspace As Workspace)
            MyBase.New(name, workspace)
        End Sub
    End Class

    Public Class VersionInfo
        Implements IVersionInfo

        Private _name As String
        Private _access As esriVersionAccess
        Private _isOwner As Boolean

        Friend Sub New(ByVal name As String, ByVal access As esriVersionAccess, ByVal isOwner As Boolean)
            _name = name
            _access = access
            _isOwner = isOwner
        End Sub

        Public ReadOnly Property VersionName() As String Implements IVersionInfo.VersionName
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property Access() As esriVersionAccess Implements IVersionInfo.Access
            Get
                Return _access
            End Get
        End Property

        Public Function IsOwner() As Boolean Implements IVersionInfo.IsOwner
            Return _isOwner
        End Function
    End Class

#End Region

#Region "FieldChecker"
    ''' <summary>Checks a table name: SQL reserved word, invalid characters, invalid first character, length.</summary>
    Public Class FieldCheckerClass
        Implements IFieldChecker

        Private Const MaxNameLength As Integer = 128
        Private Shared ReadOnly ReservedWords As String() = {"ADD", "ALL", "ALTER", "AND", "ANY", "AS", "ASC", "BETWEEN", "BY", "CHECK", "COLUMN", "CREATE", "DATE", "DEFAULT", "DELETE", "DESC", "DISTINCT", "DROP", "EXISTS", "FOR", "FROM", "GROUP", "HAVING", "IN", "INDEX", "INSERT", "INTO", "IS", "JOIN", "KEY", "LIKE", "NOT", "NULL", "OR", "ORDER", "PRIMARY", "REFERENCES", "SELECT", "SET", "TABLE", "TO", "UNION", "UNIQUE", "UPDATE", "USER", "VALUES", "VIEW", "WHERE", "WITH"}

        Private _inputWorkspace As IWorkspace = Nothing

        Public Property InputWorkspace() As IWorkspace Implements IFieldChecker.InputWorkspace
            Get
                Return _inputWorkspace
            End Get
            Set(ByVal value As IWorkspace)
                _inputWorkspace = value
            End Set
        End Property

        ''' <summary>Returns the esriTableNameErrorType flags found and a corrected name.</summary>
        Public Function ValidateTableName(ByVal tableName As String, ByRef fixedName As String) As Integer Implements IFieldChecker.ValidateTableName
            ' This stub ignores InputWorkspace and always applies the same fixed reserved words
            ' and 128-character limit. ArcObjects instead checks the name against the rules of the
            ' input workspace's kind of database, so the flags and corrected name may differ from
            ' those of the library.
            Dim result As Integer = 0
            Dim name As String = If(tableName, "")
            Dim chars As Char() = name.ToCharArray
            For i As Integer = 0 To chars.Length - 1
                If Not (Char.IsLetterOrDigit(chars(i)) OrElse chars(i) = "_"c) Then
                    chars(i) = "_"c
                    result = result Or esriTableNameErrorType.esriHasInvalidCharacter
                End If
            Next
            name = New String(chars)
            If name.Length > 0 AndAlso Not Char.IsLetter(name(0)) Then
                name = "T" & name
                result = result Or esriTableNameErrorType.esriHasInvalidStartingCharacter
            End If
            If Array.IndexOf(ReservedWords, name.ToUpperInvariant) >= 0 Then
                name = name & "_"
                result = result Or esriTableNameErrorType.esriIsSQLReservedWord
            End If
            If name.Length > MaxNameLength Then
                name = name.Substring(0, MaxNameLength)
                result = result Or esriTableNameErrorType.esriInvalidTableNameLength
            End If
            fixedName = name
            Return result
        End Function
    End Class
#End Region

End Namespace
