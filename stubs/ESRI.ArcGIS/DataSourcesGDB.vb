' Stands in for ArcGIS Desktop's ArcObjects (ESRI.ArcGIS.DataSourcesGDB): the workspace factories. Every
' geodatabase here is a SQLite file (see the Geodatabase stand-in): a local one (personal geodatabase)
' is opened from its path; a remote (SDE) one from its path or from connection properties whose DATABASE
' property is the file's path (USER names the login whose versions IsOwner reports). A file that does not
' exist or cannot be read fails to open, as an unreachable server would.

Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.DataSourcesGDB

    ''' <summary>Opens a workspace of one type from a file path or from the DATABASE connection property.</summary>
    Public MustInherit Class SqliteWorkspaceFactory
        Private ReadOnly WorkspaceType As esriWorkspaceType

        Protected Sub New(ByVal workspaceType As esriWorkspaceType)
            Me.WorkspaceType = workspaceType
        End Sub

        ''' <summary>The connection properties then hold the file as DATABASE.</summary>
        Public Function OpenFromFile(ByVal fileName As String, ByVal hWnd As Integer) As IWorkspace
            Dim properties As ESRI.ArcGIS.esriSystem.IPropertySet = New ESRI.ArcGIS.esriSystem.PropertySetClass
            properties.SetProperty("DATABASE", fileName)
            Return New Workspace(fileName, WorkspaceType, properties)
        End Function

        Public Function Open(ByVal connectionProperties As ESRI.ArcGIS.esriSystem.IPropertySet, ByVal hWnd As Integer) As IWorkspace
            Dim database As Object = Nothing
            If connectionProperties IsNot Nothing Then database = connectionProperties.GetProperty("DATABASE")
            Return New Workspace(If(database Is Nothing, "", database.ToString), WorkspaceType, connectionProperties)
        End Function
    End Class

    Public Class AccessWorkspaceFactoryClass
        Inherits SqliteWorkspaceFactory

        Public Sub New()
            MyBase.New(esriWorkspaceType.esriLocalDatabaseWorkspace)
        End Sub
    End Class

    Public Class SdeWorkspaceFactoryClass
        Inherits SqliteWorkspaceFactory

        Public Sub New()
            MyBase.New(esriWorkspaceType.esriRemoteDatabaseWorkspace)
        End Sub
    End Class

End Namespace
