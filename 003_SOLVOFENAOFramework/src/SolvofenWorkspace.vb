''' <summary>Contains functions specific to workspace.</summary>
''' 
Public NotInheritable Class SolvofenWorkspace

#Region "Private Data Members"
    ''' <summary>
    ''' Workspace both functions search or validate against. When it is Nothing, they return their
    ''' default results.
    ''' </summary>
    Private _workspace As ESRI.ArcGIS.Geodatabase.IWorkspace
#End Region


#Region "Constructor"
    Public Sub New(ByVal inWorkspace As ESRI.ArcGIS.Geodatabase.IWorkspace)
        _workspace = inWorkspace
    End Sub
#End Region

#Region "Public Functions"
    ''' <summary>Does the workspace contain a table with the given name.</summary>
    ''' 
    Public Function NameExists(ByVal inName As String) As Boolean

        NameExists = False

        ' Returns False for a missing workspace or a blank name. Or evaluates both sides, so a
        ' Nothing name raises an error here even when the workspace is Nothing.
        If _workspace Is Nothing Or inName.Trim() = "" Then Return NameExists

        Dim tmpSqlSyntax As ESRI.ArcGIS.Geodatabase.ISQLSyntax = _workspace
        Dim tmpCatalog As String = ""
        Dim tmpSchema As String = ""
        Dim tmpTable As String = ""

        ' Names nested in a feature dataset are reached below through its SubsetNames, so classes
        ' inside feature datasets are searched too.
        Dim enumDatasetName As ESRI.ArcGIS.Geodatabase.IEnumDatasetName = _workspace.DatasetNames(ESRI.ArcGIS.Geodatabase.esriDatasetType.esriDTAny)
        enumDatasetName.Reset()

        Dim fcDataSetNames As ESRI.ArcGIS.Geodatabase.IEnumDatasetName = Nothing
        Dim fcDataSetName As ESRI.ArcGIS.Geodatabase.IDatasetName = Nothing

        Dim datasetName As ESRI.ArcGIS.Geodatabase.IDatasetName = enumDatasetName.Next
        Do Until datasetName Is Nothing
            If datasetName.Type = ESRI.ArcGIS.Geodatabase.esriDatasetType.esriDTFeatureDataset Then

                'Explore the feature dataset for additional tables and feature classes.
                fcDataSetNames = datasetName.SubsetNames
                fcDataSetNames.Reset()
                fcDataSetName = fcDataSetNames.Next

                Do While Not fcDataSetName Is Nothing
                    ' ParseTableName splits off any database and owner qualifiers, so only the
                    ' bare table part is compared, ignoring case: an input of parcels matches a
                    ' dataset named DB.OWNER.PARCELS.
                    tmpSqlSyntax.ParseTableName(fcDataSetName.Name, tmpCatalog, tmpSchema, tmpTable)
                    If inName.ToUpper() = tmpTable.ToUpper() Then
                        NameExists = True
                        GoTo CleanUp   'Exit both loops on a match.
                    End If
                    fcDataSetName = fcDataSetNames.Next
                Loop
            Else
                tmpSqlSyntax.ParseTableName(datasetName.Name, tmpCatalog, tmpSchema, tmpTable)
                If inName.ToUpper() = tmpTable.ToUpper() Then
                    NameExists = True
                    Exit Do   'Exit the outer loop on a match.
                End If
            End If

            'Get the next IDatasetName object.
            datasetName = enumDatasetName.Next
        Loop

' Both match paths and the no-match path end here, and NameExists keeps the value it was given.
CleanUp:
        fcDataSetName = Nothing
        fcDataSetNames = Nothing
        datasetName = Nothing
        enumDatasetName = Nothing
        tmpSqlSyntax = Nothing

    End Function

    ''' <summary>Validates a suggested name for the workspase.</summary>
    ''' 
    Public Function ValidateTableName(ByRef tableName As String) As Integer
        ' Gives -99 when there is no workspace, and tableName is then left unchanged; otherwise
        ' the result is the code returned by the field checker.
        ValidateTableName = -99

        If _workspace Is Nothing Then Return ValidateTableName

        Dim validTableName As String = ""

        Dim fieldChecker As ESRI.ArcGIS.Geodatabase.IFieldChecker = New ESRI.ArcGIS.Geodatabase.FieldCheckerClass
        With fieldChecker
            .InputWorkspace = _workspace
            ValidateTableName = .ValidateTableName(tableName, validTableName)
        End With

        ' Because tableName is passed by reference, the caller's string is overwritten with the
        ' name the field checker returned.
        tableName = validTableName
        fieldChecker = Nothing

    End Function

#End Region


End Class
