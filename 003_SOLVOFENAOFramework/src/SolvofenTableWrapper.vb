' Exposes the rows of a geodatabase table as a bindable list whose columns are the table's fields,
' so a grid can show and edit records. The constructor builds one SolvofenFieldPropertyDescriptor
' per field, in field order. GetItemProperties hands those descriptors to binding consumers in
' place of the IRow type's own members. AddData fills the list either from the whole table or from
' a selection set, clearing it first each time. The optional editor is only passed on to the
' descriptors.
Option Strict On

Imports ESRI.ArcGIS.Geodatabase
Imports System.ComponentModel
Imports System.Collections.Generic
Imports ESRI.ArcGIS.Editor
Imports System.Runtime.InteropServices

<ClassInterface(ClassInterfaceType.None), ComVisible(False)> _
Public Class SolvofenTableWrapper
    Inherits BindingList(Of IRow)
    Implements ITypedList

#Region "Local Declarations"
    Private _table As ITable
    ''' <summary>
    ''' One descriptor per table field, built once in the constructor and never changed afterwards.
    ''' </summary>
    Private _fakePropertiesList As New List(Of PropertyDescriptor)
#End Region

#Region "Constructors"
    Public Sub New( _
      ByVal table As ITable, _
            Optional ByVal editor As IEditor3 = Nothing)
        MyBase.New()
        _table = table
        Dim fields As IFields2 = CType(_table.Fields, IFields2)

        GenerateFakeProperties(table, fields, editor)

    End Sub

#End Region

#Region "ITypedList Implementations"
    Public Function GetItemProperties( _
    ByVal listAccessors() As PropertyDescriptor) _
    As PropertyDescriptorCollection _
    Implements ITypedList.GetItemProperties

        Dim propColl As PropertyDescriptorCollection = Nothing
        If (listAccessors Is Nothing) Then
            ' With no accessors the binding asks for the top-level columns, so every field
            ' descriptor is returned.
            propColl = New PropertyDescriptorCollection(_fakePropertiesList.ToArray)
        Else
            Dim propList As New List(Of PropertyDescriptor)
            For Each descriptor As PropertyDescriptor In listAccessors
                ' Only accessors that are among this list's own descriptors are kept, so unknown
                ' accessors yield an empty collection.
                If (_fakePropertiesList.Contains(descriptor)) Then
                    propList.Add(descriptor)
                End If
            Next
            propColl = New PropertyDescriptorCollection(propList.ToArray)
        End If
        Return propColl
    End Function

    Public Function GetListName( _
    ByVal listAccessors() As PropertyDescriptor) _
    As String Implements ITypedList.GetListName
        Dim tableDS As IDataset = CType(_table, IDataset)

        ' The table's dataset name serves as the list name.
        Return tableDS.Name
    End Function

#End Region


    ''' <summary>
    ''' Add all records from an entire table to the table wrapper
    ''' </summary>
    Public Sub AddData()
        ' Clearing first makes repeated calls replace the rows rather than append to them.
        Clear()
        ' A Nothing filter returns every row, and False asks for a non-recycling cursor so each
        ' IRow kept in the list is a separate object.
        Dim cursor As ICursor = _table.Search(Nothing, False)
        Dim row As IRow = cursor.NextRow

        While (Not row Is Nothing)
            MyBase.Add(row)
            row = cursor.NextRow
        End While
    End Sub

    ''' <summary>
    ''' Add selected records to the table wrapper
    ''' </summary>
    Public Sub AddData(ByVal selectionSet As ISelectionSet2)
        Clear()
        Dim cursor As ICursor = Nothing
        ' The cursor comes back through the third argument, again non-recycling so the stored rows
        ' stay distinct.
        selectionSet.Search(Nothing, False, cursor)
        Dim row As IRow = cursor.NextRow

        While (Not row Is Nothing)
            MyBase.Add(row)
            row = cursor.NextRow
        End While
    End Sub

    Private Sub GenerateFakeProperties( _
                ByVal table As ITable, _
                ByVal fields As IFields2, _
                ByVal editor As IEditor3)

        Dim fld As IField2 = Nothing
        Dim fieldPropDesc As SolvofenFieldPropertyDescriptor = Nothing
        ' The loop index is passed on so each descriptor knows its field's position in the table.
        For eachField As Integer = 0 To fields.FieldCount - 1
            fld = CType(fields.Field(eachField), IField2)
            fieldPropDesc = New SolvofenFieldPropertyDescriptor( _
                                            table, _
                                            fld, _
                                            eachField, _
                                            editor)
            _fakePropertiesList.Add(fieldPropDesc)
        Next
    End Sub



End Class
