Imports System.Xml.Serialization
Imports ESRI.ArcGIS.Geodatabase

Namespace Farms

  ''' <summary>
  ''' One polygon feature class taking part in the FARMS overlay: where it is (geodatabase,
  ''' connection, version, login), what it is (LayerIdentifier, and the LayerType that follows it)
  ''' and which of its fields go into the Overlay results table. Stored in the setup table as XML.
  ''' </summary>
  Public Class FarmsOverlayLayer

#Region "Class Level Members"
    ''' <summary>
    ''' The layer type of each identifier that the overlay layer dialog offers.
    ''' </summary>
    Private Shared ReadOnly _layerTypes As New Dictionary(Of String, FarmsLayerType)(StringComparer.OrdinalIgnoreCase) From {
      {"Parcels", FarmsLayerType.ParcelLayer}, {"Soils", FarmsLayerType.SoilsLayer}, {"Landuse", FarmsLayerType.LanduseLayer},
      {"Linear", FarmsLayerType.LinearLayer}, {"Modifier", FarmsLayerType.ModifierLayer}, {"Spots", FarmsLayerType.SpotsLayer},
      {"Drainage Districts", FarmsLayerType.DrainageDistrictsLayer}, {"Flood", FarmsLayerType.FloodLayer},
      {"Landcover", FarmsLayerType.LandcoverLayer}, {"CRP", FarmsLayerType.CRPLayer}}

    ''' <summary>
    ''' Separates the entries of the plain stored form read by Deserialize.
    ''' </summary>
    Public Const PlainDelimiter As Char = "|"c

    ' connection properties of a remote geodatabase that ConnectionInfo holds
    Private Shared ReadOnly _connectionKeys As String() = {"SERVER", "INSTANCE", "DATABASE"}

    Private _workspace As IWorkspace = Nothing
#End Region

#Region "Class Constructor(s)"
    Public Sub New()
    End Sub

    ''' <summary>
    ''' A layer for featureClass: its workspace's connection and the fields usable in the overlay.
    ''' </summary>
    Public Sub New(ByVal featureClass As IFeatureClass)
      Dim dataset As IDataset = DirectCast(featureClass, IDataset)
      Dim workspace As IWorkspace = dataset.Workspace
      Me.FeatureclassName = dataset.Name
      Me.GDBType = workspace.Type
      If Me.GDBType = esriWorkspaceType.esriRemoteDatabaseWorkspace Then
        Me.GDBDescription = "Remote Database"
        Dim properties As ESRI.ArcGIS.esriSystem.IPropertySet = workspace.ConnectionProperties
        Dim pairs As New List(Of String)
        For Each key As String In _connectionKeys
          pairs.Add(String.Concat(key, "=", Convert.ToString(properties.GetProperty(key))))
        Next
        Me.ConnectionInfo = String.Join(";", pairs)
        Me.FeatureclassVersion = Convert.ToString(properties.GetProperty("VERSION"))
        Me.IsOSAuthentication = Convert.ToString(properties.GetProperty("AUTHENTICATION_MODE")).Equals("OSA", StringComparison.OrdinalIgnoreCase)
      Else
        Me.GDBDescription = "Personal Geodatabase"
        Me.ConnectionInfo = workspace.PathName
      End If
      ReadFields(featureClass)
    End Sub
#End Region

#Region "Public Properties"
    Public Property LayerIdentifier As String = ""

    ''' <summary>
    ''' Follows LayerIdentifier: "Parcels", "Soils", "Landuse", ... give their type, any other
    ''' identifier Other.
    ''' </summary>
    <XmlIgnore()> Public ReadOnly Property LayerType As FarmsLayerType
      Get
        Dim result As FarmsLayerType = FarmsLayerType.Other
        If Not LayerIdentifier Is Nothing AndAlso _layerTypes.TryGetValue(LayerIdentifier.Trim, result) Then Return result
        Return FarmsLayerType.Other
      End Get
    End Property

    Public Property GDBType As esriWorkspaceType = esriWorkspaceType.esriLocalDatabaseWorkspace
    Public Property GDBDescription As String = ""
    ''' <summary>
    ''' The geodatabase file of a local geodatabase; for a remote one its connection properties
    ''' without login and version, as SERVER=...;INSTANCE=...;DATABASE=...
    ''' </summary>
    Public Property ConnectionInfo As String = ""
    Public Property FeatureclassName As String = ""
    Public Property FeatureclassVersion As String = ""
    Public Property Username As String = ""
    Public Property Password As String = ""
    Public Property IsOSAuthentication As Boolean = False
    Public Property LabelField As String = ""
    Public Property Fields As New FarmsOverlayFields

    ''' <summary>
    ''' How the layer logs in, as the overlay layer grid shows it.
    ''' </summary>
    <XmlIgnore()> Public ReadOnly Property AuthenticationType As String
      Get
        If Not GDBType = esriWorkspaceType.esriRemoteDatabaseWorkspace Then Return "None"
        If IsOSAuthentication Then Return "Operating System"
        Return "Database"
      End Get
    End Property

    <XmlIgnore()> Public ReadOnly Property Workspace As IWorkspace
      Get
        Return _workspace
      End Get
    End Property

    <XmlIgnore()> Public ReadOnly Property IsConnectionOpen As Boolean
      Get
        Return Not _workspace Is Nothing
      End Get
    End Property
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Opens the geodatabase: a local one from its file, a remote one from its connection
    ''' properties with the version and login. A failure is logged and leaves the connection
    ''' closed.
    ''' </summary>
    Public Sub OpenConnection(ByVal hWnd As Integer)
      CloseConnection()
      Try
        If GDBType = esriWorkspaceType.esriRemoteDatabaseWorkspace Then
          Dim properties As ESRI.ArcGIS.esriSystem.IPropertySet = New ESRI.ArcGIS.esriSystem.PropertySetClass
          For Each pair As String In ConnectionInfo.Split(";"c)
            Dim index As Integer = pair.IndexOf("="c)
            If index > 0 Then properties.SetProperty(pair.Substring(0, index), pair.Substring(index + 1))
          Next
          properties.SetProperty("VERSION", FeatureclassVersion)
          If IsOSAuthentication Then
            properties.SetProperty("AUTHENTICATION_MODE", "OSA")
          Else
            properties.SetProperty("AUTHENTICATION_MODE", "DBMS")
            properties.SetProperty("USER", Username)
            properties.SetProperty("PASSWORD", Password)
          End If
          _workspace = New ESRI.ArcGIS.DataSourcesGDB.SdeWorkspaceFactoryClass().Open(properties, hWnd)
        Else
          _workspace = New ESRI.ArcGIS.DataSourcesGDB.AccessWorkspaceFactoryClass().OpenFromFile(ConnectionInfo, hWnd)
        End If
      Catch ex As Exception
        _workspace = Nothing
        LogError(ex)
      End Try
    End Sub

    ''' <summary>
    ''' Opens the geodatabase and the feature class and brings the fields up to date with the
    ''' class (settings of known fields kept). The connection stays closed when the class cannot
    ''' be opened.
    ''' </summary>
    Public Sub OpenFeatureClass(ByVal hWnd As Integer)
      OpenConnection(hWnd)
      If Not IsConnectionOpen Then Exit Sub
      Try
        ReadFields(DirectCast(_workspace, IFeatureWorkspace).OpenFeatureClass(FeatureclassName))
      Catch ex As Exception
        CloseConnection()
        LogError(ex)
      End Try
    End Sub

    Public Sub CloseConnection()
      _workspace = Nothing
    End Sub

    ''' <summary>
    ''' A copy with its own fields; the open connection is shared.
    ''' </summary>
    Public Function Clone() As FarmsOverlayLayer
      Dim layer As FarmsOverlayLayer = DirectCast(Me.MemberwiseClone, FarmsOverlayLayer)
      layer.Fields = New FarmsOverlayFields
      For Each field As FarmsOverlayField In Me.Fields
        layer.Fields.Add(field.Clone)
      Next
      Return layer
    End Function

    ''' <summary>
    ''' Reads the plain (non-XML) stored form: KEY=value entries separated by PlainDelimiter, with
    ''' the keys FEATURECLASS, GDBTYPE (name or number), GDBDESCRIPTION, CONNECTION, VERSION,
    ''' OSAUTHENTICATION (True/False), LABELFIELD and FIELDS (the included fields as
    ''' name:overlay column, separated by commas). Absent keys keep their values.
    ''' </summary>
    Public Sub Deserialize(ByVal text As String)
      If String.IsNullOrEmpty(text) Then Exit Sub
      For Each entry As String In text.Split(PlainDelimiter)
        Dim index As Integer = entry.IndexOf("="c)
        If index <= 0 Then Continue For
        Dim value As String = entry.Substring(index + 1).Trim
        Select Case entry.Substring(0, index).Trim.ToUpperInvariant
          Case "FEATURECLASS" : Me.FeatureclassName = value
          Case "GDBTYPE" : Me.GDBType = DirectCast([Enum].Parse(GetType(esriWorkspaceType), value, True), esriWorkspaceType)
          Case "GDBDESCRIPTION" : Me.GDBDescription = value
          Case "CONNECTION" : Me.ConnectionInfo = value
          Case "VERSION" : Me.FeatureclassVersion = value
          Case "OSAUTHENTICATION" : Me.IsOSAuthentication = Boolean.Parse(value)
          Case "LABELFIELD" : Me.LabelField = value
          Case "FIELDS"
            Me.Fields = New FarmsOverlayFields
            For Each fieldEntry As String In value.Split(","c)
              Dim parts() As String = fieldEntry.Split(":"c)
              If parts(0).Trim.Equals("") Then Continue For
              Dim field As New FarmsOverlayField With {.Name = parts(0).Trim, .AliasName = parts(0).Trim, .IncludeInOverlay = True}
              If parts.Length > 1 Then field.OverlayColumnName = parts(1).Trim
              Me.Fields.Add(field)
            Next
        End Select
      Next
    End Sub
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' A connection failure is written to the FARMS log without a message: the callers show the
    ''' closed connection themselves.
    ''' </summary>
    Private Shared Sub LogError(ByVal ex As Exception)
      Dim logging As New SOLVOFEN.solvofenSystem.Net.SolvofenLogging(SOLVOFEN.solvofenSystem.SolvofenProductCode.FARMS)
      logging.LogError(ex, Nothing, False)
    End Sub

    ''' <summary>
    ''' Takes the fields usable in an overlay (not OID, geometry, blob or raster) from
    ''' featureClass, keeping IncludeInOverlay and OverlayColumnName of fields already known.
    ''' </summary>
    Private Sub ReadFields(ByVal featureClass As IFeatureClass)
      Dim fields As New FarmsOverlayFields
      Dim esriFields As IFields = featureClass.Fields
      For i As Integer = 0 To esriFields.FieldCount - 1
        Dim esriField As IField = esriFields.Field(i)
        Dim dataType As TypeCode = TypeCode.Empty
        Select Case esriField.Type
          Case esriFieldType.esriFieldTypeOID, esriFieldType.esriFieldTypeGeometry, esriFieldType.esriFieldTypeBlob, esriFieldType.esriFieldTypeRaster
            Continue For
          Case esriFieldType.esriFieldTypeSmallInteger : dataType = TypeCode.Int16
          Case esriFieldType.esriFieldTypeInteger : dataType = TypeCode.Int32
          Case esriFieldType.esriFieldTypeSingle : dataType = TypeCode.Single
          Case esriFieldType.esriFieldTypeDouble : dataType = TypeCode.Double
          Case esriFieldType.esriFieldTypeDate : dataType = TypeCode.DateTime
          Case Else : dataType = TypeCode.String
        End Select
        Dim field As New FarmsOverlayField With {.Name = esriField.Name, .AliasName = esriField.AliasName, .DataType = dataType, .Length = esriField.Length}
        Dim known As FarmsOverlayField = Me.Fields.Item(esriField.Name)
        If Not known Is Nothing Then
          field.IncludeInOverlay = known.IncludeInOverlay
          field.OverlayColumnName = known.OverlayColumnName
        End If
        fields.Add(field)
      Next
      Me.Fields = fields
    End Sub
#End Region

  End Class

End Namespace
