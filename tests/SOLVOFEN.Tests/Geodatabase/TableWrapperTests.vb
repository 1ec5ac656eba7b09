Imports System.ComponentModel
Imports ESRI.ArcGIS.Geodatabase
Imports SOLVOFEN.AO.Framework

Namespace AOGeodatabase

    ''' <summary>
    ''' A13 on a geodatabase file: SolvofenTableWrapper lists a table's rows, shows values through the
    ''' subtype's or the field's coded-value domain, and checks edits before storing them.
    ''' </summary>
    Public Class TableWrapperTests
        Inherits GeodatabaseTestData

        ''' <summary>
        ''' Each test wraps Parcels in a SolvofenTableWrapper and loads its rows with AddData,
        ''' either all of them or those of a SelectionSet. Values are read and written through the
        ''' PropertyDescriptors the wrapper lists, which Descriptor finds by exact-case field name.
        ''' Writes reach the row only inside an edit session on the workspace. A refused value
        ''' leaves the row unchanged and raises a message that SetupDialogDriver captures.
        ''' </summary>
        Private Shared Function Descriptor(wrapper As SolvofenTableWrapper, fieldName As String) As PropertyDescriptor
            Return wrapper.GetItemProperties(Nothing).Find(fieldName, False)
        End Function

        <Fact>
        Public Sub WrapperShowsRowsThroughTheSubtypeOrTheFieldDomain()
            Dim wrapper As New SolvofenTableWrapper(Open().OpenTable("Parcels"))
            wrapper.AddData()

            Assert.Equal(2, wrapper.Count)
            Assert.Equal("Parcels", wrapper.GetListName(Nothing))
            ' Row 1 is of subtype 1, whose domain names AG "Cropland"; row 2 has no subtype and uses the field's domain.
            Assert.Equal("Cropland", Descriptor(wrapper, "Landuse").GetValue(wrapper(0)))
            Assert.Equal("Residential", Descriptor(wrapper, "Landuse").GetValue(wrapper(1)))
            ' A NULL date is shown as the text "<Null>" rather than as an empty value.
            Assert.Equal("<Null>", Descriptor(wrapper, "Surveyed").GetValue(wrapper(1)))
            ' A geometry field shows its shape type's name instead of its coordinates.
            Assert.Equal("Polygon", Descriptor(wrapper, "Shape").GetValue(wrapper(0)))
            Assert.Equal("Subtype Field", Descriptor(wrapper, "Kind").Description)
            Assert.True(Descriptor(wrapper, "OBJECTID").IsReadOnly)
        End Sub

        <Fact>
        Public Sub WrapperListsOnlyTheSelectedRows()
            Dim table As ITable = Open().OpenTable("Parcels")
            Dim selection As New SelectionSet(table)
            ' Only OID 2 is selected, so just row A-2 is listed; its Value(1) is PIN because
            ' OBJECTID is field 0.
            selection.Add(2)
            Dim wrapper As New SolvofenTableWrapper(table)

            wrapper.AddData(selection)

            Assert.Equal(1, wrapper.Count)
            Assert.Equal("A-2", wrapper(0).Value(1))
        End Sub

        <Fact>
        Public Sub EditStoresTheCodeOfATypedNameOnlyWhileTheWorkspaceIsEdited()
            Dim featureWorkspace As IFeatureWorkspace = Open()
            Dim wrapper As New SolvofenTableWrapper(featureWorkspace.OpenTable("Parcels"))
            wrapper.AddData()

            ' No edit session is open, so the set is ignored and row 2 keeps RS in Landuse, field
            ' index 4.
            Descriptor(wrapper, "Landuse").SetValue(wrapper(1), "agriculture")
            Assert.Equal("RS", wrapper(1).Value(4))

            Dim workspaceEdit As IWorkspaceEdit = DirectCast(featureWorkspace, IWorkspaceEdit)
            workspaceEdit.StartEditing(False)
            ' Row 2 has no subtype, so the lower-case name is matched against LanduseCodes and
            ' stored as its code AG.
            Descriptor(wrapper, "Landuse").SetValue(wrapper(1), "agriculture")
            ' The text "7.5" is converted to the Double field's type before storing.
            Descriptor(wrapper, "Acres").SetValue(wrapper(1), "7.5")
            workspaceEdit.StopEditing(True)

            ' A fresh workspace reads the file, so the values must have been saved; the second row
            ' fetched is OBJECTID 2.
            Dim cursor As ICursor = Open().OpenTable("Parcels").Search(Nothing, False)
            cursor.NextRow()
            Dim stored As IRow = cursor.NextRow()
            Assert.Equal("AG", stored.Value(4))
            Assert.Equal(7.5, stored.Value(2))
        End Sub

        ''' <summary>
        ''' Each case gives row 2 a value its field can't hold. 40000 is beyond SMALLINT, and the
        ''' 14-character PIN exceeds VARCHAR(12). The expected texts include their differing
        ''' prefixes exactly.
        ''' </summary>
        <Theory>
        <InlineData("Acres", "many", "Acres: The value you have entered is not a real number.")>
        <InlineData("Kind", "40000", "Kind: The value you have entered appears to be out of range.")>
        <InlineData("Surveyed", "soon", "Surveyed: This field must contain a valid date.")>
        <InlineData("Landuse", "Forest", ": Value Forest is not valid for coded value domain LanduseCodes")>
        <InlineData("PIN", "A-2-0000000000", "Attribute Change: This field will only store up to 12 character(s).")>
        Public Sub EditRefusesAValueTheFieldCannotHold(fieldName As String, value As String, message As String)
            Dim featureWorkspace As IFeatureWorkspace = Open()
            Dim wrapper As New SolvofenTableWrapper(featureWorkspace.OpenTable("Parcels"))
            wrapper.AddData()
            Dim fieldIndex As Integer = wrapper(1).Fields.FindField(fieldName)
            Dim before As Object = wrapper(1).Value(fieldIndex)

            DirectCast(featureWorkspace, IWorkspaceEdit).StartEditing(False)
            ' The driver is in scope only around the one SetValue, so LastMessage is that call's
            ' message.
            Using driver As New Setup.SetupDialogDriver
                Descriptor(wrapper, fieldName).SetValue(wrapper(1), value)
                Assert.Equal(message, driver.LastMessage)
            End Using
            DirectCast(featureWorkspace, IWorkspaceEdit).StopEditing(True)

            ' Although the edits are saved, the refused value never replaced the old one.
            Assert.Equal(before, wrapper(1).Value(fieldIndex))
        End Sub

    End Class

End Namespace
