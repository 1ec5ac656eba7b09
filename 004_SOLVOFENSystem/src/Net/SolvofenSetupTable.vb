Namespace Net

    ''' <summary>
    ''' A project's setup table: one value per product, machine (user or Any), component and
    ''' variable name. Reads and writes go to the database with the values as parameters; Table holds
    ''' the rows for a grid and follows the writes.
    ''' </summary>
    Public Class SolvofenSetupTable

#Region "Global Variables"

        Private _project As SolvofenProject = Nothing
        Private _tableName As String = ""
        Private _table As DataTable = Nothing

#End Region

        Friend Sub New(project As SolvofenProject, tableName As String)
            _project = project
            _tableName = tableName
            ' Keys compare with letter case, as the database's = does.
            _table = New DataTable(tableName) With {.CaseSensitive = True}
            Load()
        End Sub

#Region "Public Properties"

        ''' <summary>
        ''' The rows of the setup table (columns SOLVOFENProduct, MachineTarget, ComponentTarget,
        ''' VBVariableName, VBVariableType, VBVariableValue) with its primary key.
        ''' </summary>
        Public ReadOnly Property Table As DataTable
            Get
                Return _table
            End Get
        End Property

#End Region

#Region "Public Methods"

        ''' <summary>
        ''' The stored value, or "" when there is none.
        ''' </summary>
        Public Function SelectVariableValue(product As String, machine As String, component As String, name As String) As String
            Using command As DbCommand = _project.CreateCommand("")
                command.CommandText = String.Concat("SELECT VBVariableValue FROM ", _tableName, KeyWhere(command, product, machine, component, name))
                Return Convert.ToString(command.ExecuteScalar())
            End Using
        End Function

        ''' <summary>
        ''' Stores the value, replacing the one stored under the same keys.
        ''' </summary>
        Public Sub InsertSetting(product As String, machine As String, component As String, name As String, type As String, value As String)
            WriteSetting(product, machine, component, name, type, value)

            ' Follow the write in Table without touching rows a grid has changed and not saved.
            Dim row As DataRow = FindRow(product, machine, component, name)
            If row Is Nothing Then
                row = _table.Rows.Add(product, machine, component, name, type, value)
                row.AcceptChanges()
            Else
                Dim unchanged As Boolean = (row.RowState = DataRowState.Unchanged)
                row("VBVariableType") = type
                row("VBVariableValue") = value
                If unchanged Then row.AcceptChanges()
            End If
        End Sub

        ''' <summary>
        ''' Deletes the value stored under the keys (name "" is a name like any other).
        ''' </summary>
        Public Sub DeleteSetting(product As String, machine As String, component As String, name As String)
            RemoveSetting(product, machine, component, name)

            Dim row As DataRow = FindRow(product, machine, component, name)
            If row IsNot Nothing Then
                row.Delete()
                row.AcceptChanges()
            End If
        End Sub

        ''' <summary>
        ''' The variables of a component, one string each: name, type and value joined by delimiter,
        ''' which is set to a character that none of them holds.
        ''' </summary>
        Public Function SelectComponents(product As String, machine As String, component As String, ByRef delimiter As Char) As String()
            Dim rows As New List(Of String())
            Using command As DbCommand = _project.CreateCommand("")
                command.CommandText = String.Concat("SELECT VBVariableName, VBVariableType, VBVariableValue FROM ", _tableName,
                                                    KeyWhere(command, product, machine, component, Nothing), " ORDER BY VBVariableName")
                Using reader As DbDataReader = command.ExecuteReader()
                    While reader.Read()
                        rows.Add(New String() {Convert.ToString(reader(0)), Convert.ToString(reader(1)), Convert.ToString(reader(2))})
                    End While
                End Using
            End Using

            delimiter = ChrW(31)
            For Each candidate As Char In "|~^" & ChrW(30) & ChrW(31)
                If Not rows.Any(Function(parts) parts.Any(Function(part) part.Contains(candidate))) Then
                    delimiter = candidate
                    Exit For
                End If
            Next

            Dim separator As String = delimiter
            Return rows.Select(Function(parts) String.Join(separator, parts)).ToArray
        End Function

        ''' <summary>
        ''' Writes the added, changed and deleted rows of a table shaped like Table (usually Table
        ''' itself, bound to a grid) and accepts them.
        ''' </summary>
        Public Sub Update(table As DataTable)
            Dim changed As DataRow() = table.Select("", "", DataViewRowState.Added Or DataViewRowState.ModifiedCurrent Or DataViewRowState.Deleted)

            ' Deletions and renamed keys go first, so a row may take over the keys of another.
            For Each row As DataRow In changed
                If row.RowState = DataRowState.Deleted OrElse row.RowState = DataRowState.Modified Then
                    RemoveSetting(Convert.ToString(row("SOLVOFENProduct", DataRowVersion.Original)), Convert.ToString(row("MachineTarget", DataRowVersion.Original)),
                                  Convert.ToString(row("ComponentTarget", DataRowVersion.Original)), Convert.ToString(row("VBVariableName", DataRowVersion.Original)))
                End If
            Next
            For Each row As DataRow In changed
                If row.RowState = DataRowState.Added OrElse row.RowState = DataRowState.Modified Then
                    WriteSetting(Convert.ToString(row("SOLVOFENProduct")), Convert.ToString(row("MachineTarget")), Convert.ToString(row("ComponentTarget")),
                                 Convert.ToString(row("VBVariableName")), Convert.ToString(row("VBVariableType")), Convert.ToString(row("VBVariableValue")))
                End If
            Next
            table.AcceptChanges()

            If table IsNot _table Then Load()
        End Sub

#End Region

#Region "Private Methods"

        ''' <summary>
        ''' Fills Table from the database, with the table's primary key.
        ''' </summary>
        Private Sub Load()
            _table.Clear()
            Using command As DbCommand = _project.CreateCommand(String.Concat("SELECT * FROM ", _tableName,
                                                                              " ORDER BY SOLVOFENProduct, MachineTarget, ComponentTarget, VBVariableName"))
                Using adapter As DbDataAdapter = _project.CreateDataAdapter()
                    adapter.SelectCommand = command
                    adapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
                    adapter.Fill(_table)
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' The WHERE clause on the keys, adding their parameters to the command; name Nothing leaves
        ''' the name out.
        ''' </summary>
        Private Function KeyWhere(command As DbCommand, product As String, machine As String, component As String, name As String) As String
            Dim clause As String = String.Concat(" WHERE SOLVOFENProduct = ", _project.AddParameter(command, "product", product),
                                                 " AND MachineTarget = ", _project.AddParameter(command, "machine", machine),
                                                 " AND ComponentTarget = ", _project.AddParameter(command, "component", component))
            If name IsNot Nothing Then clause = String.Concat(clause, " AND VBVariableName = ", _project.AddParameter(command, "name", name))
            Return clause
        End Function

        ''' <summary>
        ''' Updates the stored row, or inserts one when there is none.
        ''' </summary>
        Private Sub WriteSetting(product As String, machine As String, component As String, name As String, type As String, value As String)
            Dim count As Integer = 0
            Using command As DbCommand = _project.CreateCommand("")
                Dim setClause As String = String.Concat(" SET VBVariableType = ", _project.AddParameter(command, "type", type),
                                                        ", VBVariableValue = ", _project.AddParameter(command, "value", value))
                command.CommandText = String.Concat("UPDATE ", _tableName, setClause, KeyWhere(command, product, machine, component, name))
                count = command.ExecuteNonQuery()
            End Using
            If count > 0 Then Exit Sub

            Using command As DbCommand = _project.CreateCommand("")
                command.CommandText = String.Concat("INSERT INTO ", _tableName,
                                                    " (SOLVOFENProduct, MachineTarget, ComponentTarget, VBVariableName, VBVariableType, VBVariableValue) VALUES (",
                                                    _project.AddParameter(command, "product", product), ", ",
                                                    _project.AddParameter(command, "machine", machine), ", ",
                                                    _project.AddParameter(command, "component", component), ", ",
                                                    _project.AddParameter(command, "name", name), ", ",
                                                    _project.AddParameter(command, "type", type), ", ",
                                                    _project.AddParameter(command, "value", value), ")")
                command.ExecuteNonQuery()
            End Using
        End Sub

        Private Sub RemoveSetting(product As String, machine As String, component As String, name As String)
            Using command As DbCommand = _project.CreateCommand("")
                command.CommandText = String.Concat("DELETE FROM ", _tableName, KeyWhere(command, product, machine, component, name))
                command.ExecuteNonQuery()
            End Using
        End Sub

        ''' <summary>
        ''' The row of Table holding the keys (compared as stored, letter case included), or Nothing.
        ''' </summary>
        Private Function FindRow(product As String, machine As String, component As String, name As String) As DataRow
            For Each row As DataRow In _table.Rows
                If row.RowState = DataRowState.Deleted Then Continue For
                If Convert.ToString(row("SOLVOFENProduct")).Equals(product) AndAlso Convert.ToString(row("MachineTarget")).Equals(machine) AndAlso
                    Convert.ToString(row("ComponentTarget")).Equals(component) AndAlso Convert.ToString(row("VBVariableName")).Equals(name) Then Return row
            Next
            Return Nothing
        End Function

#End Region

    End Class

End Namespace
