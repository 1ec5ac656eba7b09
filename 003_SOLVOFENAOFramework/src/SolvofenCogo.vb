Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports Microsoft.Win32

''' <summary>
'''  A class of COGO functions
''' </summary>
Public NotInheritable Class SolvofenCogo
    Private _featureLayer As IFeatureLayer2
    Private _hasCogoFields As Boolean

    ''' <summary>
    ''' This per-user key maps each COGO role, held as a value name, to the field name used for
    ''' that role. It is only ever opened read-only.
    ''' </summary>
    Private Const _COGOREGISTRYKEY As String =
        "Software\ESRI\Desktop10.5\ArcMap\Garcia\CogoFeatureClass\"

    ' The SolvofenCogo class constructor.
    Public Sub New(ByVal featureLayer As IFeatureLayer2)
        ' featureLayer must not be Nothing. HasCogoFields is set once here, so field changes
        ' made later are not seen.
        CheckForCogoFields(featureLayer.FeatureClass)
        Me._featureLayer = featureLayer
    End Sub

    ''' <summary>
    ''' The flag that determines if the feature class has at least one COGO field.
    ''' </summary>
    ''' <value>The flag that represents a feature class containing one or more COGO fields.</value>
    Public ReadOnly Property HasCogoFields As Boolean
        Get
            Return Me._hasCogoFields
        End Get
    End Property

    Public Shared Function GetCogoDistanceFieldIndex(featureClass As IFeatureClass) As Integer
        Dim idx As Integer = -1

        Dim CurrentUserRoot As RegistryKey = Registry.CurrentUser

        ' OpenSubKey returns Nothing when the key does not exist. In that case only the
        ' default field name is used.
        Dim RegistrySubKey As RegistryKey = CurrentUserRoot.OpenSubKey(_COGOREGISTRYKEY, False)

        Dim regValues() As String = Nothing

        ' initialize the field name
        Dim distanceField As String = ""

        If Not (RegistrySubKey Is Nothing) Then

            Dim i As Integer
            ' store the list of value names under the registry key
            regValues = RegistrySubKey.GetValueNames()

            For i = LBound(regValues) To UBound(regValues)

                ' The value name must match Distance exactly, case included.
                If (regValues(i) = "Distance") Then
                    distanceField = RegistrySubKey.GetValue(regValues(i)).ToString
                    Exit For
                End If
            Next i

            'close the subkey and hive
            RegistrySubKey.Close()
            CurrentUserRoot.Close()
        End If

        ' When the registry gives no name, the field named Distance is looked up.
        If distanceField = "" Then distanceField = "Distance"

        Dim dataset As IDataset = CType(featureClass, IDataset)
        Dim sqlSyntax As ISQLSyntax = CType(dataset.Workspace, ISQLSyntax)
        Dim fields As IFields2 = CType(featureClass.Fields, IFields2)

        ' Qualified names are matched without their qualifiers. idx stays -1 when no field
        ' matches.
        fields.FindFieldIgnoreQualification(sqlSyntax, distanceField, idx)

        'set the arrays back to their default value (Nothing)
        regValues = Nothing

        'free the registry objects
        RegistrySubKey = Nothing
        CurrentUserRoot = Nothing

        Return idx
    End Function

    ''' <summary>
    ''' Updates COGO attributes of the selected COGO feature.
    ''' </summary>
    ''' <param name="application">the IAppplication interface</param>
    Public Sub UpdateCogoAttributes(application As IApplication)
        ' The command is run only for a layer that passed the COGO field check at
        ' construction.
        If Me._hasCogoFields = False Then Exit Sub

        If application Is Nothing Or Me._featureLayer Is Nothing Then Exit Sub
        Dim featureSelection As IFeatureSelection = CType(Me._featureLayer, IFeatureSelection)
        ' With nothing selected, there is nothing to update.
        If featureSelection.SelectionSet.Count <= 0 Then Exit Sub

        'Find the update COGO attributes command and fire the command code.
        Dim uid As IUID = New UIDClass
        uid.Value = "esriEditor.UpdateCOGOAttributesCommand"
        Dim commandItem As ICommandItem = application.Document.CommandBars.Find(uid, False, False)
        ' If the command is not in the application's command bars, the method does nothing.
        If commandItem Is Nothing Then Exit Sub
        Try
            commandItem.Execute()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Checks to see if a feature class contains Cogo fields.
    ''' </summary>
    ''' <param name="featureClass">The feature class to check.</param>
    Private Sub CheckForCogoFields(featureClass As IFeatureClass)
        Dim hasCogo As Boolean = False

        'Search for the COGO fields in the COGO Registry Settings.
        Dim currentUserRoot As RegistryKey = Registry.CurrentUser
        Dim registrySubKey As RegistryKey = currentUserRoot.OpenSubKey(_COGOREGISTRYKEY, False)

        'Create temporary work variables and sort the field names.
        Dim regValues() As String = Nothing
        Dim cogoFieldsList As SortedList = New SortedList
        Dim regValueContent As Object = Nothing

        'Store the list of value names in the registry key's sorted list if the registry settings exist.
        'Store all the values from the value names.
        If (registrySubKey IsNot Nothing) Then
            regValues = registrySubKey.GetValueNames()
            For count As Integer = LBound(regValues) To UBound(regValues)
                'Store the value from the specified value name.
                regValueContent = registrySubKey.GetValue(regValues(count))
                If regValueContent IsNot Nothing Then
                    ' Value names are unique within a registry key, so Add never meets a
                    ' duplicate here.
                    cogoFieldsList.Add(regValues(count), regValueContent.ToString)
                End If
            Next
            registrySubKey.Close()
            currentUserRoot.Close()
        End If

        'If the COGO settings are not in the Registry, manually add the COGO fields to the sorted list.
        If cogoFieldsList.Contains("Angle") = False Then cogoFieldsList.Add("Angle", "Direction")
        If cogoFieldsList.Contains("ArcLength") = False Then cogoFieldsList.Add("ArcLength", "ArcLength")
        If cogoFieldsList.Contains("Delta") = False Then cogoFieldsList.Add("Delta", "Delta")
        If cogoFieldsList.Contains("Distance") = False Then cogoFieldsList.Add("Distance", "Distance")
        If cogoFieldsList.Contains("Radius") = False Then cogoFieldsList.Add("Radius", "Radius")
        If cogoFieldsList.Contains("Side") = False Then cogoFieldsList.Add("Side", "Side")
        If cogoFieldsList.Contains("Tangent") = False Then cogoFieldsList.Add("Tangent", "Tangent")

        'Exit the function if the Cogo fields list does not hold exactly the seven Cogo fields.
        If cogoFieldsList.Count <> 7 Then
            regValueContent = Nothing
            cogoFieldsList = Nothing
            regValues = Nothing
            registrySubKey = Nothing
            currentUserRoot = Nothing
            Me._hasCogoFields = hasCogo
            Exit Sub
        End If

        'Open the layer's feature class if cogo fields are stored in the cogo fields list.
        Dim dataset As IDataset = CType(featureClass, IDataset)
        Dim sqlSyntax As ISQLSyntax = CType(dataset.Workspace, ISQLSyntax)

        Dim cogoField As String = ""
        Dim fieldIdx As Integer = -1
        Dim fields As IFields2 = CType(featureClass.Fields, IFields2)

        'Check if the cogo fields stored in the registry exists in the layer's feature class.  
        'Loop through the fields in the cogo field list to determine if the cogo fields exist.
        For index As Integer = 0 To cogoFieldsList.Count - 1
            cogoField = cogoFieldsList.GetByIndex(index).ToString
            fields.FindFieldIgnoreQualification(sqlSyntax, cogoField, fieldIdx)

            'Determine if the angle or direction field exist. Search for the other field if neither field exists.
            If fieldIdx = -1 AndAlso (cogoField = "Direction" Or cogoField = "Angle") Then
                If cogoField = "Direction" Then
                    fields.FindFieldIgnoreQualification(sqlSyntax, "Angle", fieldIdx)
                ElseIf cogoField = "Angle" Then
                    fields.FindFieldIgnoreQualification(sqlSyntax, "Direction", fieldIdx)
                End If
            End If

            'Stop checking if the current cogo field does not exist. 
            If fieldIdx = -1 Then Exit For
        Next index

        'Indicate that there are cogo fields when all of them exist.
        If fieldIdx <> -1 Then hasCogo = True

        'Set the temporary variables to Nothing and destroy the registry objects.
        regValueContent = Nothing
        cogoFieldsList = Nothing
        regValues = Nothing
        registrySubKey = Nothing
        currentUserRoot = Nothing

        ' The flag is True only when every role's field was found, because the loop stops with
        ' fieldIdx at -1 at the first missing one.
        Me._hasCogoFields = hasCogo    'Set the has cogo fields flag.
    End Sub
End Class
