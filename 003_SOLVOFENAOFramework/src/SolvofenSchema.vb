' Shared helpers that copy schema between geodatabase feature classes. ExportAnnotationSchema
' creates an empty annotation feature class in a target feature dataset. The new class reuses the
' source's fields, class identifiers, shape field name, label properties, reference scale and
' symbol collection. It returns Nothing when an input is missing, the name is blank, or the source
' is not an annotation class. ExportSubtypes copies the subtype field assignment, each subtype
' code and name, and the default code to another class. It does so only when the target has no
' subtypes yet and has a matching long integer field.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Public NotInheritable Class SolvofenSchema
    Public Sub New()
        MyBase.New()
    End Sub
    Public Shared Function ExportAnnotationSchema(ByVal sourceFC As IFeatureClass, ByVal targetFD As IFeatureDataset, ByVal targetFCName As String) As IFeatureClass
        ExportAnnotationSchema = Nothing
        ' Uses Or, so all three tests are evaluated; Trim rejects names made only of spaces. Any
        ' failure leaves the result Nothing.
        If sourceFC Is Nothing Or targetFD Is Nothing Or Trim(targetFCName) = "" Then GoTo CleanUp

        ' Only annotation classes carry the annotation extension read below, so other feature
        ' types are rejected.
        If sourceFC.FeatureType <> esriFeatureType.esriFTAnnotation Then GoTo CleanUp


        'get all annotation properties from annotation subclasses
        Dim annoClassExt As IAnnotationClassExtension
        ' The annotation extension holds the reference scale, label properties and symbol
        ' collection that the new class takes over.
        annoClassExt = CType(sourceFC.Extension, IAnnotationClassExtension)
        Dim symbolCol As ISymbolCollection2
        symbolCol = CType(annoClassExt.SymbolCollection, ISymbolCollection2)
        ' Positions the symbol enumeration at its start before it is read and handed on.
        symbolCol.Reset()
        Dim symbolId As ISymbolIdentifier2
        symbolId = CType(symbolCol.Next, ISymbolIdentifier2)
        Dim graphicsLayerScale As IGraphicsLayerScale
        ' Reference scale and units are copied so text in the new class is sized as in the source.
        graphicsLayerScale = New GraphicsLayerScale
        With graphicsLayerScale
            .ReferenceScale = annoClassExt.ReferenceScale
            .Units = annoClassExt.ReferenceScaleUnits
        End With
        Dim annoPropsCol As IAnnotateLayerPropertiesCollection2
        annoPropsCol = CType(annoClassExt.AnnoProperties, IAnnotateLayerPropertiesCollection2)


        'Create annotation Feature Class
        Dim annoDescriptor As IObjectClassDescription
        annoDescriptor = New AnnotationFeatureClassDescription()
        Dim fcDescriptor As IFeatureClassDescription
        fcDescriptor = annoDescriptor
        Dim targetWSAnno As IFeatureWorkspaceAnno
        targetWSAnno = CType(targetFD.Workspace, IFeatureWorkspaceAnno)
        Dim sourceFields As IFields2
        sourceFields = CType(sourceFC.Fields, IFields2)
        ' CLSID and EXTCLSID come from the source so the new class is the same annotation type.
        ' "DEFAULT" is the configuration keyword and Nothing means no related feature class. The
        ' final False is the autoCreate flag.
        ExportAnnotationSchema = targetWSAnno.CreateAnnotationClass(targetFCName, _
                                                                    sourceFields, _
                                                                    sourceFC.CLSID, _
                                                                    sourceFC.EXTCLSID, _
                                                                    sourceFC.ShapeFieldName, _
                                                                    "DEFAULT", _
                                                                    targetFD, _
                                                                    Nothing, _
                                                                    annoPropsCol, _
                                                                    graphicsLayerScale, _
                                                                    symbolCol, _
                                                                    False)

' Reached both after creation and from the early exits; the function result set earlier is kept.
CleanUp:
        sourceFields = Nothing
        targetWSAnno = Nothing
        fcDescriptor = Nothing
        annoDescriptor = Nothing
        annoPropsCol = Nothing
        graphicsLayerScale = Nothing
        symbolCol = Nothing
        symbolId = Nothing
        annoClassExt = Nothing
    End Function

    Public Shared Sub ExportSubtypes(ByVal sourceFC As IFeatureClass, ByVal targetFC As IFeatureClass)
        '--------------------------------------------------------------------------------------'
        ' Purpose:  Exports subtypes from one feature class to another
        '--------------------------------------------------------------------------------------'

        'ISubtypes interface provides access to subtypes before the field is added
        Dim sourceSubtypes As ISubtypes
        Dim targetSubtypes As ISubtypes
        ' ISubtypes on the source supplies the subtype field name, the codes and the default code.
        sourceSubtypes = CType(sourceFC, ISubtypes)

        'if there are no subtypes then we are done
        If Not sourceSubtypes.HasSubtype Then Exit Sub

        'next copy the subtype field name, subtypes, and defaults to the target object class
        Dim subtypeField As String
        subtypeField = sourceSubtypes.SubtypeFieldName
        targetSubtypes = CType(targetFC, ISubtypes)

        'stop if targetFC already has subtypes defined
        If targetSubtypes.HasSubtype Then Exit Sub

        'if the designated subtype field exists in targetFC and is long integer... 
        'assign the designated subtype field and copy the subtype dictionary
        Dim targetDs As IDataset
        targetDs = CType(targetFC, IDataset)

        Dim targetsqlsyntax As ISQLSyntax
        targetsqlsyntax = CType(targetDs.Workspace, ISQLSyntax)

        Dim targetFields As IFields2
        targetFields = CType(targetFC.Fields, IFields2)

        Dim fieldIndex As Integer
        fieldIndex = -1

        ' Finds the field whether or not its name carries database or owner qualification, using
        ' the target workspace's SQL syntax; the index stays -1 when nothing matches.
        targetFields.FindFieldIgnoreQualification(targetsqlsyntax, subtypeField, fieldIndex)

        If fieldIndex = -1 Then Exit Sub

        Dim targetField As IField2
        targetField = CType(targetFields.Field(fieldIndex), IField2)

        ' Only a long integer field is accepted here; any other type leaves the target unchanged.
        If targetField.Type = esriFieldType.esriFieldTypeInteger Then

            ' The target's own field name is used, which may differ from the source name in
            ' qualification.
            targetSubtypes.SubtypeFieldName = targetField.Name

            Dim subtypeName As String
            subtypeName = ""

            Dim subtypeCode As Integer
            subtypeCode = -1

            Dim enumsubtype As IEnumSubtype
            enumsubtype = sourceSubtypes.Subtypes
            enumsubtype.Reset()
            ' Next returns the name and writes the code into subtypeCode; an empty name ends the
            ' enumeration.
            subtypeName = enumsubtype.Next(subtypeCode)
            Do While Len(subtypeName) <> 0

                targetSubtypes.AddSubtype(subtypeCode, subtypeName)
                subtypeName = enumsubtype.Next(subtypeCode)
            Loop

            ' Set after the loop so the default code refers to a subtype already added.
            targetSubtypes.DefaultSubtypeCode = sourceSubtypes.DefaultSubtypeCode

        End If

    End Sub

End Class
