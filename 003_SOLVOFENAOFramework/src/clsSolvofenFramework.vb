' Declares the contracts for the framework's map extensions and exposes ESRI feature fields to
' .NET property UI through a custom PropertyDescriptor. SolvofenFieldPropertyDescriptor captures
' the field, its index, the table's subtypes and the workspace edit interface when it is built.
' GetValue then turns stored codes into domain names for display. SetValue checks typed input,
' turns domain names back into codes and writes inside an editor operation, but only while the
' workspace is being edited. The remaining classes wrap ESRI objects so that list, combo and tree
' controls show a name through ToString or Text, and the comparer sorts ListView rows by the text
' of one column.
Imports System.Windows.Forms
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Editor

''' <summary> Generic class for SOLVOFEN ArcObjects Framework extensions </summary>
Public Interface ISolvofenExtension
  Inherits IExtension, IExtensionConfig, IPersistVariant
  ''' <summary>
  ''' Every query below is keyed by geometry type, and the feature type defaults to esriFTSimple, so
  ''' a caller asking about another feature type must pass it explicitly.
  ''' </summary>
  Function TOCContainsLayer(shapeType As esriGeometryType, Optional featureType As esriFeatureType = esriFeatureType.esriFTSimple) As Boolean
  Function TOCContainsVisibleLayer(shapeType As esriGeometryType, Optional featureType As esriFeatureType = esriFeatureType.esriFTSimple) As Boolean
  Function TOCContainsSelectableLayer(shapeType As esriGeometryType, Optional featureType As esriFeatureType = esriFeatureType.esriFTSimple) As Boolean
  Function TOCContainsEditableLayer(shapeType As esriGeometryType, Optional featureType As esriFeatureType = esriFeatureType.esriFTSimple) As Boolean
  Function IsEditTemplateLayer(shapeType As esriGeometryType, Optional featureType As esriFeatureType = esriFeatureType.esriFTSimple) As Boolean
  Function IsSelectedLayer(shapeType As esriGeometryType, Optional featureType As esriFeatureType = esriFeatureType.esriFTSimple) As Boolean
  Function SelectionCount(shapeType As esriGeometryType, Optional featureType As esriFeatureType = esriFeatureType.esriFTSimple) As Integer
  Function EditSelectionCount(shapeType As esriGeometryType, Optional featureType As esriFeatureType = esriFeatureType.esriFTSimple) As Integer
  Sub SetSelectTool()
  Event StartEditing()
  Event StopEditing(ByVal saveEdits As Boolean)
  Event SaveEdits()
  Event EditSelectionChanged()
  Event SelectionChanged()
  Event AfterDraw(ByVal Display As IDisplay, ByVal phase As esriViewDrawPhase)
  Event EditTemplateChanged(ByVal editTemplate As ESRI.ArcGIS.Carto.IEditTemplate)
  Event ItemAddedDeleted(ByVal item As Object)
  Event ContentsChanged()
  Event FocusMapChanged()
  Event NewOpenDocument()
  ''' <summary>
  ''' Passed ByRef so that a handler can set it to ask for the document to stay open.
  ''' </summary>
  Event BeforeCloseDocument(ByRef dontClose As Boolean)
  Event VersionChanged(ByVal oldVersion As IVersion, ByVal newVersion As IVersion)


End Interface

Public Interface ICoincidentBoundaryExtension
  Inherits ISolvofenExtension

#Region "ReadOnly Properties"
  ReadOnly Property TOCContainsCBMLayer() As Boolean
  ReadOnly Property TOCContainsEditableCBMLayer() As Boolean
#End Region

End Interface


#Region "PinFoundry Stuff"
Public Interface IMapPlotterCommand
  Sub Launch(parameters As String)
End Interface
#End Region


#Region "SolvofenFieldPropertyDescriptor, SolvofenDatasetObject(), SolvofenLayerObject(), SolvofenFieldObject(), SolvofenLayerTreeNode"
''' <summary> Property descriptor that exposes a field of an ESRI feature </summary>
''' <remarks></remarks>
Friend Class SolvofenFieldPropertyDescriptor
  Inherits System.ComponentModel.PropertyDescriptor

  Private _field As IField2
  Private _fieldIndex As Integer
  Private _dotNetType As System.Type
  Private _esriType As esriFieldType
  ''' <summary>
  ''' The constructor always overwrites this starting value, using the field's Editable flag and its
  ''' type.
  ''' </summary>
  Private _isEditable As Boolean = True
  ''' <summary>
  ''' Optional; when Nothing, SetValue writes and stores the feature without starting or stopping
  ''' any editor operation.
  ''' </summary>
  Private _editor As IEditor3
  Private _subtypes As ISubtypes
  ''' <summary>
  ''' Taken from the table's workspace; SetValue checks it to refuse writes outside an edit session
  ''' and to see whether an operation is already open.
  ''' </summary>
  Private _workspaceEdit As IWorkspaceEdit2

#Region "Constructor"
  ''' <summary>
  ''' The table must implement IDataset and ISubtypes, because CType throws on either cast
  ''' otherwise; fieldIndex must be the field's position as read by IFeature.Value.
  ''' </summary>
  Public Sub New(table As ITable, field As IField2, fieldIndex As Integer, Optional editor As IEditor3 = Nothing)
    MyBase.New(field.Name, Nothing)
    _editor = editor
    Dim dataset As IDataset = CType(table, IDataset)
    _workspaceEdit = CType(dataset.Workspace, IWorkspaceEdit2)
    _subtypes = CType(table, ISubtypes)
    _field = field
    _fieldIndex = fieldIndex
    _esriType = field.Type
    ' Blob, raster, geometry and XML fields are always read-only here, because GetValue shows only
    ' placeholder text for them, which could not be written back.
    _isEditable = field.Editable AndAlso _esriType <> esriFieldType.esriFieldTypeBlob AndAlso _esriType <> esriFieldType.esriFieldTypeRaster AndAlso _esriType <> esriFieldType.esriFieldTypeGeometry AndAlso _esriType <> esriFieldType.esriFieldTypeXML
    _dotNetType = EsriFieldTypeToSystemType(_esriType)
  End Sub
#End Region

#Region "Overrides"
  Public Overrides ReadOnly Property Converter() As System.ComponentModel.TypeConverter
    Get
      Return MyBase.Converter
    End Get
  End Property

  ''' <summary>
  ''' Together with the empty ResetValue, this keeps a property grid from offering a reset to
  ''' default.
  ''' </summary>
  Public Overrides Function CanResetValue(component As Object) As Boolean
    Return False
  End Function

  Public Overrides ReadOnly Property ComponentType() As System.Type
    Get
      ' GetValue and SetValue cast the component to IFeature, so only features may be passed to
      ' this descriptor.
      Return GetType(IFeature)
    End Get
  End Property

  Public Overrides ReadOnly Property Description() As String
    Get
      Dim rtnValue As String = "Field"
      ' Reports "Subtype Field" only when the table has subtypes and this field is the one that
      ' holds the subtype code.
      If _subtypes.HasSubtype Then
        If _subtypes.SubtypeFieldIndex = _fieldIndex Then rtnValue = "Subtype Field"
      End If
      Return rtnValue
    End Get
  End Property

  Public Overrides ReadOnly Property DisplayName() As String
    Get
      Return _field.AliasName
    End Get
  End Property

  ''' <summary>
  ''' Non-scalar types come back as fixed text, DBNull comes back as "&lt;Null&gt;", and other
  ''' values are replaced by their coded-domain name when a matching code exists. The subtype's
  ''' domain is tried first, and the field's own domain is used only when no valid subtype code was
  ''' found.
  ''' </summary>
  Public Overrides Function GetValue(component As Object) As Object
    Dim feature As IFeature = CType(component, IFeature)
    Dim value As Object = feature.Value(_fieldIndex)
    Dim rtnValue As Object = Nothing
    Select Case _esriType
      Case esriFieldType.esriFieldTypeBlob
        rtnValue = "Blob"
      Case esriFieldType.esriFieldTypeGeometry
        rtnValue = GetGeometryTypeAsString(value)
      Case esriFieldType.esriFieldTypeRaster
        rtnValue = "Raster"
      Case esriFieldType.esriFieldTypeXML
        rtnValue = "XML"
      Case Else
        If Not IsDBNull(value) Then
          Dim domain As IDomain = Nothing
          Dim codedValueDomain As ICodedValueDomain = Nothing
          Dim subtypeValid As Boolean = False
          If _subtypes.HasSubtype Then
            Dim subtypeCode As Object = feature.Value(_subtypes.SubtypeFieldIndex)
            If Not IsDBNull(subtypeCode) Then
              subtypeValid = IsSubtypeCodeValid(subtypeCode)
              If subtypeValid Then
                domain = _subtypes.Domain(CInt(subtypeCode), _field.Name)
                If Not domain Is Nothing Then
                  If TypeOf domain Is ICodedValueDomain Then
                    codedValueDomain = CType(domain, ICodedValueDomain)
                    For i As Integer = 0 To codedValueDomain.CodeCount - 1
                      ' Codes are compared as text, so a stored Short 3 still matches an Integer
                      ' code 3 and shows that code's name.
                      If codedValueDomain.Value(i).ToString = value.ToString Then
                        value = codedValueDomain.Name(i)
                        Exit For
                      End If
                    Next
                  End If
                End If
              End If
            End If
          End If
          ' With a valid subtype code that has no domain for this field, the field-level domain is
          ' not consulted and the raw value is shown.
          If domain Is Nothing And Not subtypeValid Then
            domain = _field.Domain
            If Not domain Is Nothing Then
              If TypeOf domain Is ICodedValueDomain Then
                codedValueDomain = CType(domain, ICodedValueDomain)
                For i As Integer = 0 To codedValueDomain.CodeCount - 1
                  If codedValueDomain.Value(i).ToString = value.ToString Then value = codedValueDomain.Name(i)
                Next
              End If
            End If
          End If
          rtnValue = value
        Else
          ' SetValue treats this same text as DBNull, so a value shown as "<Null>" survives being
          ' edited back unchanged.
          rtnValue = "<Null>"
        End If
    End Select
    Return rtnValue
  End Function

  Public Overrides ReadOnly Property IsReadOnly() As Boolean
    Get
      Return Not _isEditable
    End Get
  End Property

  Public Overrides ReadOnly Property PropertyType() As System.Type
    Get
      ' Date fields report String here, so a grid edits them as text; SetValue then checks them
      ' with IsDate.
      Return _dotNetType
    End Get
  End Property

  Public Overrides Sub ResetValue(component As Object)
  End Sub

  ''' <summary>
  ''' Input that fails validation raises a MessageBox and returns without touching the feature, and
  ''' nothing at all happens unless the workspace is being edited.
  ''' </summary>
  Public Overrides Sub SetValue(component As Object, value As Object)
    If Not _workspaceEdit.IsBeingEdited Then Return
    Dim feature As IFeature = TryCast(component, IFeature)
    ' Or evaluates every operand, so value must not be Nothing; DBNull and the texts "null" or
    ' "<null>", in any case, all store DBNull.
    If IsDBNull(value) Or value.ToString.ToUpper = "<NULL>" Or value.ToString.ToUpper = "NULL" Then
      value = DBNull.Value
    Else
      Dim doubleValue As Double
      Dim integerValue As Integer
      Dim singleValue As Single
      Dim shortValue As Short
      Select Case _esriType
        ' The conversions act as a range check only; the original value is what gets stored. For
        ' example, 40000 passes IsNumeric, but CShort overflows on it, so a SmallInteger field
        ' reports it as out of range.
        Case esriFieldType.esriFieldTypeSmallInteger, esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeSingle, esriFieldType.esriFieldTypeDouble
          If Not IsNumeric(value) Then
            MessageBox.Show("The value you have entered is not a real number.", _field.Name)
            Return
          End If
          Try
            Select Case _esriType
              Case esriFieldType.esriFieldTypeDouble
                doubleValue = CDbl(value)
              Case esriFieldType.esriFieldTypeInteger
                integerValue = CInt(value)
              Case esriFieldType.esriFieldTypeSingle
                singleValue = CSng(value)
              Case esriFieldType.esriFieldTypeSmallInteger
                shortValue = CShort(value)
            End Select
          Catch ex As Exception
            MessageBox.Show("The value you have entered appears to be out of range.", _field.Name)
            Return
          End Try
        Case esriFieldType.esriFieldTypeDate
          ' A value that passes IsDate is written as the user gave it, without being converted
          ' here.
          If Not IsDate(value) Then
            MessageBox.Show("This field must contain a valid date.", _field.Name)
            Return
          End If
        ' Strings and the remaining types resolve the domain in the same way as GetValue; the user
        ' types a domain name, and the matching code is stored in its place.
        Case Else
          Dim domain As IDomain = Nothing
          Dim codedValueDomain As ICodedValueDomain = Nothing
          Dim subtypeValid As Boolean = False
          If _subtypes.HasSubtype Then
            Dim subtypeCode As Object = feature.Value(_subtypes.SubtypeFieldIndex)
            If Not IsDBNull(subtypeCode) Then
              subtypeValid = IsSubtypeCodeValid(subtypeCode)
              If subtypeValid Then
                domain = _subtypes.Domain(CInt(subtypeCode), _field.Name)
                If Not domain Is Nothing Then
                  If TypeOf domain Is ICodedValueDomain Then codedValueDomain = CType(domain, ICodedValueDomain)
                End If
              End If
            End If
          End If
          If domain Is Nothing And Not subtypeValid Then
            domain = _field.Domain
            If Not domain Is Nothing Then
              If TypeOf domain Is ICodedValueDomain Then codedValueDomain = CType(domain, ICodedValueDomain)
            End If
          End If
          If Not codedValueDomain Is Nothing Then
            Dim found As Boolean = False
            For i As Integer = 0 To codedValueDomain.CodeCount - 1
              ' Names are matched without regard to case, so "paved" finds the name "Paved" and
              ' stores that name's code.
              If value.ToString.ToUpper = codedValueDomain.Name(i).ToUpper Then
                found = True
                value = codedValueDomain.Value(i)
                Exit For
              End If
            Next
            ' Typing the code itself is rejected unless it also equals one of the names.
            If Not found Then
              MessageBox.Show(String.Format("Value {0} is not valid for coded value domain {1}", value.ToString, domain.Name))
              Return
            End If
          End If
          ' Checked after the name-to-code swap, so this measures the text of the value actually
          ' written.
          If value.ToString.Length > _field.Length Then
            MessageBox.Show("This field will only store up to " & CStr(_field.Length) & " character(s).", "Attribute Change", MessageBoxButtons.OK)
            Return
          End If
      End Select
    End If
    ' Only an operation started here is stopped or aborted here; one opened by the caller is left
    ' to the caller.
    Dim startedOperation As Boolean = False
    Try
      If Not _editor Is Nothing Then
        ' On a single-line If, both statements after Then belong to it, so startedOperation
        ' becomes True only when this call opened the operation.
        If Not _workspaceEdit.IsInEditOperation Then _editor.StartOperation() : startedOperation = True
      End If
      feature.Value(_fieldIndex) = value
      feature.Store()
      If Not _editor Is Nothing Then
        ' The undo entry gets the label "Attribute Change"; once it is stopped, IsInEditOperation
        ' is False, so the Finally block does not abort it.
        If startedOperation AndAlso _workspaceEdit.IsInEditOperation Then _editor.StopOperation("Attribute Change")
      End If
    Catch ex As Exception
      Throw ex
    Finally
      If Not _editor Is Nothing Then
        ' Reached after a failed Value assignment or Store while the operation this call opened is
        ' still running, so the partial edit is rolled back.
        If startedOperation AndAlso _workspaceEdit.IsInEditOperation Then _editor.AbortOperation()
      End If
    End Try
  End Sub

  ''' <summary>
  ''' Keeps designers from treating any field value as changed from a default that should be
  ''' persisted.
  ''' </summary>
  Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
    Return False
  End Function
#End Region

#Region "Private Methods"
  ''' <summary>
  ''' Walks the table's subtypes until the enumerator returns an empty name and compares codes as
  ''' text; for example, a subtype field holding Short 2 matches subtype code 2 as "2".
  ''' </summary>
  Private Function IsSubtypeCodeValid(subtypeCode As Object) As Boolean
    Dim isValid As Boolean = False
    Dim code As Integer
    Dim enumSubtype As IEnumSubtype = _subtypes.Subtypes
    Dim subtypeName As String = enumSubtype.Next(code)
    While subtypeName <> ""
      If code.ToString = subtypeCode.ToString Then
        isValid = True
        Exit While
      End If
      subtypeName = enumSubtype.Next(code)
    End While
    Return isValid
  End Function

  ''' <summary>
  ''' Maps a field type to the .NET type a property grid edits: geometry, blob, raster, XML, date
  ''' and GlobalID become String, GUID becomes Guid, OID and Integer become Integer, and unknown
  ''' types fall back to String.
  ''' </summary>
  Private Function EsriFieldTypeToSystemType(esriType As esriFieldType) As System.Type
    Select Case esriType
      Case esriFieldType.esriFieldTypeGeometry, esriFieldType.esriFieldTypeBlob, esriFieldType.esriFieldTypeRaster, esriFieldType.esriFieldTypeXML
        Return GetType(String)
      Case esriFieldType.esriFieldTypeDate
        Return GetType(String)
      Case esriFieldType.esriFieldTypeDouble
        Return GetType(Double)
      Case esriFieldType.esriFieldTypeGlobalID
        Return GetType(String)
      Case esriFieldType.esriFieldTypeGUID
        Return GetType(System.Guid)
      Case esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeOID
        Return GetType(Integer)
      Case esriFieldType.esriFieldTypeSingle
        Return GetType(Single)
      Case esriFieldType.esriFieldTypeSmallInteger
        Return GetType(Short)
      Case esriFieldType.esriFieldTypeString
        Return GetType(String)
      Case Else
        Return GetType(String)
    End Select
  End Function

  ''' <summary>
  ''' Removes the enum prefix, so esriGeometryPolygon displays as "Polygon"; a value that is not an
  ''' IGeometry yields an empty string.
  ''' </summary>
  Private Function GetGeometryTypeAsString(value As Object) As String
    Dim rtnValue As String = ""
    Dim geometry As IGeometry = TryCast(value, IGeometry)
    If Not geometry Is Nothing Then
      rtnValue = geometry.GeometryType.ToString
      rtnValue = rtnValue.Replace("esriGeometry", "")
    End If
    Return rtnValue
  End Function
#End Region

End Class


''' <summary> Class that wraps a standard ESRI IDataset object </summary>
''' <remarks></remarks>
Public Class SolvofenDatasetObject

  Private _dataset As IDataset

#Region "Constructor"
  Public Sub New(dataset As IDataset)
    _dataset = dataset
  End Sub
#End Region

#Region "Class Properties"
  Public Overrides Function ToString() As String
    Dim rtnValue As String = ""
    ' An empty string is returned when no dataset was given, so such an item shows as a blank
    ' entry.
    If (Not (_dataset Is Nothing)) Then
      rtnValue = _dataset.Name
    End If
    Return rtnValue
  End Function

#End Region

#Region "Read-only Properties"
  Public ReadOnly Property Dataset() As IDataset
    Get
      Return _dataset
    End Get
  End Property

#End Region
End Class


''' <summary> Listview item that wraps a standard ESRI IDataset object </summary>
''' <remarks></remarks>
Public Class SolvofenDatasetListviewItem
  Inherits ListViewItem

  Private _dataset As IDataset

#Region "Constructor"
  Public Sub New(dataset As IDataset)
    _dataset = dataset
    If Not (_dataset Is Nothing) Then
      Text = _dataset.Name
    End If
  End Sub
#End Region

#Region "Read-only Properties"
  Public ReadOnly Property Dataset() As IDataset
    Get
      Return _dataset
    End Get
  End Property

#End Region

End Class


''' <summary> Class that wraps a standard ESRI ILayer object </summary>
''' <remarks></remarks>
Public Class SolvofenLayerObject

  Private _layer As ILayer

#Region "Constructor"
  Public Sub New(layer As ILayer)
    _layer = layer
  End Sub
#End Region

#Region "Class Properties"
  Public Overrides Function ToString() As String
    Dim rtnValue As String
    ' An instance wrapping Nothing shows this prompt, so it can act as the "no choice" entry in a
    ' list or combo box.
    rtnValue = "<Select Layer>"
    If (Not (_layer Is Nothing)) Then
      rtnValue = _layer.Name
    End If
    Return rtnValue
  End Function

#End Region

#Region "Read-only Properties"
  Public ReadOnly Property Layer() As ILayer
    Get
      Return _layer
    End Get
  End Property

#End Region
End Class


''' <summary> Treeview node that wraps a standard ESRI ILayer object </summary>
''' <remarks></remarks>
Public Class SolvofenLayerTreeNode
  Inherits TreeNode

  Private _layer As ILayer

#Region "Constructor"
  Public Sub New(layer As ILayer)
    _layer = layer
    If Not (_layer Is Nothing) Then
      Text = _layer.Name
    End If
  End Sub
#End Region

#Region "Read-only Properties"
  Public ReadOnly Property Layer() As ILayer
    Get
      Return _layer
    End Get
  End Property

#End Region

End Class


''' <summary> Class that wraps a standard ESRI ILayer object </summary>
''' <remarks></remarks>
Public Class SolvofenLayerListItem

  Private _layer As ILayer

#Region "Constructor"
  Public Sub New(layer As ILayer)
    _layer = layer
  End Sub
#End Region

#Region "Class Properties"
  Public Overrides Function ToString() As String
    Dim rtnValue As String = ""
    ' Unlike SolvofenLayerObject, a Nothing layer shows as an empty string rather than as a
    ' prompt.
    If (Not (_layer Is Nothing)) Then
      rtnValue = _layer.Name
    End If
    Return rtnValue
  End Function

#End Region

#Region "Read-only Properties"
  Public ReadOnly Property Layer() As ILayer
    Get
      Return _layer
    End Get
  End Property

#End Region
End Class


''' <summary> Class that wraps a standard ESRI IMap object </summary>
''' <remarks></remarks>
Public Class SolvofenMapListItem

  Private _map As IMap

#Region "Constructor"
  Public Sub New(map As IMap)
    _map = map
  End Sub
#End Region

#Region "Class Properties"
  Public Overrides Function ToString() As String
    Dim rtnValue As String = ""
    If (Not (_map Is Nothing)) Then
      rtnValue = _map.Name
    End If
    Return rtnValue
  End Function

#End Region

#Region "Read-only Properties"
  Public ReadOnly Property Map() As IMap
    Get
      Return _map
    End Get
  End Property

#End Region
End Class


''' <summary> Class that wraps a standard ESRI IField2 object </summary>
''' <remarks></remarks>
Public Class SolvofenFieldObject

  Private _field As IField2

#Region "Constructor"
  Public Sub New(field As IField2)
    _field = field
  End Sub
#End Region

#Region "Class Properties"
  Public Overrides Function ToString() As String
    Dim rtnValue As String
    rtnValue = "<Select Field>"
    If (Not (_field Is Nothing)) Then
      rtnValue = _field.Name
    End If
    Return rtnValue
  End Function

#End Region

#Region "Read-only Properties"
  Public ReadOnly Property Field() As IField2
    Get
      Return _field
    End Get
  End Property

#End Region
End Class


''' <summary> Class that wraps a standard ESRI IFeature object </summary>
''' <remarks></remarks>
Public Class SolvofenFeatureTreeNode
  Inherits TreeNode

  Private _feature As IFeature

#Region "Constructor"
  ''' <summary>
  ''' The node's text is the OID when fieldIndex is -1, and otherwise the value of that field; Text
  ''' stays empty when feature is Nothing.
  ''' </summary>
  Public Sub New(feature As IFeature, Optional fieldIndex As Integer = -1)
    _feature = feature
    If Not (_feature Is Nothing) Then
      Dim fieldValue As Object = Nothing
      If (fieldIndex = -1) Then
        fieldValue = feature.OID
      Else
        fieldValue = feature.Value(fieldIndex)
        If (IsDBNull(fieldValue)) Then
          fieldValue = "<Null>"
        ElseIf (fieldValue.ToString.Trim = "") Then
          fieldValue = "<Empty String>"
        End If
      End If
      Text = fieldValue.ToString
    End If
  End Sub
#End Region

#Region "Read-only Properties"
  Public ReadOnly Property Feature() As IFeature
    Get
      Return _feature
    End Get
  End Property

#End Region

End Class


''' <summary> Class that wraps a standard ESRI IAnnotateLayerProperties object </summary>
''' <remarks></remarks>
Public Class SolvofenAnnotateLayerPropertiesObject

  Private _annotateLayerProperties As IAnnotateLayerProperties

#Region "Constructor"
  Public Sub New(annotateLayerProperties As IAnnotateLayerProperties)
    _annotateLayerProperties = annotateLayerProperties
  End Sub
#End Region

#Region "Class Properties"
  Public Overrides Function ToString() As String
    Dim rtnValue As String
    rtnValue = "<Select Annotation Class>"
    If (Not (_annotateLayerProperties Is Nothing)) Then
      ' Shows the annotation class name held by the properties.
      rtnValue = _annotateLayerProperties.Class
    End If
    Return rtnValue
  End Function

#End Region

#Region "Read-only Properties"
  Public ReadOnly Property AnnotateLayerProperties() As IAnnotateLayerProperties
    Get
      Return _annotateLayerProperties
    End Get
  End Property

#End Region
End Class


''' <summary> Class that wraps a standard ESRI ISymbolIdentifier object </summary>
''' <remarks></remarks>
Public Class SolvofenSymbolIdentifierObject

  Private _symbolIdentifier As ISymbolIdentifier2

#Region "Constructor"
  Public Sub New(symbolIdentifier As ISymbolIdentifier2)
    _symbolIdentifier = symbolIdentifier
  End Sub
#End Region

#Region "Class Properties"
  Public Overrides Function ToString() As String
    Dim rtnValue As String
    rtnValue = "<Select Symbol>"
    If (Not (_symbolIdentifier Is Nothing)) Then
      rtnValue = _symbolIdentifier.Name
    End If
    Return rtnValue
  End Function

#End Region

#Region "Read-only Properties"
  Public ReadOnly Property SymbolIdentifier() As ISymbolIdentifier2
    Get
      Return _symbolIdentifier
    End Get
  End Property

#End Region
End Class


''' <summary>
''' Sorts ListView items by the text of one column; the column index must exist in both items'
''' SubItems, where index 0 is the item's own text.
''' </summary>
Public Class SolvofenListViewItemComparer
  Implements System.Collections.IComparer


  Private _columnIndex As Integer = 0


  Public Sub New(ByVal column As Integer)
    _columnIndex = column
  End Sub


  Public Function Compare(ByVal x As Object,
      ByVal y As Object) As Integer _
      Implements System.Collections.IComparer.Compare
    ' The comparison is textual and culture-aware, so numbers sort as strings: "10" comes before
    ' "9".
    Return String.Compare(DirectCast(x, ListViewItem).SubItems(_columnIndex).Text,
                          DirectCast(y, ListViewItem).SubItems(_columnIndex).Text)
  End Function


End Class

#End Region
