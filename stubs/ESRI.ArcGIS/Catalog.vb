' Stands in for ArcGIS Desktop's ArcObjects (ESRI.ArcGIS.Catalog): catalog objects and the object filters of
' the browse dialog (GxDialog, in CatalogUI.vb).

Imports System.Collections.Generic
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.Catalog

    ''' <summary>
    ''' Only Name is declared here, whereas ArcObjects' IGxObject also has members such as FullName,
    ''' Category and Parent.
    ''' </summary>
    Public Interface IGxObject
        ReadOnly Property Name() As String
    End Interface

    Public Interface IGxDataset
        ReadOnly Property Type() As esriDatasetType
        ReadOnly Property Dataset() As IDataset
    End Interface

    Public Interface IEnumGxObject
        Sub Reset()
        Function [Next]() As IGxObject
    End Interface

    ''' <summary>
    ''' An empty marker here, whereas ArcObjects' IGxObjectFilter declares CanDisplayObject and
    ''' CanChooseObject.
    ''' </summary>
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

        Friend Sub New(ByVal dataset As IDataset, ByVal type As esriDatasetType)
            _dataset = dataset
            _type = type
        End Sub

        Public ReadOnly Property Name() As String Implements IGxObject.Name
            Get
                Return _dataset.Name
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

    ''' <summary>Lets the dialog show the feature classes of a workspace of one type.</summary>
    Public MustInherit Class GxFeatureClassFilter
        Implements IGxObjectFilter

        Friend ReadOnly WorkspaceType As esriWorkspaceType

        Protected Sub New(ByVal workspaceType As esriWorkspaceType)
            Me.WorkspaceType = workspaceType
        End Sub

        Friend Function CanChoose(ByVal workspaceType As esriWorkspaceType, ByVal datasetType As esriDatasetType) As Boolean
            Return workspaceType = Me.WorkspaceType AndAlso datasetType = esriDatasetType.esriDTFeatureClass
        End Function
    End Class

    ''' <summary>Feature classes of personal (local) geodatabases.</summary>
    Public Class GxFilterPGDBFeatureClassesClass
        Inherits GxFeatureClassFilter

        Public Sub New()
            MyBase.New(esriWorkspaceType.esriLocalDatabaseWorkspace)
        End Sub
    End Class

    ''' <summary>Feature classes of SDE (remote) geodatabases.</summary>
    Public Class GxFilterSDEFeatureClassesClass
        Inherits GxFeatureClassFilter

        Public Sub New()
            MyBase.New(esriWorkspaceType.esriRemoteDatabaseWorkspace)
        End Sub
    End Class

End Namespace
