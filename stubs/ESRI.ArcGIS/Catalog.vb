' Stands in for ArcGIS Desktop's ArcObjects (ESRI.ArcGIS.Catalog): catalog objects and the object filters of
' the browse dialog (GxDialog, in CatalogUI.vb).

Imports System.Collections.Generic
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.Catalog

    Public Interface IGxObject
        ReadOnly Property Name() As String
        ReadOnly Property FullName() As String
    End Interface

    Public Interface IGxDataset
        ReadOnly Property Type() As esriDatasetType
        ReadOnly Property Dataset() As IDataset
    End Interface

    Public Interface IEnumGxObject
        Sub Reset()
        Function [Next]() As IGxObject
    End Interface

    Public Interface IGxObjectFilter
    End Interface

    Public Interface IGxObjectFilterCollection
        Sub AddFilter(ByVal filter As IGxObjectFilter, ByVal defaultFilter As Boolean)
    End Interface

    ''' <summary>A dataset chosen in the browse dialog.</summary>
    Public Class GxDataset
        Implements IGxObject, IGxDataset

        Private _dataset As IDataset
        Private _type As esriDatasetType
        Private _fullName As String

        Friend Sub New(ByVal dataset As IDataset, ByVal type As esriDatasetType, ByVal fullName As String)
            _dataset = dataset
            _type = type
            _fullName = fullName
        End Sub

        Public ReadOnly Property Name() As String Implements IGxObject.Name
            Get
                Return _dataset.Name
            End Get
        End Property

        ''' <summary>The geodatabase file's path and the dataset's name.</summary>
        Public ReadOnly Property FullName() As String Implements IGxObject.FullName
            Get
                Return _fullName
            End Get
        End Property

        Public ReadOnly Property Type() As esriDatasetType Implements IGxDataset.Type
            Get
                Return _type
            End Get
        End Property

        Public ReadOnly Property Dataset() As IDataset Implements IGxDataset.Dataset
            Get
                Return _dataset
            End Get
        End Property
    End Class

    Public Class EnumGxObject
        Implements IEnumGxObject

        Private _items As List(Of IGxObject)
        Private _index As Integer = 0

        Friend Sub New(ByVal items As List(Of IGxObject))
            _items = items
        End Sub

        Public Sub Reset() Implements IEnumGxObject.Reset
            _index = 0
        End Sub

        Public Function [Next]() As IGxObject Implements IEnumGxObject.Next
            If _index >= _items.Count Then Return Nothing
            _index += 1
            Return _items(_index - 1)
        End Function
    End Class

    ''' <summary>Lets the dialog show the feature classes of a workspace of one type.</summary>
    Public MustInherit Class GxFeatureClassFilter
        Implements IGxObjectFilter

        Friend MustOverride ReadOnly Property WorkspaceType() As esriWorkspaceType

        Friend Function CanChoose(ByVal workspaceType As esriWorkspaceType, ByVal datasetType As esriDatasetType) As Boolean
            Return workspaceType = Me.WorkspaceType AndAlso datasetType = esriDatasetType.esriDTFeatureClass
        End Function
    End Class

    ''' <summary>Feature classes of personal (local) geodatabases.</summary>
    Public Class GxFilterPGDBFeatureClassesClass
        Inherits GxFeatureClassFilter

        Friend Overrides ReadOnly Property WorkspaceType() As esriWorkspaceType
            Get
                Return esriWorkspaceType.esriLocalDatabaseWorkspace
            End Get
        End Property
    End Class

    ''' <summary>Feature classes of SDE (remote) geodatabases.</summary>
    Public Class GxFilterSDEFeatureClassesClass
        Inherits GxFeatureClassFilter

        Friend Overrides ReadOnly Property WorkspaceType() As esriWorkspaceType
            Get
                Return esriWorkspaceType.esriRemoteDatabaseWorkspace
            End Get
        End Property
    End Class

End Namespace
