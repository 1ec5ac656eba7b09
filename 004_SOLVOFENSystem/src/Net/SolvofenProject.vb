Imports System.IO
Imports System.Xml.Serialization

Namespace Net

    ''' <summary>
    ''' A product's project: where its database is and how to log in. The database is reached through
    ''' ADO.NET DbProviderFactories by the provider of DatabaseType (Access: the provider named by the
    ''' AccessProviderInvariantName setting; SQL Server: System.Data.SqlClient; Oracle:
    ''' System.Data.OracleClient). Only the connection settings are XML-serialized.
    ''' </summary>
    Public Class SolvofenProject

#Region "Constants"

        ''' <summary>The name of the setup table in every project database.</summary>
        Friend Const SetupTableName As String = "SolvofenSetup"

#End Region

#Region "Global Variables"

        Private _factory As DbProviderFactory = Nothing
        Private _connection As DbConnection = Nothing
        Private _setupTable As SolvofenSetupTable = Nothing

#End Region

#Region "Public Properties"

        Public Property ProjectName As String = ""
        Public Property ProjectType As SolvofenProductCode
        Public Property DatabaseType As DatabaseTypes
        ''' <summary>The database file for Access, the database (catalog) for SQL Server.</summary>
        Public Property DatabaseName As String = ""
        ''' <summary>The server instance for SQL Server, the service (TNS) name for Oracle.</summary>
        Public Property Instance As String = ""
        ''' <summary>True to log in as the operating system user, False to use UserName and Password.</summary>
        Public Property IsOSAuthentication As Boolean = False
        Public Property UserName As String = ""
        Public Property Password As String = ""

        ''' <summary>
        ''' "" for Access; the owner schema otherwise: dbo on SQL Server, the login user on Oracle.
        ''' </summary>
        <XmlIgnore()> Public ReadOnly Property DefaultSchema As String
            Get
                Select Case DatabaseType
                    Case DatabaseTypes.SQLServer
                        Return "dbo"
                    Case DatabaseTypes.Oracle
                        Return UserName.ToUpperInvariant
                End Select
                Return ""
            End Get
        End Property

        ''' <summary>
        ''' The names the connection dialog offers, in the order of the DatabaseTypes values.
        ''' </summary>
        <XmlIgnore()> Public ReadOnly Property SupportedDatabaseTypeNames As List(Of String)
            Get
                Return New List(Of String) From {"Access", "SQL Server", "Oracle"}
            End Get
        End Property

        ''' <summary>
        ''' The open connection after OpenConnection succeeds, otherwise Nothing.
        ''' </summary>
        <XmlIgnore()> Public ReadOnly Property DBConnection As DbConnection
            Get
                Return _connection
            End Get
        End Property

        ''' <summary>
        ''' The setup table after OpenSetupTable succeeds; Nothing before and after CloseConnection.
        ''' </summary>
        <XmlIgnore()> Public ReadOnly Property SetupTable As SolvofenSetupTable
            Get
                Return _setupTable
            End Get
        End Property

#End Region

#Region "Public Methods"

        ''' <summary>
        ''' A copy of the connection settings, without the connection.
        ''' </summary>
        Public Function Clone() As SolvofenProject
            Dim project As New SolvofenProject
            With project
                .ProjectName = ProjectName
                .ProjectType = ProjectType
                .DatabaseType = DatabaseType
                .DatabaseName = DatabaseName
                .Instance = Instance
                .IsOSAuthentication = IsOSAuthentication
                .UserName = UserName
                .Password = Password
            End With
            Return project
        End Function

        ''' <summary>
        ''' Opens the project's database. On failure message holds the reason and False is returned.
        ''' </summary>
        Public Function OpenConnection(ByRef message As String) As Boolean
            If _connection IsNot Nothing AndAlso _connection.State = ConnectionState.Open Then Return True
            CloseConnection()
            Try
                Dim invariantName As String = ""
                Select Case DatabaseType
                    Case DatabaseTypes.Access
                        invariantName = My.Settings.AccessProviderInvariantName
                        ' The Access engine opens only an existing file.
                        If Not File.Exists(DatabaseName) Then
                            message = String.Concat("The database, ", DatabaseName, ", of the project, ", ProjectName, ", does not exist.")
                            Return False
                        End If
                    Case DatabaseTypes.SQLServer
                        invariantName = "System.Data.SqlClient"
                    Case DatabaseTypes.Oracle
                        invariantName = "System.Data.OracleClient"
                    Case Else
                        message = String.Concat("The project, ", ProjectName, ", has no database type.")
                        Return False
                End Select

                _factory = DbProviderFactories.GetFactory(invariantName)
                Dim builder As DbConnectionStringBuilder = _factory.CreateConnectionStringBuilder()
                If DatabaseType = DatabaseTypes.Access Then
                    builder("Data Source") = DatabaseName
                Else
                    builder("Data Source") = Instance
                    If DatabaseType = DatabaseTypes.SQLServer Then builder("Initial Catalog") = DatabaseName
                    If IsOSAuthentication Then
                        builder("Integrated Security") = True
                    Else
                        builder("User ID") = UserName
                        builder("Password") = Password
                    End If
                End If

                _connection = _factory.CreateConnection()
                _connection.ConnectionString = builder.ConnectionString
                _connection.Open()
                Return True
            Catch ex As Exception
                message = ex.Message
                CloseConnection()
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Closes the connection; the setup table goes with it.
        ''' </summary>
        Public Sub CloseConnection()
            _setupTable = Nothing
            If _connection IsNot Nothing Then
                _connection.Close()
                _connection.Dispose()
                _connection = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Opens the setup table over the open connection. When it is missing it is created if
        ''' create is True; otherwise False is returned with the reason in message.
        ''' </summary>
        Public Function OpenSetupTable(ByRef message As String, create As Boolean) As Boolean
            _setupTable = Nothing
            If _connection Is Nothing OrElse _connection.State <> ConnectionState.Open Then
                message = String.Concat("The connection to the project, ", ProjectName, ", is not open.")
                Return False
            End If
            Try
                If Not TableNames(DefaultSchema, False).Contains(SetupTableName, StringComparer.OrdinalIgnoreCase) Then
                    If Not create Then
                        message = String.Concat("The setup table, ", SetupTableName, ", does not exist in the project, ", ProjectName, ".")
                        Return False
                    End If
                    Dim textType As String = "VARCHAR"
                    Dim longTextType As String = "LONGTEXT"
                    If DatabaseType = DatabaseTypes.SQLServer Then textType = "NVARCHAR" : longTextType = "NVARCHAR(MAX)"
                    If DatabaseType = DatabaseTypes.Oracle Then textType = "VARCHAR2" : longTextType = "CLOB"
                    Using command As DbCommand = CreateCommand(String.Concat("CREATE TABLE ", QualifiedName(SetupTableName), " (",
                                                                             "SOLVOFENProduct ", textType, "(50) NOT NULL, ",
                                                                             "MachineTarget ", textType, "(255) NOT NULL, ",
                                                                             "ComponentTarget ", textType, "(50) NOT NULL, ",
                                                                             "VBVariableName ", textType, "(255) NOT NULL, ",
                                                                             "VBVariableType ", textType, "(50), ",
                                                                             "VBVariableValue ", longTextType, ", ",
                                                                             "PRIMARY KEY (SOLVOFENProduct, MachineTarget, ComponentTarget, VBVariableName))"))
                        command.ExecuteNonQuery()
                    End Using
                End If
                _setupTable = New SolvofenSetupTable(Me, QualifiedName(SetupTableName))
                Return True
            Catch ex As Exception
                message = ex.Message
                _setupTable = Nothing
                Return False
            End Try
        End Function

        ''' <summary>
        ''' One DataTable per user table of the schema (and per view when includeViews is True), named
        ''' schema.table when schema is set, holding the columns with their types and string lengths
        ''' (MaxLength), and the rows when includeRows is True. A non-empty filter keeps only the tables
        ''' whose name is Like it.
        ''' </summary>
        Public Function NonSystemTables(schema As String, includeViews As Boolean, includeRows As Boolean, filter As String) As DataSet
            Dim dataSet As New DataSet
            For Each name As String In TableNames(schema, includeViews)
                If Not String.IsNullOrEmpty(filter) AndAlso Not name Like filter Then Continue For
                Dim tableName As String = name
                If Not String.IsNullOrEmpty(schema) Then tableName = String.Concat(schema, ".", name)
                Dim table As New DataTable(tableName)
                Using command As DbCommand = CreateCommand(String.Concat("SELECT * FROM ", QuoteName(schema, name)))
                    Using adapter As DbDataAdapter = _factory.CreateDataAdapter()
                        adapter.SelectCommand = command
                        adapter.FillSchema(table, SchemaType.Source)
                        If includeRows Then adapter.Fill(table)
                    End Using
                End Using
                dataSet.Tables.Add(table)
            Next
            Return dataSet
        End Function

        ''' <summary>
        ''' Runs the statements in order. The first failure stops the run: its reason is put in
        ''' message and False is returned.
        ''' </summary>
        Public Function PerformDDL(statements As List(Of String), ByRef message As String) As Boolean
            Try
                For Each statement As String In statements
                    Using command As DbCommand = CreateCommand(statement)
                        command.ExecuteNonQuery()
                    End Using
                Next
                Return True
            Catch ex As Exception
                message = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Adds a parameter holding value (Nothing as DBNull) and returns its marker for the SQL text.
        ''' </summary>
        Public Function AddParameter(command As DbCommand, name As String, value As Object) As String
            Dim marker As String = "@" & name
            If DatabaseType = DatabaseTypes.Oracle Then marker = ":" & name
            Dim parameter As DbParameter = command.CreateParameter()
            parameter.ParameterName = marker
            parameter.Value = If(value, DBNull.Value)
            command.Parameters.Add(parameter)
            Return marker
        End Function

#End Region

#Region "Friend Methods"

        ''' <summary>
        ''' A command over the open connection.
        ''' </summary>
        Friend Function CreateCommand(commandText As String) As DbCommand
            Dim command As DbCommand = _connection.CreateCommand()
            command.CommandText = commandText
            Return command
        End Function

        ''' <summary>
        ''' A data adapter of the project's provider.
        ''' </summary>
        Friend Function CreateDataAdapter() As DbDataAdapter
            Return _factory.CreateDataAdapter()
        End Function

#End Region

#Region "Private Methods"

        ''' <summary>
        ''' The table name with the default schema in front when there is one.
        ''' </summary>
        Private Function QualifiedName(name As String) As String
            If DefaultSchema.Equals("") Then Return name
            Return String.Concat(DefaultSchema, ".", name)
        End Function

        ''' <summary>
        ''' The table name, and its schema when given, quoted by the provider's command builder.
        ''' </summary>
        Private Function QuoteName(schema As String, name As String) As String
            Using builder As DbCommandBuilder = _factory.CreateCommandBuilder()
                Dim quoted As String = name
                If builder IsNot Nothing Then quoted = builder.QuoteIdentifier(name)
                If String.IsNullOrEmpty(schema) Then Return quoted
                If builder IsNot Nothing Then schema = builder.QuoteIdentifier(schema)
                Return String.Concat(schema, ".", quoted)
            End Using
        End Function

        ''' <summary>
        ''' The names of the user tables (and views when asked) of the schema, from the provider's
        ''' Tables and Views schema collections. System tables are left out.
        ''' </summary>
        Private Function TableNames(schema As String, includeViews As Boolean) As List(Of String)
            Dim names As New List(Of String)
            Dim collections As New List(Of String) From {"Tables"}
            If includeViews Then collections.Add("Views")
            For Each collection As String In collections
                Dim schemaTable As DataTable = _connection.GetSchema(collection)
                For Each row As DataRow In schemaTable.Rows
                    Dim name As String = SchemaValue(row, "TABLE_NAME", "VIEW_NAME")
                    Dim owner As String = SchemaValue(row, "TABLE_SCHEMA", "OWNER")
                    Dim kind As String = SchemaValue(row, "TABLE_TYPE", "TYPE").ToUpperInvariant
                    If collection = "Views" Then kind = "VIEW"
                    If Not String.IsNullOrEmpty(schema) AndAlso Not owner.Equals(schema, StringComparison.OrdinalIgnoreCase) Then Continue For
                    Dim isTable As Boolean = kind.Equals("TABLE") OrElse kind.Equals("BASE TABLE") OrElse kind.Equals("USER")
                    Dim isView As Boolean = includeViews AndAlso kind.Equals("VIEW")
                    If (isTable OrElse isView) AndAlso Not names.Contains(name) Then names.Add(name)
                Next
            Next
            Return names
        End Function

        ''' <summary>
        ''' The value of the first of the columns that the schema row has, or "".
        ''' </summary>
        Private Shared Function SchemaValue(row As DataRow, ParamArray columnNames As String()) As String
            For Each columnName As String In columnNames
                If row.Table.Columns.Contains(columnName) Then Return Convert.ToString(row(columnName))
            Next
            Return ""
        End Function

#End Region

    End Class

End Namespace
