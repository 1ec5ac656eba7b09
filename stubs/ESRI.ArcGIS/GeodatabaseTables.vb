' Stands in for ArcGIS Desktop's ArcObjects (ESRI.ArcGIS.Geodatabase): tables, feature classes, rows, features,
' cursors, fields, domains, subtypes, filters and selection sets over the tables of a SQLite file
' (see GeodatabaseWorkspace.vb for the file's layout).

Imports System.Collections.Generic
Imports System.Runtime.InteropServices

Namespace ESRI.ArcGIS.Geodatabase

#Region "ObjectClass (a table)"
    ''' <summary>A table of the file: its columns are the fields, its rows are read and written through SQL.</summary>
    Public Class ObjectClass
        Inherits DatasetBase
        Implements ITable, IObjectClass, ISubtypes, IDatasetEdit

        Friend _fields As Global.ESRI.ArcGIS.Geodatabase.Fields
        Friend _oidIndex As Integer = -1
        Private _subtypeFieldName As String = ""
        Private _subtypes As New List(Of KeyValuePair(Of Integer, String))
        Private _defaultSubtypeCode As Integer = 0

        Friend Sub New(ByVal workspace As Workspace, ByVal name As String)
            MyBase.New(name, workspace)
            Dim columns As List(Of Object()) = workspace.Columns(name)
            Dim oidName As String = Nothing
            For Each column As Object() In columns
                If CStr(column(0)).Equals("OBJECTID", StringComparison.OrdinalIgnoreCase) Then oidName = CStr(column(0))
            Next
            If oidName Is Nothing Then
                For Each column As Object() In columns
                    If CInt(column(2)) = 1 AndAlso CStr(column(1)).Trim.ToUpperInvariant = "INTEGER" Then oidName = CStr(column(0))
                Next
            End If
            Dim list As New List(Of IField)
            For Each column As Object() In columns
                Dim columnName As String = CStr(column(0))
                Dim isOid As Boolean = columnName.Equals(oidName)
                If isOid Then _oidIndex = list.Count
                list.Add(New Field(columnName, CStr(column(1)), isOid, workspace.FieldDomain(name, columnName, Nothing)))
            Next
            _fields = New Global.ESRI.ArcGIS.Geodatabase.Fields(list)
            If workspace.TableExists("GDB_Subtypes") Then
                For Each row As Object() In workspace.ReadRows("SELECT SubtypeField, SubtypeCode, SubtypeName, IsDefault FROM GDB_Subtypes WHERE upper(TableName) = upper(@p0) ORDER BY rowid", name)
                    _subtypeFieldName = CStr(row(0))
                    _subtypes.Add(New KeyValuePair(Of Integer, String)(Convert.ToInt32(row(1)), CStr(row(2))))
                    If Not IsDBNull(row(3)) AndAlso Convert.ToInt32(row(3)) <> 0 Then _defaultSubtypeCode = Convert.ToInt32(row(1))
                Next
            End If
        End Sub

#Region "Rows"
        ''' <summary>The SQL expression of the OID: the OID column, else the rowid.</summary>
        Friend ReadOnly Property OidExpression() As String
            Get
                If _oidIndex >= 0 Then Return SqlQuote(_fields.Field(_oidIndex).Name)
                Return "rowid"
            End Get
        End Property

        Friend Overridable Function NewRow(ByVal oid As Integer, ByVal values As Object()) As Row
            Return New Row(Me, oid, values)
        End Function

        Friend Overridable Function Matches(ByVal row As Row, ByVal filter As IQueryFilter) As Boolean
            Return True
        End Function

        ''' <summary>Rows matching the filter's where clause (and geometry), optionally only the given OIDs, by OID.</summary>
        Friend Function ReadRows(ByVal filter As IQueryFilter, ByVal oids As ICollection(Of Integer)) As List(Of Row)
            ' Shapes are read as text: the provider reads "5 5" in a column declared POINT (it holds "INT") as 5.
            Dim columns As New List(Of String)
            For i As Integer = 0 To _fields.FieldCount - 1
                Dim column As String = SqlQuote(_fields.Field(i).Name)
                columns.Add(If(_fields.Field(i).Type = esriFieldType.esriFieldTypeGeometry, "CAST(" & column & " AS TEXT)", column))
            Next
            Dim sql As String = "SELECT " & OidExpression & ", " & String.Join(", ", columns.ToArray) & " FROM " & SqlQuote(_name)
            Dim where As String = If(filter Is Nothing, "", filter.WhereClause)
            If Not String.IsNullOrEmpty(where) AndAlso where.Trim <> "" Then sql &= " WHERE " & where
            sql &= " ORDER BY " & OidExpression
            Dim result As New List(Of Row)
            For Each record As Object() In _workspace.ReadRows(sql)
                Dim oid As Integer = Convert.ToInt32(record(0))
                If oids IsNot Nothing AndAlso Not oids.Contains(oid) Then Continue For
                Dim values(_fields.FieldCount - 1) As Object
                For i As Integer = 0 To values.Length - 1
                    values(i) = ToFieldValue(i, record(i + 1))
                Next
                Dim row As Row = NewRow(oid, values)
                If filter Is Nothing OrElse Matches(row, filter) Then result.Add(row)
            Next
            Return result
        End Function

        ''' <summary>Converts a value to the type of field i (DBNull for none; shapes parsed from their text).</summary>
        Friend Overridable Function ToFieldValue(ByVal index As Integer, ByVal value As Object) As Object
            If value Is Nothing OrElse IsDBNull(value) Then Return DBNull.Value
            Select Case _fields.Field(index).Type
                Case esriFieldType.esriFieldTypeSmallInteger
                    Return CShort(value)
                Case esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeOID
                    Return CInt(value)
                Case esriFieldType.esriFieldTypeSingle
                    Return CSng(value)
                Case esriFieldType.esriFieldTypeDouble
                    Return CDbl(value)
                Case esriFieldType.esriFieldTypeDate
                    Return CDate(value)
                Case esriFieldType.esriFieldTypeString, esriFieldType.esriFieldTypeGUID, esriFieldType.esriFieldTypeGlobalID, esriFieldType.esriFieldTypeXML
                    Return value.ToString
                Case Else
                    Return value
            End Select
        End Function

        ''' <summary>Inserts an empty row and returns its OID.</summary>
        Friend Function InsertEmptyRow() As Integer
            If _oidIndex >= 0 Then
                Dim oid As Integer = Convert.ToInt32(_workspace.ReadRows("SELECT COALESCE(MAX(" & OidExpression & "), 0) + 1 FROM " & SqlQuote(_name))(0)(0))
                _workspace.Execute("INSERT INTO " & SqlQuote(_name) & " (" & OidExpression & ") VALUES (@p0)", oid)
                Return oid
            End If
            _workspace.Execute("INSERT INTO " & SqlQuote(_name) & " DEFAULT VALUES")
            Return Convert.ToInt32(_workspace.ReadRows("SELECT last_insert_rowid()")(0)(0))
        End Function

        Friend Sub StoreRow(ByVal row As Row)
            Dim assignments As New List(Of String)
            Dim values As New List(Of Object)
            For i As Integer = 0 To _fields.FieldCount - 1
                If i = _oidIndex Then Continue For
                assignments.Add(SqlQuote(_fields.Field(i).Name) & " = @p" & values.Count)
                Dim value As Object = row._values(i)
                If TypeOf value Is ESRI.ArcGIS.Geometry.IGeometry Then value = GeometryText.ToText(CType(value, ESRI.ArcGIS.Geometry.IGeometry))
                values.Add(value)
            Next
            If assignments.Count = 0 Then Return
            values.Add(row._oid)
            _workspace.Execute("UPDATE " & SqlQuote(_name) & " SET " & String.Join(", ", assignments.ToArray) & " WHERE " & OidExpression & " = @p" & (values.Count - 1), values.ToArray)
        End Sub

        Friend Sub DeleteRow(ByVal row As Row)
            _workspace.Execute("DELETE FROM " & SqlQuote(_name) & " WHERE " & OidExpression & " = @p0", row._oid)
        End Sub
#End Region

#Region "ITable, IClass"
        Public ReadOnly Property Fields() As IFields Implements IClass.Fields
            Get
                Return _fields
            End Get
        End Property

        ''' <summary>
        ''' Always Nothing in this stub, whereas ArcObjects gives the UID of the class's COM
        ''' component here, so a caller that compares or stores this value gets nothing to work
        ''' with.
        ''' </summary>
        Public ReadOnly Property CLSID() As ESRI.ArcGIS.esriSystem.UID Implements IClass.CLSID
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Nothing for every class in this stub, annotation classes included, while ArcObjects
        ''' gives the UID of the class extension for a class that has one, such as an annotation
        ''' class.
        ''' </summary>
        Public ReadOnly Property EXTCLSID() As ESRI.ArcGIS.esriSystem.UID Implements IClass.EXTCLSID
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>A table has no class extension; an annotation class has its annotation class extension.</summary>
        Public Overridable ReadOnly Property Extension() As Object Implements IClass.Extension
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' The recycling argument is ignored: every row is its own object, all read in one pass
        ''' before the cursor is returned, whereas an ArcObjects recycling cursor hands back the
        ''' same row object refilled on each NextRow.
        ''' </summary>
        Public Function Search(ByVal queryFilter As IQueryFilter, ByVal recycling As Boolean) As ICursor Implements ITable.Search
            Return New ESRI.ArcGIS.esriSystem.ListEnumerator(ReadRows(queryFilter, Nothing))
        End Function

        Public Function RowCount(ByVal queryFilter As IQueryFilter) As Integer Implements ITable.RowCount
            Return ReadRows(queryFilter, Nothing).Count
        End Function
#End Region

#Region "IDatasetEdit"
        Public Function IsBeingEdited() As Boolean Implements IDatasetEdit.IsBeingEdited
            Return _workspace.IsBeingEdited
        End Function
#End Region

#Region "ISubtypes"
        Public ReadOnly Property HasSubtype() As Boolean Implements ISubtypes.HasSubtype
            Get
                Return _subtypeFieldName <> ""
            End Get
        End Property

        Public Property SubtypeFieldName() As String Implements ISubtypes.SubtypeFieldName
            Get
                Return _subtypeFieldName
            End Get
            Set(ByVal value As String)
                _subtypeFieldName = If(value, "")
            End Set
        End Property

        Public ReadOnly Property SubtypeFieldIndex() As Integer Implements ISubtypes.SubtypeFieldIndex
            Get
                If _subtypeFieldName = "" Then Return -1
                Return _fields.FindField(_subtypeFieldName)
            End Get
        End Property

        Public ReadOnly Property Subtypes() As IEnumSubtype Implements ISubtypes.Subtypes
            Get
                Return New ESRI.ArcGIS.esriSystem.ListEnumerator(_subtypes)
            End Get
        End Property

        Public Property DefaultSubtypeCode() As Integer Implements ISubtypes.DefaultSubtypeCode
            Get
                Return _defaultSubtypeCode
            End Get
            Set(ByVal value As Integer)
                _defaultSubtypeCode = value
                If _workspace.TableExists("GDB_Subtypes") Then
                    _workspace.Execute("UPDATE GDB_Subtypes SET IsDefault = (SubtypeCode = @p1) WHERE upper(TableName) = upper(@p0)", _name, value)
                End If
            End Set
        End Property

        ''' <summary>Adds a subtype to the class and records it in GDB_Subtypes.</summary>
        Public Sub AddSubtype(ByVal subtypeCode As Integer, ByVal subtypeName As String) Implements ISubtypes.AddSubtype
            If _subtypeFieldName = "" Then Throw New COMException("The class has no subtype field.")
            If _subtypes.Exists(Function(s) s.Key = subtypeCode) Then Throw New COMException("The subtype code " & subtypeCode & " already exists.")
            _subtypes.Add(New KeyValuePair(Of Integer, String)(subtypeCode, subtypeName))
            _workspace.Execute("CREATE TABLE IF NOT EXISTS GDB_Subtypes (TableName TEXT, SubtypeField TEXT, SubtypeCode INTEGER, SubtypeName TEXT, IsDefault INTEGER)")
            _workspace.Execute("INSERT INTO GDB_Subtypes (TableName, SubtypeField, SubtypeCode, SubtypeName, IsDefault) VALUES (@p0, @p1, @p2, @p3, @p4)", _name, _subtypeFieldName, subtypeCode, subtypeName, If(subtypeCode = _defaultSubtypeCode, 1, 0))
        End Sub

        Public ReadOnly Property Domain(ByVal subtypeCode As Integer, ByVal fieldName As String) As IDomain Implements ISubtypes.Domain
            Get
                Return _workspace.FieldDomain(_name, fieldName, subtypeCode)
            End Get
        End Property
#End Region

    End Class

    ''' <summary>A table with a shape column.</summary>
    Public Class FeatureClass
        Inherits ObjectClass
        Implements IFeatureClass, IGeoDataset

        Friend _shapeIndex As Integer = -1
        Private _shapeType As ESRI.ArcGIS.Geometry.esriGeometryType
        Private _featureType As esriFeatureType = esriFeatureType.esriFTSimple

        ''' <summary>The class's spatial reference, as a caller sets it (the file holds none).</summary>
        Public Property SpatialReference() As ESRI.ArcGIS.Geometry.ISpatialReference Implements IGeoDataset.SpatialReference
        ''' <summary>The annotation classes and symbols CreateAnnotationClass was given.</summary>
        Public Property AnnoProperties() As Object = Nothing
        Public Property SymbolCollection() As Object = Nothing

        Friend Sub New(ByVal workspace As Workspace, ByVal name As String)
            MyBase.New(workspace, name)
            For i As Integer = 0 To _fields.FieldCount - 1
                Dim fld As Field = CType(_fields.Field(i), Field)
                If fld.Type = esriFieldType.esriFieldTypeGeometry Then
                    _shapeIndex = i
                    _shapeType = fld.ShapeType
                    If fld.IsAnnotation Then _featureType = esriFeatureType.esriFTAnnotation
                    Exit For
                End If
            Next
        End Sub

        Public Overrides ReadOnly Property Extension() As Object
            Get
                If _featureType = esriFeatureType.esriFTAnnotation Then Return New AnnotationClassExtension(Me)
                Return Nothing
            End Get
        End Property

        Friend Overrides Function NewRow(ByVal oid As Integer, ByVal values As Object()) As Row
            Return New Feature(Me, oid, values)
        End Function

        Friend Overrides Function ToFieldValue(ByVal index As Integer, ByVal value As Object) As Object
            If index = _shapeIndex AndAlso TypeOf value Is String Then
                Dim shape As ESRI.ArcGIS.Geometry.IGeometry = GeometryText.FromText(CStr(value), _shapeType)
                If shape IsNot Nothing AndAlso SpatialReference IsNot Nothing Then shape.SpatialReference = SpatialReference
                If shape Is Nothing Then Return DBNull.Value
                Return shape
            End If
            Return MyBase.ToFieldValue(index, value)
        End Function

        ''' <summary>A spatial filter keeps the features whose shape intersects its geometry.</summary>
        Friend Overrides Function Matches(ByVal row As Row, ByVal filter As IQueryFilter) As Boolean
            Dim spatialFilter As ISpatialFilter = TryCast(filter, ISpatialFilter)
            ' SpatialRel and GeometryField are never read, so every spatial filter is tested as an
            ' intersection with the class's own shape column, whereas ArcObjects applies the
            ' relation and the field that the filter names.
            If spatialFilter Is Nothing OrElse spatialFilter.Geometry Is Nothing Then Return True
            Dim shape As ESRI.ArcGIS.Geometry.IGeometry = TryCast(row._values(_shapeIndex), ESRI.ArcGIS.Geometry.IGeometry)
            If shape Is Nothing Then Return False
            Return GeometryText.Intersects(shape, spatialFilter.Geometry)
        End Function

        Public ReadOnly Property ShapeType() As ESRI.ArcGIS.Geometry.esriGeometryType Implements IFeatureClass.ShapeType
            Get
                Return _shapeType
            End Get
        End Property

        Public ReadOnly Property FeatureType() As esriFeatureType Implements IFeatureClass.FeatureType
            Get
                Return _featureType
            End Get
        End Property

        Public ReadOnly Property ShapeFieldName() As String Implements IFeatureClass.ShapeFieldName
            Get
                Return _fields.Field(_shapeIndex).Name
            End Get
        End Property

        ''' <summary>
        ''' Recycling is ignored here too, so features from this cursor stay valid after the next
        ''' call, unlike those from a recycling ArcObjects cursor.
        ''' </summary>
        Public Function SearchFeatures(ByVal filter As IQueryFilter, ByVal recycling As Boolean) As IFeatureCursor Implements IFeatureClass.Search
            Return New ESRI.ArcGIS.esriSystem.ListEnumerator(ReadRows(filter, Nothing))
        End Function

        ''' <summary>Inserts a new row at once, as the geodatabase does, so the feature has its OID.</summary>
        Public Function CreateFeature() As IFeature Implements IFeatureClass.CreateFeature
            Dim oid As Integer = InsertEmptyRow()
            Dim values(_fields.FieldCount - 1) As Object
            For i As Integer = 0 To values.Length - 1
                values(i) = DBNull.Value
            Next
            If _oidIndex >= 0 Then values(_oidIndex) = oid
            Return New Feature(Me, oid, values)
        End Function
    End Class

    ''' <summary>
    ''' The annotation class extension of an annotation class: the symbols and annotation classes CreateAnnotationClass
    ''' was given (an empty symbol collection for none), the reference scale and units the file holds in
    ''' GDB_AnnotationClasses (0 and unknown units for none).
    ''' </summary>
    Public Class AnnotationClassExtension
        Implements ESRI.ArcGIS.Carto.IAnnotationClassExtension

        Private _class As FeatureClass
        Private _referenceScale As Double = 0
        Private _units As ESRI.ArcGIS.esriSystem.esriUnits = ESRI.ArcGIS.esriSystem.esriUnits.esriUnknownUnits

        Friend Sub New(ByVal featureClass As FeatureClass)
            _class = featureClass
            If _class._workspace.TableExists("GDB_AnnotationClasses") Then
                For Each row As Object() In _class._workspace.ReadRows("SELECT ReferenceScale, Units FROM GDB_AnnotationClasses WHERE upper(ClassName) = upper(@p0)", _class._name)
                    _referenceScale = Convert.ToDouble(row(0))
                    _units = CType(Convert.ToInt32(row(1)), ESRI.ArcGIS.esriSystem.esriUnits)
                Next
            End If
        End Sub

        Public ReadOnly Property SymbolCollection() As ESRI.ArcGIS.Display.ISymbolCollection Implements ESRI.ArcGIS.Carto.IAnnotationClassExtension.SymbolCollection
            Get
                Return If(TryCast(_class.SymbolCollection, ESRI.ArcGIS.Display.ISymbolCollection), New ESRI.ArcGIS.Display.SymbolCollectionClass)
            End Get
        End Property

        Public ReadOnly Property ReferenceScale() As Double Implements ESRI.ArcGIS.Carto.IAnnotationClassExtension.ReferenceScale
            Get
                Return _referenceScale
            End Get
        End Property

        Public ReadOnly Property ReferenceScaleUnits() As ESRI.ArcGIS.esriSystem.esriUnits Implements ESRI.ArcGIS.Carto.IAnnotationClassExtension.ReferenceScaleUnits
            Get
                Return _units
            End Get
        End Property

        Public ReadOnly Property AnnoProperties() As ESRI.ArcGIS.Carto.IAnnotateLayerPropertiesCollection Implements ESRI.ArcGIS.Carto.IAnnotationClassExtension.AnnoProperties
            Get
                Return TryCast(_class.AnnoProperties, ESRI.ArcGIS.Carto.IAnnotateLayerPropertiesCollection)
            End Get
        End Property
    End Class
#End Region

#Region "Rows, features, cursors"
    Public Class Row
        Implements IRow, IObject

        Friend _class As ObjectClass
        Friend _oid As Integer
        Friend _values As Object()

        Friend Sub New(ByVal objectClass As ObjectClass, ByVal oid As Integer, ByVal values As Object())
            _class = objectClass
            _oid = oid
            _values = values
        End Sub

        Public Property Value(ByVal index As Integer) As Object Implements IRowBuffer.Value
            Get
                Return _values(index)
            End Get
            Set(ByVal newValue As Object)
                _values(index) = _class.ToFieldValue(index, newValue)
            End Set
        End Property

        Public ReadOnly Property Fields() As IFields Implements IRowBuffer.Fields
            Get
                Return _class._fields
            End Get
        End Property

        Public ReadOnly Property [Class]() As IObjectClass Implements IObject.Class
            Get
                Return _class
            End Get
        End Property

        Public ReadOnly Property OID() As Integer Implements IRow.OID
            Get
                Return _oid
            End Get
        End Property

        ''' <summary>Writes the row's values to the file.</summary>
        Public Sub Store() Implements IRow.Store
            _class.StoreRow(Me)
        End Sub

        Public Sub Delete() Implements IRow.Delete
            _class.DeleteRow(Me)
        End Sub
    End Class

    Public Class Feature
        Inherits Row
        Implements IFeature

        Friend Sub New(ByVal featureClass As FeatureClass, ByVal oid As Integer, ByVal values As Object())
            MyBase.New(featureClass, oid, values)
        End Sub

        Private ReadOnly Property ShapeIndex() As Integer
            Get
                Return CType(_class, FeatureClass)._shapeIndex
            End Get
        End Property

        Public Property Shape() As ESRI.ArcGIS.Geometry.IGeometry Implements IFeature.Shape
            Get
                Return TryCast(_values(ShapeIndex), ESRI.ArcGIS.Geometry.IGeometry)
            End Get
            Set(ByVal newShape As ESRI.ArcGIS.Geometry.IGeometry)
                _values(ShapeIndex) = If(newShape Is Nothing, CObj(DBNull.Value), newShape)
            End Set
        End Property

        ''' <summary>A new geometry with the shape's coordinates.</summary>
        Public ReadOnly Property ShapeCopy() As ESRI.ArcGIS.Geometry.IGeometry Implements IFeature.ShapeCopy
            Get
                If Shape Is Nothing Then Return Nothing
                Return TryCast(_class.ToFieldValue(ShapeIndex, GeometryText.ToText(Shape)), ESRI.ArcGIS.Geometry.IGeometry)
            End Get
        End Property

        Public ReadOnly Property Extent() As ESRI.ArcGIS.Geometry.IEnvelope Implements IFeature.Extent
            Get
                If Shape Is Nothing Then Return Nothing
                Return Shape.Envelope
            End Get
        End Property

        Public ReadOnly Property FeatureType() As esriFeatureType Implements IFeature.FeatureType
            Get
                Return CType(_class, FeatureClass).FeatureType
            End Get
        End Property
    End Class

#End Region

#Region "Filters and selection sets"
    Public Class SpatialFilter
        Implements ISpatialFilter

        Private _outputSpatialReferences As New Dictionary(Of String, ESRI.ArcGIS.Geometry.ISpatialReference)(StringComparer.OrdinalIgnoreCase)

        Public Property WhereClause() As String = "" Implements IQueryFilter.WhereClause
        Public Property Geometry() As ESRI.ArcGIS.Geometry.IGeometry = Nothing Implements ISpatialFilter.Geometry
        Public Property GeometryField() As String = "" Implements ISpatialFilter.GeometryField
        Public Property SpatialRel() As esriSpatialRelEnum = esriSpatialRelEnum.esriSpatialRelIntersects Implements ISpatialFilter.SpatialRel

        ''' <summary>
        ''' Kept per field but never read by ReadRows, so fetched shapes carry the class's spatial
        ''' reference; ArcObjects projects fetched geometries into the reference set here.
        ''' </summary>
        Public Property OutputSpatialReference(ByVal fieldName As String) As ESRI.ArcGIS.Geometry.ISpatialReference Implements IQueryFilter.OutputSpatialReference
            Get
                Dim result As ESRI.ArcGIS.Geometry.ISpatialReference = Nothing
                _outputSpatialReferences.TryGetValue(fieldName, result)
                Return result
            End Get
            Set(ByVal value As ESRI.ArcGIS.Geometry.ISpatialReference)
                _outputSpatialReferences(fieldName) = value
            End Set
        End Property
    End Class

    ''' <summary>A set of OIDs of one table.</summary>
    Public Class SelectionSet
        Implements ISelectionSet2

        Private _table As ObjectClass
        Private _oids As New List(Of Integer)

        Public Sub New(ByVal table As ITable)
            _table = CType(table, ObjectClass)
        End Sub

        Public ReadOnly Property Count() As Integer Implements ISelectionSet.Count
            Get
                Return _oids.Count
            End Get
        End Property

        Public Sub Add(ByVal OID As Integer) Implements ISelectionSet.Add
            If Not _oids.Contains(OID) Then _oids.Add(OID)
        End Sub

        Public ReadOnly Property IDs() As IEnumIDs Implements ISelectionSet.IDs
            Get
                Return New ESRI.ArcGIS.esriSystem.ListEnumerator(_oids)
            End Get
        End Property

        ''' <summary>
        ''' Recycling is ignored, as in ObjectClass.Search: the cursor holds separate rows read at
        ''' once.
        ''' </summary>
        Public Sub Search(ByVal queryFilter As IQueryFilter, ByVal recycling As Boolean, ByRef cursor As ICursor) Implements ISelectionSet2.Search
            cursor = New ESRI.ArcGIS.esriSystem.ListEnumerator(_table.ReadRows(queryFilter, _oids))
        End Sub
    End Class

#End Region

#Region "Fields, domains, subtypes"
    Public Class Fields
        Implements IFields2

        Private _fields As List(Of IField)

        Friend Sub New(ByVal fields As List(Of IField))
            _fields = fields
        End Sub

        Public ReadOnly Property FieldCount() As Integer Implements IFields.FieldCount
            Get
                Return _fields.Count
            End Get
        End Property

        Public ReadOnly Property Field(ByVal index As Integer) As IField Implements IFields.Field
            Get
                Return _fields(index)
            End Get
        End Property

        Public Function FindField(ByVal name As String) As Integer Implements IFields.FindField
            Return _fields.FindIndex(Function(f) f.Name.Equals(name, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>Compares the last part of qualified names (owner.table.field), ignoring case.</summary>
        Public Sub FindFieldIgnoreQualification(ByVal sqlSyntax As ISQLSyntax, ByVal name As String, ByRef index As Integer) Implements IFields2.FindFieldIgnoreQualification
            ' The sqlSyntax argument is not used: names are split on dots here, whereas ArcObjects
            ' parses qualified names with the syntax it is given.
            Dim wanted As String = Unqualified(name)
            index = _fields.FindIndex(Function(f) Unqualified(f.Name).Equals(wanted, StringComparison.OrdinalIgnoreCase))
        End Sub

        Private Shared Function Unqualified(ByVal name As String) As String
            Dim parts As String() = If(name, "").Split("."c)
            Return parts(parts.Length - 1)
        End Function
    End Class

    Public Class Field
        Implements IField2

        Private _name As String
        Private _type As esriFieldType
        Private _length As Integer
        Private _domain As IDomain
        Private _geometryDef As GeometryDef = Nothing
        Friend ShapeType As ESRI.ArcGIS.Geometry.esriGeometryType
        Friend IsAnnotation As Boolean = False

        ''' <summary>The field of a column, from its declared SQLite type (see GeodatabaseWorkspace.vb).</summary>
        Friend Sub New(ByVal name As String, ByVal declaredType As String, ByVal isOid As Boolean, ByVal domain As IDomain)
            _name = name
            _domain = domain
            Dim declared As String = declaredType.Trim.ToUpperInvariant
            Dim baseType As String = declared
            _length = 0
            Dim bracket As Integer = declared.IndexOf("(")
            If bracket >= 0 Then
                baseType = declared.Substring(0, bracket).Trim
                Dim inner As String = declared.Substring(bracket + 1).TrimEnd(")"c).Split(","c)(0).Trim
                Integer.TryParse(inner, _length)
            End If
            Dim words As String() = baseType.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            Dim word As String = If(words.Length > 0, words(0), "")
            If isOid Then
                _type = esriFieldType.esriFieldTypeOID
            ElseIf Workspace.IsShapeType(word) Then
                _type = esriFieldType.esriFieldTypeGeometry
                Select Case word
                    Case "POINT" : ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint
                    Case "MULTIPOINT" : ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryMultipoint
                    Case "POLYLINE" : ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline
                    Case Else : ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon
                End Select
                IsAnnotation = (word = "ANNOTATION")
                _geometryDef = New GeometryDef(words.Length > 1 AndAlso words(1) = "Z")
            Else
                Select Case word
                    Case "SMALLINT", "SHORT", "INT2"
                        _type = esriFieldType.esriFieldTypeSmallInteger
                    Case "INT", "INTEGER", "LONG", "BIGINT"
                        _type = esriFieldType.esriFieldTypeInteger
                    Case "SINGLE", "FLOAT"
                        _type = esriFieldType.esriFieldTypeSingle
                    Case "REAL", "DOUBLE", "NUMERIC", "DECIMAL", "NUMBER"
                        _type = esriFieldType.esriFieldTypeDouble
                    Case "DATE", "DATETIME", "TIMESTAMP"
                        _type = esriFieldType.esriFieldTypeDate
                    Case "BLOB"
                        _type = esriFieldType.esriFieldTypeBlob
                    Case "GUID"
                        _type = esriFieldType.esriFieldTypeGUID
                    Case "GLOBALID"
                        _type = esriFieldType.esriFieldTypeGlobalID
                    Case "XML"
                        _type = esriFieldType.esriFieldTypeXML
                    Case "RASTER"
                        _type = esriFieldType.esriFieldTypeRaster
                    Case Else
                        _type = esriFieldType.esriFieldTypeString
                        If _length <= 0 Then _length = 255
                End Select
            End If
            If _type <> esriFieldType.esriFieldTypeString Then
                Select Case _type
                    Case esriFieldType.esriFieldTypeSmallInteger : _length = 2
                    Case esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeOID, esriFieldType.esriFieldTypeSingle : _length = 4
                    Case esriFieldType.esriFieldTypeDouble, esriFieldType.esriFieldTypeDate : _length = 8
                    Case Else : _length = 0
                End Select
            End If
        End Sub

        ''' <summary>The declared SQLite type that gives back a field type (and string length).</summary>
        Friend Shared Function DeclaredType(ByVal type As esriFieldType, ByVal length As Integer) As String
            Select Case type
                Case esriFieldType.esriFieldTypeOID : Return "INTEGER PRIMARY KEY"
                Case esriFieldType.esriFieldTypeSmallInteger : Return "SMALLINT"
                Case esriFieldType.esriFieldTypeInteger : Return "INTEGER"
                Case esriFieldType.esriFieldTypeSingle : Return "SINGLE"
                Case esriFieldType.esriFieldTypeDouble : Return "DOUBLE"
                Case esriFieldType.esriFieldTypeDate : Return "DATETIME"
                Case esriFieldType.esriFieldTypeBlob : Return "BLOB"
                Case esriFieldType.esriFieldTypeGUID : Return "GUID"
                Case esriFieldType.esriFieldTypeGlobalID : Return "GLOBALID"
                Case esriFieldType.esriFieldTypeXML : Return "XML"
                Case esriFieldType.esriFieldTypeRaster : Return "RASTER"
                Case Else : Return "VARCHAR(" & If(length > 0, length, 255) & ")"
            End Select
        End Function

        Public ReadOnly Property Name() As String Implements IField.Name
            Get
                Return _name
            End Get
        End Property

        ''' <summary>
        ''' Always the field's name in this stub, while an ArcObjects field can carry an alias that
        ''' differs from its name.
        ''' </summary>
        Public ReadOnly Property AliasName() As String Implements IField.AliasName
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property Type() As esriFieldType Implements IField.Type
            Get
                Return _type
            End Get
        End Property

        Public ReadOnly Property Length() As Integer Implements IField.Length
            Get
                Return _length
            End Get
        End Property

        Public ReadOnly Property Editable() As Boolean Implements IField.Editable
            Get
                Return _type <> esriFieldType.esriFieldTypeOID
            End Get
        End Property

        Public ReadOnly Property Domain() As IDomain Implements IField.Domain
            Get
                Return _domain
            End Get
        End Property

        Public ReadOnly Property GeometryDef() As IGeometryDef Implements IField.GeometryDef
            Get
                Return _geometryDef
            End Get
        End Property
    End Class

    Public Class GeometryDef
        Implements IGeometryDef

        Private _hasZ As Boolean

        Friend Sub New(ByVal hasZ As Boolean)
            _hasZ = hasZ
        End Sub

        Public ReadOnly Property HasZ() As Boolean Implements IGeometryDef.HasZ
            Get
                Return _hasZ
            End Get
        End Property
    End Class

    ''' <summary>A coded-value domain read from GDB_CodedDomains.</summary>
    Public Class CodedValueDomain
        Implements ICodedValueDomain

        Private _name As String
        Private _codes As New List(Of Object)
        Private _names As New List(Of String)

        Friend Sub New(ByVal name As String, ByVal rows As List(Of Object()))
            _name = name
            For Each row As Object() In rows
                Dim code As Object = row(0)
                If TypeOf code Is Long AndAlso CLng(code) >= Integer.MinValue AndAlso CLng(code) <= Integer.MaxValue Then code = CInt(code)
                _codes.Add(code)
                _names.Add(If(IsDBNull(row(1)), "", CStr(row(1))))
            Next
        End Sub

        Public ReadOnly Property DomainName() As String Implements IDomain.Name
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property CodeCount() As Integer Implements ICodedValueDomain.CodeCount
            Get
                Return _codes.Count
            End Get
        End Property

        Public ReadOnly Property Name(ByVal index As Integer) As String Implements ICodedValueDomain.Name
            Get
                Return _names(index)
            End Get
        End Property

        Public ReadOnly Property Value(ByVal index As Integer) As Object Implements ICodedValueDomain.Value
            Get
                Return _codes(index)
            End Get
        End Property
    End Class

#End Region

End Namespace
