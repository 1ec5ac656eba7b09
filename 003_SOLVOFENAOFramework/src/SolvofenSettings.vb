' Shared helpers that read product settings from a project's SetupTable. Each one returns an empty
' string, Nothing or an empty dictionary when the project is Nothing or has no setup table, and
' most also do so when the project is not of the expected product type. Values are looked up by a
' product section, a user scope ("Any", or a domain-qualified user name for per-user data), a
' group and a variable name. Overlay layers are built in two passes: shared definitions first,
' then encrypted per-user credentials merged onto them.
Imports System.IO
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ArcMapUI

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports SOLVOFEN.solvofenSystem

''' <summary>
''' ComVisible(False) keeps this class out of COM exposure.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> Public Class SolvofenSettings

#Region " Common Module Functions"

    Public Shared Function GetCountyName(project As solvofenSystem.Net.SolvofenProject) As String
        Dim textResult As String = ""

        If project Is Nothing Then Return textResult
        If project.SetupTable Is Nothing Then Return textResult
        ' ParcelBuilder and FARMS keep the county under different keys. Any other product type
        ' falls through and returns "".
        Select Case project.ProjectType
            Case SolvofenProductCode.ParcelBuilder
                textResult = project.SetupTable.SelectVariableValue("ParcelBuilder", "Any", "", "COUNTY")
            Case SolvofenProductCode.FARMS
                textResult = project.SetupTable.SelectVariableValue("FARMS", "Any", "FARMS", "CountyName")
        End Select

        Return textResult
    End Function

    Public Shared Function GetFarmsPbaIdentities(farmsProject As solvofenSystem.Net.SolvofenProject) As solvofenSystem.Net.SolvofenFarmsPbaIdentities
        Dim identities As solvofenSystem.Net.SolvofenFarmsPbaIdentities = Nothing

        ' Exit Function returns the default value, so these early exits yield Nothing rather than
        ' an empty identities object.
        If farmsProject Is Nothing Then Exit Function
        With farmsProject
            If Not .ProjectType = SolvofenProductCode.FARMS Then Exit Function
            If .SetupTable Is Nothing Then Exit Function

            Dim results As String = .SetupTable.SelectVariableValue("FARMS", "Any", "FARMS", "PBAParcelTableColumns")
            identities = New solvofenSystem.Net.SolvofenFarmsPbaIdentities
            identities.Deserialize(results)

        End With

        Return identities
    End Function

    Public Shared Function GetFarmsOverlayLayers(farmsProject As solvofenSystem.Net.SolvofenProject) As Dictionary(Of String, Farms.FarmsOverlayLayer)
        Dim layer As Farms.FarmsOverlayLayer
        Dim overlayLayers As New Dictionary(Of String, Farms.FarmsOverlayLayer)
        Dim components() As String = Nothing
        Dim parts() As String = Nothing
        ' The delimiter starts as the default Char. It is handed to SelectComponents and then used
        ' to split every component string.
        Dim delimiter As Char = Nothing
        Dim serializer As System.Xml.Serialization.XmlSerializer = Nothing

        If farmsProject Is Nothing Then Return overlayLayers
        With farmsProject
            If Not .ProjectType = solvofenSystem.SolvofenProductCode.FARMS Then Return overlayLayers
            If .SetupTable Is Nothing Then Return overlayLayers
            Dim readUserOverrides As Boolean = False

            components = farmsProject.SetupTable.SelectComponents("FARMS", "Any", "OverlayLayers", delimiter)
            If Not (components Is Nothing) AndAlso components.Length > 0 Then
                For index As Integer = 0 To components.Length - 1
                    ' Each component must split into at least three parts. Part 0 is the layer
                    ' identifier and part 2 is the layer data; part 1 is not read here.
                    parts = components(index).Split(delimiter)
                    layer = New Farms.FarmsOverlayLayer
                    ' Layer data comes in two formats. Text starting with "<" is XML read by
                    ' XmlSerializer, which supplies the identifier itself. Any other text goes to
                    ' the layer's own Deserialize, with the identifier taken from part 0.
                    If Not parts(2).StartsWith("<") Then
                        layer.LayerIdentifier = parts(0)
                        layer.Deserialize(parts(2))
                    Else
                        serializer = New System.Xml.Serialization.XmlSerializer(layer.GetType)
                        Using reader As TextReader = New System.IO.StringReader(parts(2))
                            layer = CType(serializer.Deserialize(reader), Farms.FarmsOverlayLayer)
                        End Using
                    End If
                    ' A single remote-database layer that does not use OS authentication is enough
                    ' to trigger the per-user pass below.
                    If layer.GDBType = ESRI.ArcGIS.Geodatabase.esriWorkspaceType.esriRemoteDatabaseWorkspace Then
                        If Not layer.IsOSAuthentication Then readUserOverrides = True
                    End If
                    ' Add throws on a duplicate identifier. The dictionary stores a clone rather
                    ' than the parsed instance.
                    overlayLayers.Add(layer.LayerIdentifier, layer.Clone)
                Next
            End If

            If readUserOverrides Then
                Dim username As String = Environment.UserName
                Dim userDomain As String = Environment.UserDomainName
                If Not userDomain.Equals("") Then
                    username = userDomain & "\" & username
                End If
                Dim decryptedLayerXml As String = ""
                Dim overlaySettings As System.IO.StringReader = Nothing

                'override parts with data has won't be stored in Arcgis (userdependent)
                components = farmsProject.SetupTable.SelectComponents("FARMS", username, "OverlayLayers", delimiter)
                If Not (components Is Nothing) AndAlso components.Length > 0 Then
                    For index As Integer = 0 To components.Length - 1
                        parts = components(index).Split(delimiter)
                        ' Per-user entries whose identifier was not loaded in the shared pass are
                        ' ignored.
                        If overlayLayers.ContainsKey(parts(0)) Then
                            layer = New Farms.FarmsOverlayLayer
                            ' Per-user layer data is always encrypted XML. It is decrypted with
                            ' the FARMS product code name as the second argument, then
                            ' deserialized.
                            decryptedLayerXml = solvofenSystem.Net.SolvofenEncryption.Decrypt(parts(2), SolvofenProductCode.FARMS.ToString)
                            overlaySettings = New System.IO.StringReader(decryptedLayerXml)
                            serializer = New System.Xml.Serialization.XmlSerializer(layer.GetType)
                            layer = CType(serializer.Deserialize(overlaySettings), Farms.FarmsOverlayLayer)

                            ' Only the user name, password and feature class version are copied
                            ' onto the stored layer. Every other setting keeps its value from the
                            ' shared definition.
                            With overlayLayers.Item(parts(0))
                                .Username = layer.Username
                                .Password = layer.Password
                                .FeatureclassVersion = layer.FeatureclassVersion
                            End With
                        End If
                    Next
                End If
            End If
        End With

        Return overlayLayers
    End Function

    ''' <summary>
    ''' Only ParcelBuilder projects carry a parcel table name. FARMS and other types return "".
    ''' </summary>
    Public Shared Function GetParcelTableName(pbaProject As solvofenSystem.Net.SolvofenProject) As String
        Dim textResult As String = ""

        If pbaProject Is Nothing Then Return textResult
        With pbaProject
            If Not .ProjectType = solvofenSystem.SolvofenProductCode.ParcelBuilder Then Return textResult
            If .SetupTable Is Nothing Then Return textResult

            textResult = .SetupTable.SelectVariableValue("ParcelBuilder", "Any", "", "PARCELTABLE")
        End With

        Return textResult
    End Function

    ''' <summary>
    ''' Only FARMS projects are read, from the Overlay group of the FARMS section.
    ''' </summary>
    Public Shared Function GetParcelLayerPinField(farmsProject As solvofenSystem.Net.SolvofenProject) As String
        Dim strResult As String = ""

        If farmsProject Is Nothing Then Return strResult
        With farmsProject
            If Not .ProjectType = solvofenSystem.SolvofenProductCode.FARMS Then Return strResult
            If .SetupTable Is Nothing Then Return strResult

            strResult = .SetupTable.SelectVariableValue("FARMS", "Any", "Overlay", "ParcelLayerPinField")
        End With

        Return strResult
    End Function

    ''' <summary>
    ''' Returns Nothing for a missing or non-ParcelBuilder project, or when PINGLYPHDATABASE is
    ''' empty or whitespace. In those cases both ByRef granularity arguments keep whatever the
    ''' caller passed in.
    ''' </summary>
    Public Shared Function GetPbaParcelGlyph(pbaProject As solvofenSystem.Net.SolvofenProject, ByRef initGranularity As String, ByRef maxGranularity As String) As SolvofenPinFoundry.clsSolvofenPin
        Dim result As SolvofenPinFoundry.clsSolvofenPin = Nothing

        If pbaProject Is Nothing Then Exit Function
        With pbaProject
            If Not .ProjectType = solvofenSystem.SolvofenProductCode.ParcelBuilder Then Exit Function
            If .SetupTable Is Nothing Then Exit Function

            Dim strSerializedPin As String = .SetupTable.SelectVariableValue("ParcelBuilder", "Any", "", "PINGLYPHDATABASE")
            If strSerializedPin.Trim.Equals("") Then Exit Function

            Dim pins As New SolvofenPinFoundry.clsSolvofenPins
            ' Any entry named "Database" is cleared first so that Create can use that name.
            If pins.Exists("Database") Then
                pins.Remove("Database")
            End If
            result = pins.Create("Database", "Database")
            ' The stored pin text is parsed with "~" passed as the second argument. The
            ' granularity outputs are set only after a pin has been built.
            result.DeSerialize(strSerializedPin, "~")
            initGranularity = .SetupTable.SelectVariableValue("ParcelBuilder", "Any", "", "INITIALGRANULARITY")
            maxGranularity = .SetupTable.SelectVariableValue("ParcelBuilder", "Any", "", "MAXGRANULARITY")
        End With

        Return result
    End Function

    Public Shared Function GetPbaProject(farmsProject As solvofenSystem.Net.SolvofenProject, ByRef message As String) As solvofenSystem.Net.SolvofenProject
        Dim pbaProject As solvofenSystem.Net.SolvofenProject = Nothing

        ' The failure text is set up front so every early exit returns it. It is cleared only
        ' after all three checks pass.
        message = "The project was either nothing, not a farms project, or the connection was closed."
        If farmsProject Is Nothing Then Exit Function
        With farmsProject
            If Not .ProjectType = solvofenSystem.SolvofenProductCode.FARMS Then Exit Function
            If .SetupTable Is Nothing Then Exit Function

            message = ""
            pbaProject = New solvofenSystem.Net.SolvofenProject
            Dim reader As TextReader = Nothing
            Dim serializer As System.Xml.Serialization.XmlSerializer = Nothing
            Dim strSerializedProject As String = .SetupTable.SelectVariableValue("FARMS", "Any", "FARMS", "PBAConnection")
            ' An empty PBAConnection value yields a default-constructed project, not Nothing, with
            ' an empty message.
            If Not strSerializedProject.Equals("") Then
                reader = New System.IO.StringReader(strSerializedProject)
                serializer = New System.Xml.Serialization.XmlSerializer(pbaProject.GetType)
                Try
                    pbaProject = CType(serializer.Deserialize(reader), solvofenSystem.Net.SolvofenProject)
                Catch ex As Exception
                    ' On a deserialization error, the message combines the ParcelBuilder product
                    ' name with the exception text, and the function returns Nothing.
                    message = "There was an issue with loading " & solvofenSystem.Net.SolvofenProductInformation.GetProductName(SolvofenProductCode.ParcelBuilder) & "'s project settings." & _
                       System.Environment.NewLine & ex.Message
                    pbaProject = Nothing
                End Try
            End If
        End With

        Return pbaProject
    End Function

    Public Shared Function GetStateCode(project As solvofenSystem.Net.SolvofenProject) As String
        Dim textResult As String = ""

        If project Is Nothing Then Return textResult
        If project.SetupTable Is Nothing Then Return textResult

        ' As with the county, each product type has its own key, and unlisted types return "".
        Select Case project.ProjectType
            Case SolvofenProductCode.ParcelBuilder
                textResult = project.SetupTable.SelectVariableValue("ParcelBuilder", "Any", "", "STATE")
            Case SolvofenProductCode.FARMS
                textResult = project.SetupTable.SelectVariableValue("FARMS", "Any", "FARMS", "StateCode")
        End Select

        Return textResult
    End Function

#End Region

End Class
